// Stand-in for the DevExpress WinForms controls, grid export part (DevExpress.XtraPrinting): only what the
// project's forms use, written from the callers. The grid's rows are written with NPOI (.xls and .xlsx).
using System;
using System.IO;
using System.Linq;
using DevExpress.Export;
using DevExpress.XtraGrid.Views.Grid;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.XSSF.UserModel;

namespace DevExpress.XtraPrinting
{
    public enum TextExportMode { Value, Text }
    public enum XlsxExportMode { SingleFile }

    public class XlsExportOptions
    {
        public XlsExportOptions() { }
        public XlsExportOptions(TextExportMode textExportMode) { TextExportMode = textExportMode; }
        public TextExportMode TextExportMode { get; set; } = TextExportMode.Value;
        public bool SuppressMaxRowsWarning { get; set; }
    }
    public class XlsExportOptionsEx : XlsExportOptions
    {
        public XlsExportOptionsEx() { }
        public XlsExportOptionsEx(TextExportMode textExportMode) : base(textExportMode) { }
        /// <summary>
        /// ExportType is never read by GridExporter here, and neither is ExportMode, so every
        /// export takes the same path; in DevExpress, ExportType switches between the data-aware
        /// and WYSIWYG export engines.
        /// </summary>
        public ExportType ExportType { get; set; }
    }
    public class XlsxExportOptions : XlsExportOptions
    {
        public XlsxExportOptions() { }
        public XlsxExportOptions(TextExportMode textExportMode) : base(textExportMode) { }
        public XlsxExportMode ExportMode { get; set; }
    }
    public class XlsxExportOptionsEx : XlsxExportOptions
    {
        public XlsxExportOptionsEx() { }
        public XlsxExportOptionsEx(TextExportMode textExportMode) : base(textExportMode) { }
        public ExportType ExportType { get; set; }
    }

    // Writes a view as the user sees it: a header row of captions, then the rows' cells, then the footer summaries.
    static class GridExporter
    {
        internal static void Export(GridView view, string path, bool xlsx, XlsExportOptions options)
        {
            bool asText = options?.TextExportMode == TextExportMode.Text;
            IWorkbook book = xlsx ? (IWorkbook)new XSSFWorkbook() : new HSSFWorkbook();
            var sheet = book.CreateSheet(string.IsNullOrEmpty(view.ViewCaption) ? "Sheet1" : view.ViewCaption);
            var columns = view.Columns.Where(c => c.Visible).OrderBy(c => c.VisibleIndex).ToList();
            var bold = book.CreateCellStyle(); var font = book.CreateFont(); font.IsBold = true; bold.SetFont(font);
            var dateStyle = book.CreateCellStyle(); dateStyle.DataFormat = book.CreateDataFormat().GetFormat("dd/mm/yyyy hh:mm:ss");
            var header = sheet.CreateRow(0);
            for (int c = 0; c < columns.Count; c++) { var cell = header.CreateCell(c); cell.SetCellValue(columns[c].GetCaption() ?? ""); cell.CellStyle = bold; }
            // The export writes only data rows, flat, with no group rows or outline. DevExpress's
            // data-aware export keeps the grid's grouping.
            for (int r = 0; r < view.DataRowCount; r++)
            {
                var row = sheet.CreateRow(r + 1);
                for (int c = 0; c < columns.Count; c++)
                {
                    var cell = row.CreateCell(c);
                    object value = view.GetRowCellValue(r, columns[c]);
                    string text = view.GetDisplayText(r, columns[c]);
                    if (asText || value == null || value is DBNull || columns[c].ColumnEdit is XtraEditors.Repository.RepositoryItemImageComboBox) cell.SetCellValue(text ?? "");
                    else if (value is bool b) cell.SetCellValue(b);
                    else if (value is DateTime d) { cell.SetCellValue(d); cell.CellStyle = dateStyle; }
                    else if (value is IConvertible && !(value is string) && !(value is char) && !(value is Enum)) cell.SetCellValue(Convert.ToDouble(value));
                    else cell.SetCellValue(text ?? "");
                }
            }
            if (view.OptionsView.ShowFooter && view.OptionsPrint.PrintFooter && columns.Any(c => c.Summary.Count > 0))
            {
                var footer = sheet.CreateRow(view.DataRowCount + 1);
                for (int c = 0; c < columns.Count; c++)
                    if (columns[c].Summary.Count > 0)
                    {
                        var cell = footer.CreateCell(c);
                        cell.SetCellValue(string.Join(" ", columns[c].Summary.Select(s => s.GetDisplayText(view.Values(s.FieldName ?? columns[c].FieldName)))));
                        cell.CellStyle = bold;
                    }
            }
            for (int c = 0; c < columns.Count; c++) sheet.SetColumnWidth(c, Math.Min(255, Math.Max(8, columns[c].Width / 7 + 1)) * 256);
            using (var fs = new FileStream(path, FileMode.Create, FileAccess.Write)) book.Write(fs);
        }
    }
}
