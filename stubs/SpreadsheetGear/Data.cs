// Stand-in for SpreadsheetGear (SpreadsheetGear.Data flags used by LORVAVEX.EVRERA's CLS_Excel).
using System;

namespace SpreadsheetGear.Data
{
    /// <summary>How IRange.CopyFromDataTable writes values.</summary>
    [Flags]
    public enum SetDataFlags
    {
        /// <summary>Numbers, booleans and dates keep their type.</summary>
        None = 0,
        /// <summary>Every value is written as text.</summary>
        AllText = 1,
    }

    /// <summary>How IWorkbook.GetDataSet reads values.</summary>
    [Flags]
    public enum GetDataFlags
    {
        None = 0,
        /// <summary>Each cell as it is displayed (its format applied).</summary>
        FormattedText = 1,
        /// <summary>Every column is String.</summary>
        NoColumnTypes = 2,
    }
}
