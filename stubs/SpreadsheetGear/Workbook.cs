// Stand-in for SpreadsheetGear (Factory, IWorkbook, IWorksheets, IWorksheet, FileFormat as LORVAVEX.EVRERA's
// CLS_Excel uses them). Workbooks are NPOI workbooks; SaveAs(..., Excel8) writes a real .xls (BIFF8) file.
using System;
using System.Data;
using System.IO;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using SpreadsheetGear.Data;

namespace SpreadsheetGear
{
    public enum FileFormat
    {
        /// <summary>Excel 97-2003 (.xls).</summary>
        Excel8,
    }

    public static class Factory
    {
        /// <summary>A new workbook with one empty sheet named "Sheet1".</summary>
        public static IWorkbook GetWorkbook()
        {
            var wb = new HSSFWorkbook();
            wb.CreateSheet("Sheet1");
            return new Workbook(wb);
        }

        /// <summary>Opens an existing .xls (or .xlsx) file.</summary>
        public static IWorkbook GetWorkbook(string fileName)
        {
            using (var fs = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                return new Workbook(WorkbookFactory.Create(fs));
        }
    }

    public interface IWorkbook
    {
        IWorksheets Worksheets { get; }
        void SaveAs(string fileName, FileFormat fileFormat);
        void Close();
        DataSet GetDataSet(GetDataFlags flags);
    }

    public interface IWorksheets
    {
        IWorksheet this[int index] { get; }
        IWorksheet this[string name] { get; }
        IWorksheet Add();
    }

    public interface IWorksheet
    {
        /// <summary>Cells["A1"] is the range of that cell.</summary>
        IRange Cells { get; }
        /// <summary>From A1 to the last row and column that hold a value.</summary>
        IRange UsedRange { get; }
        string Name { get; set; }
    }

    internal class Workbook : IWorkbook, IWorksheets
    {
        internal readonly NPOI.SS.UserModel.IWorkbook Book;
        internal Workbook(NPOI.SS.UserModel.IWorkbook book) { Book = book; }

        public IWorksheets Worksheets => this;

        public IWorksheet this[int index] => new Worksheet(this, Book.GetSheetAt(index));

        public IWorksheet this[string name]
        {
            get
            {
                var sheet = Book.GetSheet(name);
                if (sheet == null) throw new ArgumentException("No worksheet named " + name);
                return new Worksheet(this, sheet);
            }
        }

        public IWorksheet Add()
        {
            int n = Book.NumberOfSheets + 1;
            while (Book.GetSheet("Sheet" + n) != null) n++;
            return new Worksheet(this, Book.CreateSheet("Sheet" + n));
        }

        public void SaveAs(string fileName, FileFormat fileFormat)
        {
            // The file format argument is not read: the NPOI book is written in the format it
            // already has, so a workbook opened from .xlsx throws NotSupportedException here,
            // where SpreadsheetGear would convert it and write .xls.
            if (!(Book is HSSFWorkbook)) throw new NotSupportedException("Only workbooks created or opened as .xls can be saved as Excel8.");
            using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.Write))
                Book.Write(fs, false);
        }

        public void Close() => Book.Close();

        public DataSet GetDataSet(GetDataFlags flags)
        {
            // Every column is read as text (the only way CLS_Excel asks for it: FormattedText | NoColumnTypes).
            var formatter = new DataFormatter();
            var evaluator = Book.GetCreationHelper().CreateFormulaEvaluator();
            var ds = new DataSet();
            for (int s = 0; s < Book.NumberOfSheets; s++)
            {
                var sheet = Book.GetSheetAt(s);
                var dt = new DataTable(sheet.SheetName);
                var header = sheet.GetRow(sheet.FirstRowNum);
                if (header != null && sheet.PhysicalNumberOfRows > 0)
                {
                    for (int c = 0; c < header.LastCellNum; c++)
                    {
                        string name = formatter.FormatCellValue(header.GetCell(c), evaluator);
                        dt.Columns.Add(string.IsNullOrEmpty(name) || dt.Columns.Contains(name) ? null : name, typeof(string));
                    }
                    for (int r = sheet.FirstRowNum + 1; r <= sheet.LastRowNum; r++)
                    {
                        var row = sheet.GetRow(r);
                        var values = new object[dt.Columns.Count];
                        for (int c = 0; c < values.Length; c++)
                        {
                            var cell = row?.GetCell(c);
                            values[c] = cell == null || cell.CellType == CellType.Blank ? (object)DBNull.Value : formatter.FormatCellValue(cell, evaluator);
                        }
                        dt.Rows.Add(values);
                    }
                }
                ds.Tables.Add(dt);
            }
            return ds;
        }
    }

    internal class Worksheet : IWorksheet
    {
        internal readonly Workbook Owner;
        internal readonly ISheet Sheet;
        internal Worksheet(Workbook owner, ISheet sheet) { Owner = owner; Sheet = sheet; }

        public IRange Cells => new Range(this, 0, 0, 1, 1);

        public IRange UsedRange
        {
            get
            {
                int lastRow = Sheet.LastRowNum, lastCol = 0;
                for (int r = 0; r <= lastRow; r++)
                    lastCol = Math.Max(lastCol, Sheet.GetRow(r)?.LastCellNum ?? 0);
                return new Range(this, 0, 0, lastRow + 1, Math.Max(1, (int)lastCol));
            }
        }

        public string Name
        {
            get => Sheet.SheetName;
            set => Owner.Book.SetSheetName(Owner.Book.GetSheetIndex(Sheet), value);
        }
    }
}
