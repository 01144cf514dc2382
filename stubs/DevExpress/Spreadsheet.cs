// Stand-in for the DevExpress WinForms controls, spreadsheet part (DevExpress.Spreadsheet): only what the project
// code uses, written from the callers. An .xlsx workbook is read with ClosedXML; cells are addressed by 0-based
// column and row, as worksheet.Columns(c)(r).Value.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using ClosedXML.Excel;

namespace DevExpress.Spreadsheet
{
    public enum DocumentFormat { Undefined, Xlsx }

    // A cell's value: TextValue is set only for text; ToString gives what the cell holds as text.
    public class CellValue
    {
        readonly object value;
        internal CellValue(object value) { this.value = value; }
        public string TextValue => value as string;
        public override string ToString() => value is double d ? d.ToString(System.Globalization.CultureInfo.CurrentCulture) : Convert.ToString(value) ?? "";
    }

    public class Cell
    {
        internal Cell(CellValue value) { Value = value; }
        public CellValue Value { get; }
    }

    public class Column
    {
        readonly Worksheet sheet; readonly int index;
        internal Column(Worksheet sheet, int index) { this.sheet = sheet; this.index = index; }
        public Cell this[int row] => new Cell(sheet.ValueAt(row, index));
    }

    public class ColumnCollection
    {
        readonly Worksheet sheet;
        internal ColumnCollection(Worksheet sheet) { this.sheet = sheet; }
        public Column this[int index] => new Column(sheet, index);
        public int LastUsedIndex => sheet.LastColumn;
    }

    public class RowCollection
    {
        readonly Worksheet sheet;
        internal RowCollection(Worksheet sheet) { this.sheet = sheet; }
        public int LastUsedIndex => sheet.LastRow;
    }

    public class Worksheet
    {
        readonly Dictionary<(int, int), object> cells = new Dictionary<(int, int), object>();
        internal int LastRow = -1, LastColumn = -1;
        internal Worksheet(IXLWorksheet sheet)
        {
            Name = sheet.Name;
            foreach (var cell in sheet.CellsUsed())
            {
                var v = cell.Value;
                object value = v.IsBlank ? null : v.IsText ? v.GetText() : v.IsNumber ? v.GetNumber() : v.IsBoolean ? v.GetBoolean()
                    : v.IsDateTime ? v.GetDateTime() : v.IsTimeSpan ? (object)v.GetTimeSpan().ToString() : v.ToString();
                if (value == null) continue;
                int r = cell.Address.RowNumber - 1, c = cell.Address.ColumnNumber - 1;
                cells[(r, c)] = value;
                LastRow = Math.Max(LastRow, r); LastColumn = Math.Max(LastColumn, c);
            }
            Rows = new RowCollection(this); Columns = new ColumnCollection(this);
        }
        public string Name { get; }
        public RowCollection Rows { get; }
        public ColumnCollection Columns { get; }
        internal CellValue ValueAt(int row, int column) => new CellValue(cells.TryGetValue((row, column), out var v) ? v : null);
    }

    public class WorksheetCollection : List<Worksheet>
    {
        public Worksheet this[string name] => this.FirstOrDefault(w => string.Equals(w.Name, name, StringComparison.OrdinalIgnoreCase));
    }

    public class Workbook : IDisposable
    {
        public WorksheetCollection Worksheets { get; } = new WorksheetCollection();
        public bool LoadDocument(Stream stream, DocumentFormat format)
        {
            // Any format other than Xlsx throws here. DevExpress's Workbook also loads other
            // formats, such as .xls and .csv.
            if (format != DocumentFormat.Xlsx) throw new NotSupportedException("Only .xlsx workbooks can be read.");
            Worksheets.Clear();
            using (var book = new XLWorkbook(stream))
                foreach (var sheet in book.Worksheets) Worksheets.Add(new Worksheet(sheet));
            return true;
        }
        public void Dispose() => Worksheets.Clear();
    }
}
