''' <summary>
''' Round-trips a CLS_LicenseConfig_Info through its .sys file in a fresh temporary folder, checking
''' that the licence string doesn't appear verbatim in the file and that all four fields load back
''' unchanged.
''' </summary>
Public Class LicenseConfigTests

    <Fact>
    Public Sub LicenseConfig_SavesEncryptedAndLoadsBack()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            ' A rooted ProgramCode puts the .sys file in the temporary folder.
            Dim code As String = Path.Combine(dir, "ConfigTest")
            Call New CLS_LicenseConfig_Info(code) With {.License = "no-licence", .ProgramCode = "ConfigTest", .ProgramSerialKey = "no-key", .PcMac = "02FC00000001"}.Save()
            ' This only proves the plain licence text is absent from the file; it says nothing
            ' about the format actually written.
            Assert.DoesNotContain("no-licence", File.ReadAllText(code & ".sys"))
            Dim loaded As New CLS_LicenseConfig_Info(code)
            loaded.Load()
            Assert.Equal("no-licence", loaded.License)
            Assert.Equal("ConfigTest", loaded.ProgramCode)
            Assert.Equal("no-key", loaded.ProgramSerialKey)
            Assert.Equal("02FC00000001", loaded.PcMac)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
