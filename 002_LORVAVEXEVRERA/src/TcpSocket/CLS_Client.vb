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
        Private generation As Integer ' each Connect starts a new one; Disconnect ends the current one

        Public ReadOnly Property Connecting As Boolean

        ''' <summary>
        ''' Conecta en segundo plano; si no puede o se pierde la conexión, reintenta cada ReconnectionTime ms
        ''' hasta que se llame Disconnect.
        ''' </summary>
        Public Sub Connect(HostName As String, Port As Integer, ReconnectionTime As Integer)
            Disconnect()
            Dim gen = Interlocked.Increment(generation)
            Dim worker As New Thread(Sub() Run(HostName, Port, Math.Max(10, ReconnectionTime), gen)) With {.IsBackground = True}
            worker.Start()
        End Sub

        Public Sub Disconnect()
            Interlocked.Increment(generation)
            CloseConnection()
        End Sub

        Public Sub Send(Message As String)
            SyncLock sync
                If writer Is Nothing Then Throw New Exception("No hay conexión con el servidor.")
                writer.Write(Message & vbLf)
                writer.Flush()
            End SyncLock
        End Sub

        Private Sub Run(HostName As String, Port As Integer, ReconnectionTime As Integer, gen As Integer)
            Dim reportedDown As Boolean = False
            Do While gen = generation
                Dim wasConnected As Boolean = False
                Try
                    _Connecting = True
                    Dim client As New TcpClient()
                    client.Connect(HostName, Port)
                    Dim stream = client.GetStream()
                    SyncLock sync
                        If gen <> generation Then client.Close() : Exit Do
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
                    If gen = generation Then CloseConnection() ' a stale run's socket was closed by Disconnect
                    ' A failure is reported once; the retries that follow stay quiet until the next connection.
                    If gen = generation AndAlso (wasConnected OrElse Not reportedDown) Then
                        reportedDown = True
                        RaiseEvent OnServerConnection(Me, New ServerConnectionEventArgs With {.IsConnected = False, .Message = ex.Message})
                    End If
                End Try
                If gen = generation Then Thread.Sleep(ReconnectionTime)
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
