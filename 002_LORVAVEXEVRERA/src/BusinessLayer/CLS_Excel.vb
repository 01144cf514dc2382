' Moves tabular data between ADO.NET DataTables/DataSets and spreadsheet or delimited-text files
' through shared methods that keep no state. Writing goes through SpreadsheetGear into Excel
' 97-2003 files: the DataTable overloads of Save2ExcelFile chain from folder plus name, to full
' path, to the AllText variant. ExportToExcel writes a DevExpress grid view directly. Reading uses
' SpreadsheetGear with a ClosedXML fallback (GetExcelDataSet) or the DevExpress Spreadsheet engine
' (GetDataOfExcel). CSV readers either parse lines themselves or write a schema.ini next to the
' file and query it through the ODBC Text Driver, with each GetCSVFileData* calling its schema
' writer first; the 69 variants take their column layout from Catalogo, Fields, Field and
' Configuracion tables in a caller DataSet.
Imports System
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Text
Imports System.Data
Imports ClosedXML.Excel
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.IO
Imports DevExpress.XtraPrinting
Imports DevExpress.Export
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Spreadsheet
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls


Namespace BusinessLayer

    ''' <summary>
    ''' Class to read/write Excel
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_Excel
        ''' <summary>
        ''' Extension appended by the overloads that build a file name from a folder and a bare
        ''' name; it matches the Excel8 (Excel 97-2003) format those overloads save with.
        ''' </summary>
        Private Const ExcelExtension As String = ".xls"
