''' <summary>
''' Starts stubs/LicenseServer (the licence services stand-in that always refuses) on 127.0.0.1 at
''' the port of LicenseCore's default service URLs, and stops it after the tests.
''' </summary>
Public Class LicenseServerFixture
    Implements IDisposable

    Public Const Port As Integer = 8731
    Private ReadOnly _server As Process

    Public Sub New()
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(dir.FullName, "stubs", "LicenseServer", "license_server.py"))
            dir = dir.Parent
        Loop
        _server = Process.Start(New ProcessStartInfo("python3", String.Format("""{0}"" {1}", Path.Combine(dir.FullName, "stubs", "LicenseServer", "license_server.py"), Port)) With {.UseShellExecute = False})
        For i As Integer = 1 To 100
            Try
                Using client As New Net.Sockets.TcpClient("127.0.0.1", Port)
                    Return
                End Using
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New Exception("The licence server stand-in did not start.")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _server.HasExited Then _server.Kill()
        _server.Dispose()
    End Sub
End Class
