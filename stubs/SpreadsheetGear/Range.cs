// Stand-in for SpreadsheetGear (IRange as LORVAVEX.EVRERA's CLS_Excel uses it: Cells["A1"], CopyFromDataTable,
// Columns.AutoFit), written on NPOI.
using System;
using System.Data;
using System.Text.RegularExpressions;
using NPOI.SS.UserModel;
using SpreadsheetGear.Data;

namespace SpreadsheetGear
{
    public interface IRange
    {
        /// <summary>The range of one cell given in A1 notation, relative to the sheet.</summary>
        IRange this[string address] { get; }
        IRange Columns { get; }
        /// <summary>Widens each column of the range to its longest text.</summary>
        void AutoFit();
        /// <summary>Writes the column names in the first row and then each data row, starting at this range's cell.</summary>
        void CopyFromDataTable(DataTable dataTable, SetDataFlags flags);
    }

    internal class Range : IRange
    {
        private readonly Worksheet ws;
        private readonly int row, col, rows, cols;

        internal Range(Worksheet ws, int row, int col, int rows, int cols)
        {
            this.ws = ws; this.row = row; this.col = col; this.rows = rows; this.cols = cols;
        }

        public IRange this[string address]
        {
            get
            {
                // Only a single cell's address, such as A1 or $B$2, is read here; a multi-cell
                // address like A1:C3, which SpreadsheetGear accepts, throws ArgumentException in
                // this stub.
                var m = Regex.Match(address ?? "", @"^\$?([A-Za-z]{1,3})\$?(\d+)$");
                if (!m.Success) throw new ArgumentException("Invalid cell address: " + address);
                int c = 0;
                foreach (char ch in m.Groups[1].Value.ToUpperInvariant()) c = c * 26 + (ch - 'A' + 1);
                return new Range(ws, int.Parse(m.Groups[2].Value) - 1, c - 1, 1, 1);
            }
        }

        public IRange Columns => this;

        public void AutoFit()
        {
            var formatter = new DataFormatter();
            for (int c = col; c < col + cols; c++)
            {
                int longest = 0;
                for (int r = row; r < row + rows; r++)
                {
                    var cell = ws.Sheet.GetRow(r)?.GetCell(c);
                    if (cell != null) longest = Math.Max(longest, formatter.FormatCellValue(cell).Length);
                }
                // Width here is the longest displayed text's character count plus two, capped at
                // 255 characters, and a column with no text keeps its width; SpreadsheetGear
                // instead measures the text in its font.
                if (longest > 0) ws.Sheet.SetColumnWidth(c, Math.Min(255, longest + 2) * 256);
            }
        }

        public void CopyFromDataTable(DataTable dataTable, SetDataFlags flags)
        {
            bool allText = (flags & SetDataFlags.AllText) != 0;
            var book = ws.Owner.Book;
            ICellStyle dateStyle = null;
            var header = ws.Sheet.GetRow(row) ?? ws.Sheet.CreateRow(row);
            for (int c = 0; c < dataTable.Columns.Count; c++)
                header.CreateCell(col + c).SetCellValue(dataTable.Columns[c].ColumnName);
            for (int r = 0; r < dataTable.Rows.Count; r++)
            {
                var xrow = ws.Sheet.GetRow(row + 1 + r) ?? ws.Sheet.CreateRow(row + 1 + r);
                for (int c = 0; c < dataTable.Columns.Count; c++)
                {
                    object v = dataTable.Rows[r][c];
                    if (v == null || v is DBNull) continue;
                    var cell = xrow.CreateCell(col + c);
                    if (allText) { cell.SetCellValue(Convert.ToString(v)); continue; }
                    switch (v)
                    {
                        case bool b: cell.SetCellValue(b); break;
                        case DateTime d:
                            if (dateStyle == null)
                            {
                                dateStyle = book.CreateCellStyle();
                                dateStyle.DataFormat = book.CreateDataFormat().GetFormat("yyyy-mm-dd hh:mm:ss");
                            }
                            cell.SetCellValue(d); cell.CellStyle = dateStyle; break;
                        case byte _: case sbyte _: case short _: case ushort _: case int _: case uint _:
                        case long _: case ulong _: case float _: case double _: case decimal _:
                            cell.SetCellValue(Convert.ToDouble(v)); break;
                        default: cell.SetCellValue(Convert.ToString(v)); break;
                    }
                }
            }
        }
    }
}
