Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace TcpSocket
    ''' <summary>
    ''' Cliente TCP que se reconecta solo. Cada mensaje viaja como una línea de texto UTF-8 terminada en LF
    ''' (el mismo formato que CLS_ConnectedClient). Los eventos se disparan en un hilo de fondo.
    ''' </summary>
    Public Class CLS_Client
        Public Class ServerConnectionEventArgs
            Inherits EventArgs
            Public Property IsConnected As Boolean
            Public Property Message As String
        End Class

        Public Event OnServerConnection(sender As CLS_Client, e As ServerConnectionEventArgs)
        Public Event OnReceive(sender As CLS_Client, ReceivedMessage As String)

        Private ReadOnly sync As New Object
        Private tcp As TcpClient
        Private writer As StreamWriter
        Private worker As Thread
        Private stopRequested As Boolean

        Public ReadOnly Property Connecting As Boolean

        ''' <summary>
        ''' Conecta en segundo plano; si no puede o se pierde la conexión, reintenta cada ReconnectionTime ms
        ''' hasta que se llame Disconnect.
        ''' </summary>
        Public Sub Connect(HostName As String, Port As Integer, ReconnectionTime As Integer)
            Disconnect()
            stopRequested = False
            worker = New Thread(Sub() Run(HostName, Port, Math.Max(10, ReconnectionTime))) With {.IsBackground = True}
            worker.Start()
        End Sub

        Public Sub Disconnect()
            stopRequested = True
            CloseConnection()
        End Sub

        Public Sub Send(Message As String)
            SyncLock sync
                If writer Is Nothing Then Throw New Exception("No hay conexión con el servidor.")
                writer.Write(Message & vbLf)
                writer.Flush()
            End SyncLock
        End Sub

        Private Sub Run(HostName As String, Port As Integer, ReconnectionTime As Integer)
            Dim reportedDown As Boolean = False
            Do Until stopRequested
                Dim wasConnected As Boolean = False
                Try
                    _Connecting = True
                    Dim client As New TcpClient()
                    client.Connect(HostName, Port)
                    Dim stream = client.GetStream()
                    SyncLock sync
                        tcp = client
                        writer = New StreamWriter(stream, New UTF8Encoding(False))
                    End SyncLock
                    _Connecting = False
                    wasConnected = True : reportedDown = False
                    RaiseEvent OnServerConnection(Me, New ServerConnectionEventArgs With {.IsConnected = True, .Message = String.Format("Conectado a {0}:{1}", HostName, Port)})
                    Dim reader As New StreamReader(stream, Encoding.UTF8)
                    Do
                        Dim line = reader.ReadLine()
                        If line Is Nothing Then Exit Do
                        If line.Length > 0 Then RaiseEvent OnReceive(Me, line)
                    Loop
                    Throw New IOException("El servidor cerró la conexión.")
                Catch ex As Exception
                    _Connecting = False
                    CloseConnection()
                    ' A failure is reported once; the retries that follow stay quiet until the next connection.
                    If Not stopRequested AndAlso (wasConnected OrElse Not reportedDown) Then
                        reportedDown = True
                        RaiseEvent OnServerConnection(Me, New ServerConnectionEventArgs With {.IsConnected = False, .Message = ex.Message})
                    End If
                End Try
                If Not stopRequested Then Thread.Sleep(ReconnectionTime)
            Loop
        End Sub

        Private Sub CloseConnection()
            SyncLock sync
                writer = Nothing
                If tcp IsNot Nothing Then tcp.Close()
                tcp = Nothing
            End SyncLock
        End Sub
    End Class
End Namespace
