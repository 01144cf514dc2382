// Stand-in for Excel's COM server (ProgId "Excel.Application"), for what LORVAVEX.EVRERA's
// Funciones.ExportaDataGrid2Excel calls late-bound: SheetsInNewWorkbook, Workbooks.Add(), Worksheets(n).Select(),
// Cells(row, col).Value and Visible. Without COM, Visual Basic's CreateObject finds this class by its ProgId.
// The workbook is a real .xls (NPOI HSSF); making the application visible saves it as BookN.xls in the folder
// named by EXCEL_STUB_DIR (default: <temp>/Excel), where a person would look at it.
using System;
using System.IO;
using System.Runtime.InteropServices;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;

namespace ExcelStub
{
    [ProgId("Excel.Application")]
    public class Application
    {
        private bool _visible;
        public int SheetsInNewWorkbook { get; set; } = 1;
        public Workbooks Workbooks { get; }
        public IWorkbook ActiveWorkbook => Workbooks.Active;

        public Application() { Workbooks = new Workbooks(this); }

        public Worksheet Worksheets(int index) => new Worksheet(ActiveWorkbook.GetSheetAt(index - 1));

        /// <summary>Cells of the active (selected) sheet, 1-based.</summary>
        public Range Cells(int row, int column) => new Range(ActiveWorkbook.GetSheetAt(ActiveWorkbook.ActiveSheetIndex), row, column);

        public bool Visible
        {
            get => _visible;
            set
            {
                _visible = value;
                if (!value || ActiveWorkbook == null) return;
                string dir = Environment.GetEnvironmentVariable("EXCEL_STUB_DIR") ?? Path.Combine(Path.GetTempPath(), "Excel");
                Directory.CreateDirectory(dir);
                using (var fs = File.Create(Path.Combine(dir, $"Book{Workbooks.Count}.xls")))
                    ActiveWorkbook.Write(fs);
            }
        }
    }

    public class Workbooks
    {
        private readonly Application _app;
        public int Count { get; private set; }
        internal IWorkbook Active { get; private set; }
        internal Workbooks(Application app) { _app = app; }

        public IWorkbook Add()
        {
            Active = new HSSFWorkbook();
            for (int i = 1; i <= Math.Max(1, _app.SheetsInNewWorkbook); i++) Active.CreateSheet($"Sheet{i}");
            Count++;
            return Active;
        }
    }

    public class Worksheet
    {
        private readonly ISheet _sheet;
        internal Worksheet(ISheet sheet) { _sheet = sheet; }
        public void Select() => _sheet.Workbook.SetActiveSheet(_sheet.Workbook.GetSheetIndex(_sheet));
    }

    public class Range
    {
        private readonly ICell _cell;
        internal Range(ISheet sheet, int row, int column)
        {
            var r = sheet.GetRow(row - 1) ?? sheet.CreateRow(row - 1);
            _cell = r.GetCell(column - 1) ?? r.CreateCell(column - 1);
        }

        public object Value
        {
            get => _cell.CellType == CellType.Numeric ? (object)_cell.NumericCellValue : _cell.StringCellValue;
            set
            {
                if (value is DateTime d) _cell.SetCellValue(d);
                else if (value != null && !(value is DBNull) && !(value is string) && double.TryParse(Convert.ToString(value), out double n)) _cell.SetCellValue(n);
                else _cell.SetCellValue(value is DBNull ? null : Convert.ToString(value));
            }
        }
    }
}
