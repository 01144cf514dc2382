Imports System.Drawing
Imports LORVAVEX.EVRERA.BusinessLayer

Public Class FilesAndExcelTests

    ''' <summary>
    ''' The same per-call temp folder helper as in the config tests; each test writes into its own
    ''' folder, which is not removed.
    ''' </summary>
    Private Shared Function TempFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "evrera_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Public Class Persona
        Public Property Nombre As String
        Public Property Edad As Integer
    End Class

    <Fact>
    Public Sub Xml_SerializeAndReadBack()
        ' The ampersand has to be escaped when written and restored when read, or the text would
        ' not come back equal.
        Dim xml = CLS_Xml.SerializeObjectIntoXml(New Persona With {.Nombre = "Ana & Luis", .Edad = 7})
        Dim back = CType(CLS_Xml.DeserializeXmlIntoObject(xml, GetType(Persona)), Persona)
        Assert.Equal("Ana & Luis", back.Nombre)
        Assert.Equal(7, back.Edad)
        ' WriteXMLString reports success as True instead of throwing.
        Assert.True(CLS_Xml.WriteXMLString(Path.Combine(TempFolder(), "persona.xml"), "<a>1</a>"))
    End Sub

    <Fact>
    Public Sub Zip_CompressAndDecompress()
        Dim folder = TempFolder()
        Dim zipFile = Path.Combine(folder, "datos.zip")
        ' Arguments are the entry name inside the archive, its text and the archive path; the ñ
        ' checks that non-ASCII text survives.
        Assert.True(CLS_Zip.CompressFile("datos.xml", "<a>ñ</a>", zipFile))
        ' The out folder does not exist yet, so DecompressFile has to create it; it returns the
        ' path it wrote, which is read back.
        Dim outFile = Path.Combine(folder, "out", "datos.xml")
        Assert.Equal("<a>ñ</a>", File.ReadAllText(CLS_Zip.DecompressFile(zipFile, outFile)))
    End Sub

    ''' <summary>A stream that hands out one byte a read, as a network stream may.</summary>
    Private Class OneByteAtATimeStream
        Inherits MemoryStream
        Public Sub New(ByVal data As Byte())
            MyBase.New(data)
        End Sub
        ''' <summary>
        ''' Caps each Read at one byte, so code that expects a single Read to fill the buffer would
        ''' get only the first byte.
        ''' </summary>
        Public Overrides Function Read(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) As Integer
            Return MyBase.Read(buffer, offset, Math.Min(count, 1))
        End Function
    End Class

    <Fact>
    Public Sub FileAccess_WriteReadMove()
        Dim folder = TempFolder()
        Dim f = Path.Combine(folder, "a.txt")
        Assert.True(CLS_FileAccess.WriteTextFile(f, "hola"))
        Assert.Equal("hola", CLS_FileAccess.ReadTextFile(f))
        Assert.True(CLS_FileAccess.WriteFile(f, {1, 2, 3}))
        Assert.Equal(New Byte() {1, 2, 3}, CLS_FileAccess.GetFileAsByteArray(f))
        ' Passes only if GetStreamAsByteArray keeps reading until Read returns 0: three bytes take
        ' three reads here.
        Assert.Equal(New Byte() {1, 2, 3}, CLS_FileAccess.GetStreamAsByteArray(New OneByteAtATimeStream({1, 2, 3})))
        Dim target = Path.Combine(folder, "dest")
        Directory.CreateDirectory(target)
        ' The file keeps its name and only changes folder, as the next check shows.
        Assert.True(CLS_FileAccess.MoveToDirectory(f, target))
        Assert.True(File.Exists(Path.Combine(target, "a.txt")))
    End Sub

    <Fact>
    Public Sub Image_BytesAndShrink()
        Dim folder = TempFolder()
        Using bmp As New Bitmap(40, 80)
            ' A blank 40×80 bitmap: only sizes are checked, so the pixels do not matter.
            Dim bytes = CLS_Image.ConvertImageToByteArray(bmp, Imaging.ImageFormat.Png)
            Using back = CLS_Image.GetImageFromByteArray(bytes)
                Assert.Equal(New Size(40, 80), back.Size)
            End Using
            Dim target = Path.Combine(folder, "small.jpg")
            ' 40×80 to 20×40 keeps the 1:2 aspect ratio, so the saved image must have exactly the
            ' requested size.
            Assert.True(CLS_Image.ShrinkImage(New Bitmap(bmp), target, 20, 40))
            Using small = Image.FromFile(target)
                Assert.Equal(New Size(20, 40), small.Size)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Csv_PipeSeparatedParser()
        Dim f = Path.Combine(TempFolder(), "69b.csv")
        ' Pipe-separated, with quoted headers; the third line has one field fewer, so its missing
        ' column must become DBNull rather than an error.
        File.WriteAllText(f, """RFC""|""Nombre""|Situacion" & vbCrLf & "AAA010101AAA|Empresa|Definitivo" & vbCrLf & "BBB020202BBB|Otra" & vbCrLf)
        Dim dt = CLS_Excel.GetCSVFile69NewLocal(f)
        ' The quotes around header names are stripped from the column names.
        Assert.Equal({"RFC", "Nombre", "Situacion"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("Definitivo", dt.Rows(0)("Situacion"))
        Assert.True(IsDBNull(dt.Rows(1)("Situacion")))
    End Sub

    <Fact>
    Public Sub Csv_CatalogLayoutParser()
        Dim ds As New DataSet()
        ' The layout tables: Catalogo maps a name to Catalogo_Id, Fields maps that id to a
        ' Fields_Id, and Field gives, for each Fields_Id, a column's SAT position, exclusion flag
        ' and output name.
        Dim cat = ds.Tables.Add("Catalogo") : cat.Columns.Add("Nombre") : cat.Columns.Add("Catalogo_Id")
        cat.Rows.Add("69B", "1")
        Dim fld = ds.Tables.Add("Field") : fld.Columns.Add("Fields_Id") : fld.Columns.Add("PosicionSAT") : fld.Columns.Add("Excluir") : fld.Columns.Add("FieldLORVAVEX")
        ' The rows are out of position order and the third is excluded; the output must order by
        ' PosicionSAT, RFC at 1 before NOMBRE at 2, and drop NOTA.
        fld.Rows.Add("1", "2", "0", "NOMBRE") : fld.Rows.Add("1", "1", "0", "RFC") : fld.Rows.Add("1", "3", "1", "NOTA")
        Dim fls = ds.Tables.Add("Fields") : fls.Columns.Add("Catalogo_Id") : fls.Columns.Add("Fields_Id") : fls.Rows.Add("1", "1")
        Dim f = Path.Combine(TempFolder(), "69.csv")
        ' Two lines come before the data, yet only one row must result; the quoted field with a
        ' comma stays one field and keeps its quotes.
        File.WriteAllText(f, "Listado" & vbCrLf & "RFC,Nombre" & vbCrLf & "AAA010101AAA,""Empresa, SA""" & vbCrLf)
        Dim dt = CLS_Excel.GetCSVFile69New(f, ds, "69B", "")
        Assert.Equal({"RFC", "NOMBRE"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("""Empresa, SA""", dt.Rows(0)("NOMBRE"))
        ' A bare line feed is dropped, and only it.
        File.WriteAllText(f, "RFC" & vbCrLf & "BBB020202BBB,Otra" & vbLf & "SA" & vbCrLf)
        ' With a bare LF between Otra and SA, the pieces join into one field, while CR LF still
        ' ends the record.
        Assert.Equal("OtraSA", CLS_Excel.GetCSVFile69New(f, ds, "69B", "").Rows(0)("NOMBRE"))
        ' The catalogue's fields are those of its Fields row, whatever its id.
        fls.Rows(0).ItemArray = {"1", "2"}
        ' This row belongs to Fields_Id 2, now the catalogue's, so CLAVE becomes the only column
        ' and the Fields_Id 1 rows no longer count.
        fld.Rows.Add("2", "1", "0", "CLAVE")
        Assert.Equal({"CLAVE"}, CLS_Excel.GetCSVFile69New(f, ds, "69B", "").Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
    End Sub

    <Fact>
    Public Sub Excel_SaveXlsAndReadBack()
        Dim folder = TempFolder()
        Dim dt As New DataTable("Datos")
        dt.Columns.Add("Clave", GetType(String)) : dt.Columns.Add("Cantidad", GetType(Integer))
        dt.Rows.Add("A1", 5) : dt.Rows.Add("B2", 12)
        ' 0 means success; the .xls extension is added to the given base name.
        Assert.Equal(0, CLS_Excel.Save2ExcelFile(dt, folder, "reporte"))
        Dim file = Path.Combine(folder, "reporte.xls")
        Assert.True(IO.File.Exists(file))
        Dim back = CLS_Excel.GetExcelData(file).Tables(0)
        Assert.Equal("Cantidad", back.Columns(1).ColumnName)
        Assert.Equal("B2", back.Rows(1)("Clave"))
        ' Values come back as text: the integer 12 reads as the string "12", and the header row
        ' becomes the column names rather than a data row.
        Assert.Equal("12", back.Rows(1)("Cantidad"))
    End Sub

    <Fact>
    Public Sub Excel_ReadXlsx()
        Dim file = Path.Combine(TempFolder(), "libro.xlsx")
        ' The workbook is built with ClosedXML, so the reader is tested against a real xlsx file.
        Using wb As New ClosedXML.Excel.XLWorkbook()
            Dim ws = wb.Worksheets.Add("Hoja")
            ws.Cell(1, 1).Value = "Clave" : ws.Cell(1, 2).Value = "Nombre"
            ws.Cell(2, 1).Value = "X9" : ws.Cell(2, 2).Value = "Uno"
            wb.SaveAs(file)
        End Using
        ' Each sheet becomes a DataTable named after it, with the first row as column names and
        ' the rest as data.
        Dim back = CLS_Excel.GetExcelDataXLSX(file).Tables("Hoja")
        Assert.Equal("Nombre", back.Columns(1).ColumnName)
        Assert.Equal("Uno", back.Rows(0)("Nombre"))
    End Sub

End Class
