''' <summary>
''' Starts stubs/LicenseServer (the licence services stand-in that always refuses) on 127.0.0.1 at
''' the port of LicenseCore's default service URLs, and stops it after the tests.
''' </summary>
Public Class LicenseServerFixture
    Implements IDisposable

    Public Const Port As Integer = 8731
    Private ReadOnly _server As New StandIn("python3", $"""{Path.Combine(StandIn.Stubs, "LicenseServer", "license_server.py")}"" {{port}}", port:=Port)

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
    End Sub
End Class