#Region "Miembros Shared"

        ''' <summary>
        ''' Guarda un DataTable un Archivo de Excel
        ''' </summary>
        ''' <param name="dt">Tabla de datos</param>
        ''' <param name="Path">Ruta del Archivo de salida</param>
        ''' <param name="FileName">Nombre del Archivo</param>
        ''' <returns>0 si salió bien</returns>
        ''' <remarks></remarks>
        Public Shared Function Save2ExcelFile(ByVal dt As DataTable, ByVal Path As String, ByVal FileName As String) As Integer
            Try
                ' All three arguments must be present and the name non-blank. Otherwise nothing is
                ' written and the function returns Integer's default 0, the same value the success
                ' path returns.
                If dt IsNot Nothing AndAlso Path IsNot Nothing AndAlso FileName IsNot Nothing AndAlso FileName.Trim <> "" Then

                    ' Builds folder + name + ".xls", so FileName comes without an extension:
                    ' "Report" becomes Report.xls inside the folder that Funciones.mod_path_
                    ' returns for Path.
                    Dim FullFileName As String = Funciones.mod_path_(Path) + FileName + ExcelExtension

                    ' Delegates to the full-path overload, which in turn calls the AllText
                    ' overload with False, so values keep their own types.
                    Save2ExcelFile = Save2ExcelFile(dt, FullFileName)

                End If
            Catch ex As Exception
                ' Logs the whole exception text to the console and rethrows it to the caller.
                Console.WriteLine(String.Format("save2ExcelFile: {0}", ex), "Error")
                Throw ex
            End Try

        End Function


        ''' <summary>
        ''' Prepares the master and detail grid views for a full export, writes the file, sets
        ''' column auto-width on both views again, opens the file and reports completion in a
        ''' message box.
        ''' </summary>
        Public Shared Function ExportToExcel(ByVal FileName As String, DataView As DevExpress.XtraGrid.Views.Grid.GridView, DataViewDetail As DevExpress.XtraGrid.Views.Grid.GridView, GridC As DevExpress.XtraGrid.GridControl, AutoSize As Boolean)
            Try
                ' The DataView argument is replaced by GridC's default view, so the exported rows
                ' come from GridC whichever view the caller passes.
                DataView = DirectCast(GridC.DefaultView, GridView)
                DataView.OptionsPrint.PrintFooter = False
                DataView.OptionsPrint.UsePrintStyles = False
                DataView.OptionsPrint.AutoWidth = False
                ' Expanding every detail and group and printing details puts nested detail rows
                ' and collapsed group contents into the export, not only what is visible on
                ' screen.
                DataView.OptionsPrint.ExpandAllDetails = True
                DataView.OptionsPrint.ExpandAllGroups = True
                DataView.OptionsPrint.PrintDetails = True
                DataView.OptionsBehavior.AutoPopulateColumns = True
                ' Auto-width is switched off so BestFit can size each column to its content; it is
                ' switched back on after the export.
                DataView.OptionsView.ColumnAutoWidth = False
                Dim iCols = DataView.Columns.Count
                For ico As Integer = 0 To iCols - 1
                    DataView.Columns(ico).BestFit()
                Next
                DataView.BorderStyle = BorderStyles.Flat

                ' The detail view gets the same settings, so its columns are also best-fitted when
                ' detail rows are written into the export.
                DataViewDetail.OptionsPrint.PrintFooter = False
                DataViewDetail.OptionsPrint.UsePrintStyles = False
                DataViewDetail.OptionsPrint.AutoWidth = False
                DataViewDetail.OptionsPrint.ExpandAllDetails = True
                DataViewDetail.OptionsPrint.ExpandAllGroups = True
                DataViewDetail.OptionsPrint.PrintDetails = True
                DataViewDetail.OptionsBehavior.AutoPopulateColumns = True
                DataViewDetail.OptionsView.ColumnAutoWidth = False
                Dim iColsDet = DataViewDetail.Columns.Count
                For icoDet As Integer = 0 To iColsDet - 1
                    DataViewDetail.Columns(icoDet).BestFit()
                Next
                DataViewDetail.BorderStyle = BorderStyles.Flat

                ' XLSX options: values are exported as text, the layout follows the grid as shown
                ' (WYSIWYG), output goes to one file, and no warning appears when the row count
                ' exceeds the format limit.
                Dim options As DevExpress.XtraPrinting.XlsxExportOptionsEx = New XlsxExportOptionsEx(DevExpress.XtraPrinting.TextExportMode.Text)
                options.ExportType = DevExpress.Export.ExportType.WYSIWYG
                options.ExportMode = XlsxExportMode.SingleFile
                options.SuppressMaxRowsWarning = True
                Dim fi As New System.IO.FileInfo(FileName)
                ' FileInfo.Extension keeps the case of the name, so only a lowercase ".xlsx" takes
                ' the XLSX branch; "Report.XLSX" or any other extension is written in the XLS
                ' format.
                Select Case fi.Extension
                    Case ".xlsx"
                        DataView.ExportToXlsx(FileName, options)
                    Case Else
                        Dim optionsxls As New DevExpress.XtraPrinting.XlsExportOptionsEx()
                        optionsxls.ExportType = DevExpress.Export.ExportType.WYSIWYG
                        DataView.ExportToXls(FileName, optionsxls)

                End Select
                ' Both views are left with ColumnAutoWidth True after the export, whatever the
                ' setting was before the call.
                DataView.OptionsView.ColumnAutoWidth = True
                DataViewDetail.OptionsView.ColumnAutoWidth = True
                ' The file is opened only after the export call has returned, so it is complete
                ' when Funciones.OpenFileOrLink receives it.
                Funciones.OpenFileOrLink(FileName)
                MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK)
            Catch ex As Exception
                Throw ex

            End Try
        End Function

        ''' <summary>
        ''' Guarda un DataTable en un archivo de Excel
        ''' </summary>
        ''' <param name="dt">Tabla de datos</param>
        ''' <param name="FullFileName">Nombre completo del Archivo (Incluye Path)</param>
        ''' <returns>0 si salió bien</returns>
        ''' <remarks></remarks>
        Public Shared Function Save2ExcelFile(ByVal dt As DataTable, ByVal FullFileName As String) As Integer
            Try
                ' A null table or an empty path skips the save, and the function returns 0.
                If dt IsNot Nothing AndAlso Not String.IsNullOrEmpty(FullFileName) Then

                    ' Passing False stores the values with their own types rather than forcing
                    ' them to text.
                    Save2ExcelFile = Save2ExcelFile(dt, FullFileName, False)

                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("save2ExcelFile: {0}", ex), "Error")
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Guarda un DataTable en un archivo de Excel
        ''' </summary>
        ''' <param name="dt">Tabla de datos</param>
        ''' <param name="FullFileName">Nombre completo del Archivo (Incluye Path)</param>
        ''' <param name="AllText">Si el dt es = True Todo se guarda como Texto o Número</param>
        ''' <returns>0 si salió bien</returns>
        ''' <remarks></remarks>
        Public Shared Function Save2ExcelFile(ByVal dt As DataTable, ByVal FullFileName As String, ByVal AllText As Boolean) As Integer
            Try
                If dt IsNot Nothing AndAlso Not String.IsNullOrEmpty(FullFileName) Then
                    ' Creates a new in-memory workbook and looks up its default sheet by the name
                    ' "Sheet1"; the table is written starting at cell A1.
                    Dim workbook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook()
                    Dim worksheet As SpreadsheetGear.IWorksheet = workbook.Worksheets("Sheet1")
                    Dim cells As SpreadsheetGear.IRange = worksheet.Cells("A1")

                    ' With AllText every value is stored as text; with None, SpreadsheetGear keeps
                    ' the types of the values it copies.
                    If AllText Then
                        cells.CopyFromDataTable(dt, SpreadsheetGear.Data.SetDataFlags.AllText)
                    Else
                        cells.CopyFromDataTable(dt, SpreadsheetGear.Data.SetDataFlags.None)
                    End If

                    ' Any existing file at the target path is deleted before saving, so the call
                    ' replaces it. A file locked by another process makes Delete throw before
                    ' anything is written.
                    If System.IO.File.Exists(FullFileName) Then
                        System.IO.File.Delete(FullFileName)
                    End If
                    ' Columns are auto-fitted over the used range only after the data is in place,
                    ' so the widths reflect the copied values.
                    worksheet.UsedRange.Columns.AutoFit()
                    ' Excel8 is the Excel 97-2003 binary format, which is why the name-building
                    ' overloads append ".xls".
                    workbook.SaveAs(FullFileName, SpreadsheetGear.FileFormat.Excel8)
                    workbook.Close()
                    ' Reached only when the whole save has finished; failures leave through the
                    ' Catch instead.
                    Save2ExcelFile = 0 'Success
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("save2ExcelFile: {0}", ex), "Error")
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Guarda un DataSet en un Archivo de Excel (cada tabla en una hoja de calculo)
        ''' </summary>
        ''' <param name="dsXls">DataSet a guardar en el Archivo</param>
        ''' <param name="path">Ruta donde se guarda el Archivo</param>
        ''' <param name="fileName">Nombre del Archivo (Sin extensión)</param>
        ''' <returns>True si salió bien, false si faltan datos</returns>
        ''' <remarks></remarks>
        Public Shared Function Save2ExcelFile(ByVal dsXls As DataSet, ByVal path As String, ByVal fileName As String) As Boolean
            Try
                ' Unlike the DataTable overloads, a failed guard here is reported by returning
                ' False.
                If dsXls IsNot Nothing AndAlso path IsNot Nothing AndAlso fileName IsNot Nothing AndAlso fileName.Trim <> "" Then

                    Dim workbook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook()

                    Dim i As Integer = 0
                    ' Writes one worksheet per DataTable, in collection order. Table 0 goes into
                    ' the workbook's default first sheet; a sheet is added for each later table,
                    ' and sheet i receives table i.
                    For Each dt As DataTable In dsXls.Tables
                        If i <> 0 Then workbook.Worksheets.Add()
                        Dim ws As SpreadsheetGear.IWorksheet = workbook.Worksheets(i)
                        Dim cells As SpreadsheetGear.IRange = ws.Cells("A1")
                        cells.CopyFromDataTable(dt, SpreadsheetGear.Data.SetDataFlags.None)
                        ws.UsedRange.Columns.AutoFit()
                        ' Each sheet is renamed after its table once its data has been written.
                        ws.Name = dt.TableName
                        i += 1
                    Next
                    ' Builds the file name as in the DataTable overload: the folder from
                    ' Funciones.mod_path_, the bare name, then ".xls". No existing file is deleted
                    ' first here.
                    Dim NewFileName As String = Funciones.mod_path_(path) + fileName + ExcelExtension
                    workbook.SaveAs(NewFileName, SpreadsheetGear.FileFormat.Excel8)
                    workbook.Close()
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("save2ExcelFile: {0}", ex.ToString()))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Abre un Archivo de Excel (relativo al Programa o absoluto)
        ''' </summary>
        ''' <param name="FileFullName">Ruta y Nombre Completo del Archivo</param>
        ''' <returns>0</returns>
        ''' <remarks></remarks>
        Public Shared Function OpenExcelFile(ByVal FileFullName As String) As Integer
            Try
                Dim myPath As String = FileFullName
                ' InStrRev returns the 1-based position of the last backslash, and used as a
                ' length it keeps the backslash: "C:\Data\x.xls" gives 8 and so "C:\Data\". A name
                ' without a backslash gives 0 and an empty folder.
                myPath = myPath.Substring(0, InStrRev(myPath, "\"))
                ' Both the full name and its folder are passed on; the function itself returns
                ' Integer's default 0.
                Funciones.OpenFileOrLink(FileFullName, myPath)
            Catch ex As Exception
                Console.WriteLine(String.Format("OpenExcelFile: {0}", ex.Message))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Carga datos de un Libro de Excel 2007 o inferior usando SpreadsheetGear
        ''' </summary>
        ''' <param name="FileName">Nombre del Archivo</param>
        ''' <returns>DataSet</returns>
        ''' <remarks></remarks>
        Public Shared Function GetExcelData(ByVal FileName As String) As DataSet
            Try
                ' Reads every sheet into the DataSet as formatted text, the way it is displayed in
                ' the cell. NoColumnTypes means no column is given a typed DataType.
                Dim workbook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(FileName)
                Return workbook.GetDataSet(SpreadsheetGear.Data.GetDataFlags.FormattedText Or SpreadsheetGear.Data.GetDataFlags.NoColumnTypes)
            Catch ex As Exception
                Dim TmpError As String = String.Format("CLS_Excel.GetExcelData: {0}", ex.Message)
                Console.WriteLine(TmpError)
                ' The original exception is replaced by a new one that carries only the prefixed
                ' message, so the inner stack trace is not kept.
                Throw New Exception(TmpError)
            End Try
        End Function

        ''' <summary>
        ''' Carga datos de un Libro de Excel 2007 o superior usando ClosedXML
        ''' </summary>
        ''' <param name="FileName">Nombre del Archivo</param>
        ''' <returns>DataSet</returns>
        ''' <remarks></remarks>
        Public Shared Function GetExcelDataXLSX(ByVal FileName As String) As DataSet
            Dim i As Integer, alen As Integer
            Dim ret As DataSet
            Try
                ' The Using block disposes the workbook when it ends, including when an exception
                ' is thrown.
                Using xLibro As New XLWorkbook(FileName)
                    alen = xLibro.Worksheets.Count
                    ' The DataSet is named after the file name without its folder:
                    ' "C:\in\datos.xlsx" gives "datos.xlsx".
                    ret = New DataSet(IO.Path.GetFileName(FileName))
                    ' ClosedXML numbers worksheets from 1, so the loop runs from 1 to Count.
                    For i = 1 To alen
                        Dim sheet As IXLWorksheet = xLibro.Worksheet(i)
                        Dim firstrow As Boolean = True
                        Dim FirstColum As Integer = 0
                        Dim LastColumn As Integer = 0
                        Dim currenttable As DataTable = New DataTable(sheet.Name)

                        ' First pass: FirstColum is the column of the very first cell enumerated,
                        ' while LastColumn is the largest column seen in any row. If a later row
                        ' starts further left (for example at A while the first row starts at B),
                        ' column A is left out of the table.
                        For Each row As IXLRow In sheet.Rows
                            For Each cella As IXLCell In row.Cells
                                If FirstColum = 0 Then FirstColum = cella.Address.ColumnNumber
                                If cella.Address.ColumnNumber > LastColumn Then LastColumn = cella.Address.ColumnNumber
                            Next
                        Next

                        ' Second pass: the first row becomes the headers and every later row a
                        ' data row. Both are read over the same FirstColum..LastColumn span, so
                        ' each value lands at the same index as its header.
                        For Each row As IXLRow In sheet.Rows
                            If firstrow Then
                                For Each cella As IXLCell In row.Cells(FirstColum, LastColumn)
                                    ' The header text becomes the column name. An empty header
                                    ' gets a default ColumnN name from DataTable, and a repeated
                                    ' header raises DuplicateNameException.
                                    currenttable.Columns.Add(cella.Value.ToString)
                                Next
                                firstrow = False
                            Else
                                ' An empty row is appended first, then filled through Rows(Count -
                                ' 1), which is the row just added.
                                currenttable.Rows.Add()
                                Dim cindex As Integer = 0
                                For Each cella As IXLCell In row.Cells(FirstColum, LastColumn)
                                    ' Stores the text of each cell's value; cindex starts again at
                                    ' 0 for every row.
                                    currenttable.Rows(currenttable.Rows.Count - 1)(cindex) = cella.Value.ToString

                                    cindex += 1
                                Next
                            End If
                        Next
                        ' Each sheet becomes one table named after the sheet, in workbook order.
                        ret.Tables.Add(currenttable)

                    Next

                    xLibro.Dispose()

                    Return ret
                End Using
            Catch ex As Exception
                Dim TmpError As String = String.Format("CLS_Excel.GetExcelDataXLSX: {0}", ex.Message)
                Console.WriteLine(TmpError)
                Throw New Exception(TmpError)
            End Try
        End Function

        ''' <summary>
        ''' Prueba el archivo como xls(2007-) y xlsx(2007+)
        ''' </summary>
        ''' <param name="FileName">Nombre del Archivo</param>
        ''' <returns>dataset del archivo</returns>
        ''' <remarks>Lanza Excepcion si falla</remarks>
        Public Shared Function GetExcelDataSet(FileName As String) As DataSet
            Try
                Try
                    ' The SpreadsheetGear reader is tried first; its failure is kept in ex so that
                    ' both messages can be reported.
                    Return GetExcelData(FileName)
                Catch ex As Exception
                    Try
                        ' ClosedXML is the second attempt and runs only when the first reader
                        ' threw.
                        Return GetExcelDataXLSX(FileName)
                    Catch ex2 As Exception
                        ' {2} is the line break. The result is a blank line, then "(97-2003)" with
                        ' the first reader's message, then another blank line and "(2007-20XX)"
                        ' with the second reader's message; each message already carries its own
                        ' method prefix.
                        Throw New Exception(String.Format("{2}{2}(97-2003){0}{2}{2}(2007-20XX){1}", ex.Message, ex2.Message, vbNewLine))
                    End Try
                End Try
            Catch ex3 As Exception
                ' Every failure, the combined one above included, is wrapped once more, so callers
                ' see the GetExcelDataSet prefix ahead of the inner ones.
                Dim TmpError As String = String.Format("CLS_Excel.GetExcelDataSet: {0}", ex3.Message)
                Console.WriteLine(TmpError)
                Throw New Exception(TmpError)
            End Try
        End Function

        ''' <summary>
        ''' Convierte un archivo CSV en DataTable
        ''' </summary>
        ''' <param name="CSVFilePath">Ruta del archivo CSV</param>
        ''' <returns>DataTable</returns>
        ''' <remarks></remarks>
        Public Shared Function GetCSVFileData(ByVal CSVFilePath As String) As DataTable
            Dim objDT As DataTable = Nothing
            Dim objConn As OdbcConnection = Nothing
            Dim objDA As OdbcDataAdapter = Nothing
            Try
                ' schema.ini has to exist in the CSV's folder before the connection opens, because
                ' the Text Driver reads it from the Dbq folder to learn how to parse the file
                ' named in its section.
                WriteCSVSchema(CSVFilePath)
                Dim objFI As New FileInfo(CSVFilePath)
                Dim reToDT As DataTable = Nothing
                ' Dbq is the CSV's folder. The driver treats each file there as a table, so the
                ' query selects the file by its name in brackets.
                objConn = New OdbcConnection("Driver={Microsoft Text Driver (*.txt; *.csv)};Dbq=" + objFI.Directory.FullName + ";Extensions=asc,csv,tab,txt;Persist Security Info=False")
                objConn.Open()

                ' Query the CSV file
                objDA = New OdbcDataAdapter(String.Format("select * from [{0}]", objFI.Name), objConn)

                'Create new datatable DT : this datatable structure is same as with the CSV file colum 
                reToDT = New DataTable(objFI.Name.Replace(objFI.Extension, ""))

                'Fill the datatable with the csv file 
                objDA.Fill(reToDT)

                objConn.Close()

                ' The returned table is named after the file with every occurrence of its
                ' extension removed: "datos.csv" gives "datos", and "a.csv.csv" gives "a".
                Return reToDT
            Catch ex As Exception
                Dim TmpError As String = String.Format("CLS_Excel.GetCSVFileData: {0}", ex.Message)
                Console.WriteLine(TmpError)
                Throw New Exception(TmpError)
            Finally
                ' The explicit Close above covers success; this block closes the connection only
                ' if it is still open, and disposes both objects on every path.
                If objConn IsNot Nothing AndAlso objConn.State = ConnectionState.Open Then objConn.Close()
                If objConn IsNot Nothing Then objConn.Dispose()
                If objDA IsNot Nothing Then objDA.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Writes a schema.ini next to the CSV that describes only that file: no header line (so
        ''' the first line is read as data), comma-delimited, types guessed from the first 25 rows,
        ''' OEM character set. FileMode.Create truncates any existing schema.ini in the folder, so
        ''' sections for other files there are lost.
        ''' </summary>
        Private Shared Sub WriteCSVSchema(ByVal CSVFilePath As String)

            Try
                Dim objFI As New FileInfo(CSVFilePath)
                Using objFS As New FileStream(Path.Combine(objFI.Directory.FullName, "schema.ini"), FileMode.Create, FileAccess.Write)
                    Using objSW As New StreamWriter(objFS)
                        objSW.WriteLine(String.Format("[{0}]", objFI.Name))

                        objSW.WriteLine("ColNameHeader = False")

                        objSW.WriteLine("Format = CSVDelimited")

                        objSW.WriteLine("MaxScanRows = 25")
                        objSW.WriteLine("CharacterSet=OEM")

                        objSW.Close()
                    End Using
                    objFS.Close()
                End Using
            Catch ex As Exception
                Dim TmpError As String = String.Format("CLS_Excel.WriteCSVSchema: {0}", ex.Message)
                Console.WriteLine(TmpError)
                Throw New Exception(TmpError)
            End Try
        End Sub

        ''' <summary>
        ''' Same ODBC Text Driver read as GetCSVFileData, but the schema.ini first declares one Text
        ''' column per layout field of the named catalog, so those columns come back as strings. ds
        ''' must hold the Catalogo, Fields and Field tables that WriteCSVSchema69 reads.
        ''' </summary>
        Public Shared Function GetCSVFileData69(ByVal CSVFilePath As String, ByVal ds As DataSet, ByVal Catalogo As String, ByVal A69 As String) As DataTable
            Dim objDT As DataTable = Nothing
            Dim objConn As OdbcConnection = Nothing
            Dim objDA As OdbcDataAdapter = Nothing
            Try
                ' The schema is written first because the column list depends on Catalogo and A69.
                WriteCSVSchema69(CSVFilePath, ds, Catalogo, A69)
                Dim objFI As New FileInfo(CSVFilePath)
                Dim reToDT As DataTable = Nothing
                objConn = New OdbcConnection("Driver={Microsoft Text Driver (*.txt; *.csv)};Dbq=" + objFI.Directory.FullName + ";Extensions=asc,csv,tab,txt;Persist Security Info=False")
                objConn.Open()

                ' Query the CSV file
                objDA = New OdbcDataAdapter(String.Format("select * from [{0}]", objFI.Name), objConn)

                'Create new datatable DT : this datatable structure is same as with the CSV file colum 
                reToDT = New DataTable(objFI.Name.Replace(objFI.Extension, ""))

                'Fill the datatable with the csv file 
                objDA.Fill(reToDT)

                objConn.Close()

                Return reToDT
            Catch ex As Exception
                ' The message uses the GetCSVFileData prefix, so errors from this variant read the
                ' same as those from the plain reader.
                Dim TmpError As String = String.Format("CLS_Excel.GetCSVFileData: {0}", ex.Message)
                Console.WriteLine(TmpError)
                Throw New Exception(TmpError)
            Finally
                If objConn IsNot Nothing AndAlso objConn.State = ConnectionState.Open Then objConn.Close()
                If objConn IsNot Nothing Then objConn.Dispose()
                If objDA IsNot Nothing Then objDA.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Writes the same base settings as WriteCSVSchema, then ColN="FN" Text entries, so the
        ''' driver reads each declared column as text instead of guessing its type from the scanned
        ''' rows.
        ''' </summary>
        Private Shared Sub WriteCSVSchema69(ByVal CSVFilePath As String, ByVal ds As DataSet, ByVal Catalogo As String, ByVal A69 As String)

            Try
                Dim objFI As New FileInfo(CSVFilePath)
                Dim Fields_Id As Integer = 0
                Using objFS As New FileStream(Path.Combine(objFI.Directory.FullName, "schema.ini"), FileMode.Create, FileAccess.Write)
                    Using objSW As New StreamWriter(objFS)
                        objSW.WriteLine(String.Format("[{0}]", objFI.Name))

                        objSW.WriteLine("ColNameHeader = False")

                        objSW.WriteLine("Format = CSVDelimited")

                        objSW.WriteLine("MaxScanRows = 25")
                        objSW.WriteLine("CharacterSet=OEM")

                        ' Single quotes are doubled for the Select filter: a catalog named A'B
                        ' becomes Nombre='A''B'. A null Catalogo becomes an empty name. The
                        ' Catalogo table is read before ds is checked, so ds must not be Nothing.
                        Dim drCatalogo() As DataRow = ds.Tables("Catalogo").Select(String.Format("Nombre='{0}'", If(Catalogo, "").Replace("'", "''")))
                        If drCatalogo.Length > 0 Then
                            If ds IsNot Nothing AndAlso ds.Tables.Contains("Fields") AndAlso ds.Tables("Fields").Rows.Count > 0 Then
                                ' Only the first Fields row that matches the catalog's Catalogo_Id
                                ' is used. If none matches, drFields(0) raises an exception that
                                ' comes out as the wrapped error below.
                                Dim drFields() As DataRow = ds.Tables("Fields").Select(String.Format("Catalogo_Id={0}", drCatalogo(0)("Catalogo_Id")))
                                Fields_Id = Convert.ToInt32(drFields(0)("Fields_Id"))
                                If ds IsNot Nothing AndAlso ds.Tables.Contains("Field") AndAlso ds.Tables("Field").Rows.Count > 0 Then
                                    ' Counts the Field rows of that layout with a non-empty
                                    ' PosicionSAT; 5 such rows write Col1="F1" Text through
                                    ' Col5="F5" Text.
                                    Dim drField() As DataRow = ds.Tables("Field").Select(String.Format("Fields_Id={0} and PosicionSAT<>''", Fields_Id))
                                    Dim nColumnas As Integer = drField.Length
                                    For i As Integer = 1 To nColumnas
                                        objSW.WriteLine(String.Format("Col{0}=""F{0}"" Text", i))
                                    Next
                                    ' When A69 equals "69B", one more text column is declared
                                    ' after the layout columns, for example Col6 when there are 5
                                    ' fields.
                                    If A69 = "69B" Then objSW.WriteLine(String.Format("Col{0}=""F{0}"" Text", drField.Length + 1))
                                End If
                            End If
                        End If

                        objSW.Close()
                    End Using
                    objFS.Close()
                End Using
            Catch ex As Exception
                Dim TmpError As String = String.Format("CLS_Excel.WriteCSVSchema: {0}", ex.Message)
                Console.WriteLine(TmpError)
                Throw New Exception(TmpError)
            End Try
        End Sub

        ''' <summary>
        ''' Variant of GetCSVFileData69 whose schema declares one Text column per row of ds's Field
        ''' table, with no catalog lookup.
        ''' </summary>
        Public Shared Function GetCSVFileData69Local(ByVal CSVFilePath As String, ByVal ds As DataSet) As DataTable
            Dim objDT As DataTable = Nothing
            Dim objConn As OdbcConnection = Nothing
            Dim objDA As OdbcDataAdapter = Nothing
            Try
                WriteCSVSchema69Local(CSVFilePath, ds)
                Dim objFI As New FileInfo(CSVFilePath)
                Dim reToDT As DataTable = Nothing
                objConn = New OdbcConnection("Driver={Microsoft Text Driver (*.txt; *.csv)};Dbq=" + objFI.Directory.FullName + ";Extensions=asc,csv,tab,txt;Persist Security Info=False")
                objConn.Open()

                ' Query the CSV file
                objDA = New OdbcDataAdapter(String.Format("select * from [{0}]", objFI.Name), objConn)

                'Create new datatable DT : this datatable structure is same as with the CSV file colum 
                reToDT = New DataTable(objFI.Name.Replace(objFI.Extension, ""))

                'Fill the datatable with the csv file 
                objDA.Fill(reToDT)

                objConn.Close()

                Return reToDT
            Catch ex As Exception
                Dim TmpError As String = String.Format("CLS_Excel.GetCSVFileData: {0}", ex.Message)
                Console.WriteLine(TmpError)
                Throw New Exception(TmpError)
            Finally
                If objConn IsNot Nothing AndAlso objConn.State = ConnectionState.Open Then objConn.Close()
                If objConn IsNot Nothing Then objConn.Dispose()
                If objDA IsNot Nothing Then objDA.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Same base settings as WriteCSVSchema plus one ColN Text entry per row of the Field
        ''' table, so 12 rows give Col1 to Col12. ds must contain a table named Field.
        ''' </summary>
        Private Shared Sub WriteCSVSchema69Local(ByVal CSVFilePath As String, ByVal ds As DataSet)

            Try
                Dim objFI As New FileInfo(CSVFilePath)
                Using objFS As New FileStream(Path.Combine(objFI.Directory.FullName, "schema.ini"), FileMode.Create, FileAccess.Write)
                    Using objSW As New StreamWriter(objFS)
                        objSW.WriteLine(String.Format("[{0}]", objFI.Name))

                        objSW.WriteLine("ColNameHeader = False")

                        objSW.WriteLine("Format = CSVDelimited")

                        objSW.WriteLine("MaxScanRows = 25")
                        objSW.WriteLine("CharacterSet=OEM")
                        ' la configuracion proviene directo de Field
                        Dim nColumnas As Integer = ds.Tables("Field").Rows.Count
                        For i As Integer = 1 To nColumnas
                            objSW.WriteLine(String.Format("Col{0}=""F{0}"" Text", i))
                        Next

                        objSW.Close()
                    End Using
                    objFS.Close()
                End Using
            Catch ex As Exception
                Dim TmpError As String = String.Format("CLS_Excel.WriteCSVSchema: {0}", ex.Message)
                Console.WriteLine(TmpError)
                Throw New Exception(TmpError)
            End Try
        End Sub

        ''' <summary>
        ''' Reads a comma-separated file without ODBC. The columns come from the catalog's layout in
        ''' ds; the file is normalised and rewritten in place; lines up to the one containing "RFC"
        ''' are skipped; each later line becomes one row filled by position. When the catalog is not
        ''' found, the table has no columns.
        ''' </summary>
        Public Shared Function GetCSVFile69New(ByVal CSVFilePath As String, ByVal ds As DataSet, ByVal Catalogo As String, ByVal A69 As String) As DataTable
            Dim sr As System.IO.StreamReader = Nothing

            Try
                Dim reToDT As New DataTable
                Dim posIniDatos As Integer = 0
                Dim filasIniDatos As Integer = 0

                Dim drCatalogo() As DataRow = ds.Tables("Catalogo").Select(String.Format("Nombre='{0}'", If(Catalogo, "").Replace("'", "''")))
                If drCatalogo.Length > 0 Then
                    ' obtener informacion de layout del catalogo
                    Dim tbLayout As DataTable = ds.Tables("Field").Copy
                    ' The layout work runs only when Fields has rows. Working on a copy of Field
                    ' lets rows be deleted without touching ds.
                    If ds IsNot Nothing AndAlso ds.Tables.Contains("Fields") AndAlso ds.Tables("Fields").Rows.Count > 0 Then
                        If ds IsNot Nothing AndAlso ds.Tables.Contains("Configuracion") AndAlso ds.Tables("Configuracion").Rows.Count > 0 Then
                            ' The first Configuracion row of the catalog supplies the starting
                            ' column and row. With no matching row, drConfig(0) raises an
                            ' exception.
                            Dim drConfig() As DataRow = ds.Tables("Configuracion").Select(String.Format("Catalogo_Id={0}", drCatalogo(0)("Catalogo_Id")))
                            ' Obtener columna Inicial Excel
                            posIniDatos = Convert.ToInt32(drConfig(0)("ColumnaInicialExcel"))
                            filasIniDatos = Convert.ToInt32(drConfig(0)("FilaInicialExcel"))
                        End If
                        ' Eliminar informacion que no corresponde al catalogo
                        Dim drFieldsCat() As DataRow = ds.Tables("Fields").Select(String.Format("Catalogo_Id={0}", drCatalogo(0)("Catalogo_Id")))
                        ' fieldsIdCat stays Nothing when the catalog has no Fields row.
                        Dim fieldsIdCat As String = If(drFieldsCat.Length > 0, drFieldsCat(0)("Fields_Id").ToString, Nothing)
                        ' Deletes rows outside the catalog's layout or with PosicionSAT "0",
                        ' walking backwards so the indexes stay valid when Delete removes a row
                        ' from the collection at once. AcceptChanges then drops rows that were
                        ' only marked as deleted.
                        For iRow As Integer = tbLayout.Rows.Count - 1 To 0 Step -1
                            Dim dr As DataRow = tbLayout.Rows(iRow)
                            If dr("Fields_Id").ToString <> fieldsIdCat Or dr("PosicionSAT").ToString = "0" Then
                                dr.Delete()
                            End If
                        Next
                        tbLayout.AcceptChanges()

                        ' Obtener tabla Field con layout de SAT
                        Dim tbLayOutSAT As DataTable = ds.Tables("Field").Clone
                        ' PosicionSAT is recreated as Int32 so the later sort is numeric: as text
                        ' "10" sorts before "9", as integers 9 comes first. The recreated column
                        ' moves to the end, which does no harm because ImportRow copies values by
                        ' column name.
                        tbLayOutSAT.Columns.Remove(tbLayOutSAT.Columns("PosicionSAT"))
                        tbLayOutSAT.Columns.Add("PosicionSAT", System.Type.GetType("System.Int32"))
                        Dim dfRow As DataRow = Nothing
                        For Each dr As DataRow In tbLayout.Rows
                            dfRow = tbLayOutSAT.NewRow
                            ' A non-numeric PosicionSAT makes Convert.ToInt32 throw here. The row
                            ' from NewRow is never added; ImportRow copies dr itself into the
                            ' table.
                            dr("PosicionSAT") = Convert.ToInt32(dr("PosicionSAT"))
                            dfRow = dr
                            tbLayOutSAT.ImportRow(dfRow)
                        Next
                        ' Sorting the DefaultView and calling ToTable produces a new table in
                        ' ascending PosicionSAT order, which is the order in which the columns are
                        ' created below.
                        tbLayOutSAT.DefaultView.Sort = "PosicionSAT ASC"
                        tbLayOutSAT = tbLayOutSAT.DefaultView.ToTable
                        If Not tbLayOutSAT Is Nothing AndAlso tbLayOutSAT.Rows.Count > 0 Then
                            ' crear columnas en archivo a leer
                            Dim drField() As DataRow = tbLayOutSAT.Select("PosicionSAT>0")
                            ' Placeholder columns F1..F(n-1) stand for the file columns before the
                            ' start column. ColumnaInicialExcel 3 adds F1 and F2, so the first
                            ' layout field lines up with the third value of each line.
                            If posIniDatos > 1 Then
                                For index = 1 To posIniDatos - 1
                                    reToDT.Columns.Add(String.Format("F{0}", index))
                                Next
                            End If
                            For Each df As DataRow In drField
                                ' Only fields with Excluir "0" or empty get a column, named by
                                ' FieldLORVAVEX. A repeated name makes Columns.Add throw
                                ' DuplicateNameException.
                                If df("Excluir").ToString = "0" Or df("Excluir").ToString = "" Then
                                    reToDT.Columns.Add(df("FieldLORVAVEX").ToString)
                                End If
                            Next
                        End If
                    End If
                End If
                sr = New System.IO.StreamReader(CSVFilePath, System.Text.Encoding.Default)
                ' Removes every line feed that is not preceded by a carriage return, joining
                ' records split by bare LF breaks while keeping CRLF row ends. The result is
                ' written back over the same file, changing it on disk, and the file is then
                ' reopened for reading.
                Dim contenido = System.Text.RegularExpressions.Regex.Replace(sr.ReadToEnd(), "(?<!\r)\n", "")
                sr.Close()
                sr.Dispose()
                System.IO.File.WriteAllText(CSVFilePath, contenido, System.Text.Encoding.Default)
                sr = New System.IO.StreamReader(CSVFilePath, System.Text.Encoding.Default)
                ' Leer archivo para buscar encabezados
                Dim existeRFC As Boolean = False
                Dim datos() As String
                ' Skips every line up to and including the first one that contains "RFC", which is
                ' treated as the header. If no line contains it, ReadLine returns Nothing at the
                ' end and .ToString throws.
                While existeRFC = False
                    Dim linea = sr.ReadLine.ToString

                    If linea.Contains("RFC") Then
                        existeRFC = True
                    End If
                End While

                ' A FilaInicialExcel above 1 adds that many empty rows ahead of the data, so 4
                ' adds four blank rows; 0 or 1 adds none.
                If filasIniDatos > 1 Then
                    For index = 1 To filasIniDatos
                        Dim newRow As DataRow
                        newRow = reToDT.NewRow
                        reToDT.Rows.Add(newRow)
                    Next
                End If

                While Not (sr.EndOfStream)
                    ' Splits on commas followed by an even number of double quotes up to the end
                    ' of the line, that is, commas outside quoted fields. a,"b,c",d gives a, "b,c"
                    ' and d, with the quotes kept in the value.
                    datos = Regex.Split(sr.ReadLine(), ",(?=(?:[^""]*""[^""]*"")*[^""]*$)")
                    Dim newRow As DataRow
                    newRow = reToDT.NewRow
                    ' Fills the columns by position. Values beyond the column count are ignored,
                    ' and missing trailing values leave DBNull: 3 values for 5 columns fill only
                    ' the first three.
                    For i = 0 To reToDT.Columns.Count - 1
                        If datos.Length = reToDT.Columns.Count Then
                            newRow(i) = datos(i)
                        Else
                            If i <= datos.Length - 1 Then
                                newRow(i) = datos(i)
                            End If
                        End If
                    Next
                    reToDT.Rows.Add(newRow)
                End While
                sr.Close()
                sr.Dispose()
                Return reToDT
            Catch ex As Exception
                Dim TmpError As String = String.Format("CLS_Excel.GetCSVFile69New: {0}", ex.Message)
                Console.WriteLine(TmpError)
                Throw New Exception(TmpError)
            Finally
                ' Dispose runs on every path; calling it again after the explicit Dispose above
                ' has no further effect.
                If sr IsNot Nothing Then sr.Dispose()

            End Try
        End Function

        ''' <summary>
        ''' Reads a pipe-delimited file whose first line holds the column names. Double quotes are
        ''' stripped from the names only, and each following line fills a row by position under the
        ''' same truncating and DBNull rules as GetCSVFile69New. Quotes do not protect a pipe inside
        ''' a value.
        ''' </summary>
        Public Shared Function GetCSVFile69NewLocal(ByVal CSVFilePath As String) As DataTable
            Dim sr As System.IO.StreamReader = Nothing

            Try
                Dim reToDT As New DataTable
                Dim tituloColum() As String
                sr = New System.IO.StreamReader(CSVFilePath, System.Text.Encoding.Default)
                ' An empty file makes ReadLine return Nothing and Split throw, which comes out as
                ' the wrapped error below.
                tituloColum = sr.ReadLine.Split("|"c)

                For Each tituloColumna As String In tituloColum
                    ' Repeated header names raise DuplicateNameException; empty ones get default
                    ' column names.
                    reToDT.Columns.Add(tituloColumna.Replace("""", ""))
                Next
                Dim datos() As String
                While Not (sr.EndOfStream)
                    datos = sr.ReadLine.Split("|"c)
                    Dim newRow As DataRow
                    newRow = reToDT.NewRow
                    For i = 0 To reToDT.Columns.Count - 1
                        If datos.Length = reToDT.Columns.Count Then
                            newRow(i) = datos(i)
                        Else
                            If i <= datos.Length - 1 Then
                                newRow(i) = datos(i)
                            End If
                        End If
                    Next
                    reToDT.Rows.Add(newRow)
                End While
                sr.Close()
                sr.Dispose()
                Return reToDT
            Catch ex As Exception
                Dim TmpError As String = String.Format("CLS_Excel.GetCSVFile69NewLocal: {0}", ex.Message)
                Console.WriteLine(TmpError)
                Throw New Exception(TmpError)
            Finally
                If sr IsNot Nothing Then sr.Dispose()

            End Try
        End Function

        ''' <summary>
        ''' Loads an .xlsx file with the DevExpress Spreadsheet engine and turns every worksheet
        ''' into a DataTable named after the sheet. Row 0 gives the headers, and each later row up
        ''' to the last used one gives a data row, across columns 0 to the last used column.
        ''' </summary>
        Public Shared Function GetDataOfExcel(ByVal FileName As String)
            Dim workBook As DevExpress.Spreadsheet.Workbook = Nothing
            Try
                Dim TmpDataSet As New DataSet
                workBook = New DevExpress.Spreadsheet.Workbook()
                ' A FileStream opened with only FileMode.Open asks for read/write access, so a
                ' read-only file or one locked by another program fails to open.
                Using fs As New FileStream(FileName, FileMode.Open)
                    ' Load a workbook from a stream.
                    workBook.LoadDocument(fs, DevExpress.Spreadsheet.DocumentFormat.Xlsx)

                    ' Columns holds the last used row index and Rows the last used column index,
                    ' both 0-based. A sheet filled over A1:C10 gives Columns 9 and Rows 2, that
                    ' is, three table columns and nine data rows.
                    For indexWorksheet As Integer = 0 To workBook.Worksheets.Count - 1
                        ' calculamos la ultima fila para implementar el for y así leer las filas
                        Dim Columns As Integer = workBook.Worksheets(indexWorksheet).Rows.LastUsedIndex
                        ' calculamos el numero de columnas existentes en el libreto o archivo
                        Dim Rows As Integer = workBook.Worksheets(indexWorksheet).Columns.LastUsedIndex
                        ' Creamos el DataTable
                        Dim tablaDatos As New DataTable(workBook.Worksheets(indexWorksheet).Name)

                        Dim encabezadoBoolean As Boolean = True

                        ' Creamos ciclo for y así leer las filas del libro y agregar los encabezados
                        Dim fila As String = String.Empty
                        For xcell = 0 To Rows
                            ' TextValue is Nothing when the header cell does not hold text, for
                            ' example a number; the column is then named Column_n after its index.
                            fila = workBook.Worksheets(indexWorksheet).Columns(xcell)(0).Value.TextValue

                            'Agregamos en encabezado de la columna
                            tablaDatos.Columns.Add(IIf(fila IsNot Nothing, fila, String.Format("Column_{0}", xcell)))
                        Next

                        ' si deseamos que añada las filas desde la segunda, iniciamos el siguiente for
                        ' en 1, saltádonos así el primer renglón o renglón 0
                        For j As Integer = 1 To Columns
                            ' usamos NewRow para crear una nueva fila
                            Dim rowAdd = tablaDatos.NewRow

                            ' en bucle for para crear las columnnas a llenar en la tabla, 
                            ' usamos Rows, que tiene el índice de la última columna
                            For xcell = 0 To Rows
                                ' Stores each cell's Value object into the column with the same
                                ' index.
                                rowAdd(xcell) = workBook.Worksheets(indexWorksheet).Columns(xcell)(j).Value
                            Next

                            ' finalmente agregamos la fila al DataTable
                            tablaDatos.Rows.Add(rowAdd)
                        Next

                        ' Tables are added in worksheet order, each named after its sheet.
                        TmpDataSet.Tables.Add(tablaDatos)
                    Next
                    ' Returning inside Using closes the stream; Finally then disposes the
                    ' workbook.
                    Return TmpDataSet
                End Using

            Catch ex As Exception

                ' Only the message is kept in the new exception.
                Throw New Exception(String.Format("GetDataOfExcel:{0}", ex.Message))

            Finally
                workBook.Dispose()
            End Try
        End Function

#End Region 'Miembros Shared

    End Class
End Namespace
