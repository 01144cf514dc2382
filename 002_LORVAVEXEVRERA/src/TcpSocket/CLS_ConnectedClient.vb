Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace TcpSocket
    ''' <summary>
    ''' Un cliente aceptado por CLS_Server. Mensajes: una línea UTF-8 terminada en LF (como CLS_Client).
    ''' La lectura empieza cuando se engancha el primer manejador de OnReceive, así no se pierde nada.
    ''' </summary>
    Public Class CLS_ConnectedClient
        ''' <summary>
        ''' Handlers run on the reader thread, one call per non-empty line, with the line terminator
        ''' already removed.
        ''' </summary>
        Public Delegate Sub ReceiveHandler(sender As CLS_ConnectedClient, ReceivedMessage As String)
        Public Delegate Sub DisconnectedHandler(sender As CLS_ConnectedClient)

        Public Property Id As String
        Public Property [Module] As String
        Public Property Name As String
        Public Property Description As String
        Public Property [Alias] As String
        ''' <summary>
        ''' Set once per instance and never changed, unlike Id and the other settable properties, so
        ''' it tells two connections apart.
        ''' </summary>
        Public ReadOnly Property SocketId As String = Guid.NewGuid().ToString()
        Public ReadOnly Property ClientSocket As Socket

        Public Event OnDisconnected As DisconnectedHandler
        Private receiveHandlers As ReceiveHandler
        ''' <summary>
        ''' 0 until the first OnReceive handler is attached, then 1 for good; Interlocked.Exchange
        ''' lets only one attach start ReadLoop, even when several attach at once.
        ''' </summary>
        Private readerStarted As Integer
        Private ReadOnly stream As NetworkStream
        Private ReadOnly writeLock As New Object

        Public Custom Event OnReceive As ReceiveHandler
            AddHandler(value As ReceiveHandler)
                ' The handler is added before the reader starts, so the first line read already
                ' has a handler to go to.
                receiveHandlers = CType([Delegate].Combine(receiveHandlers, value), ReceiveHandler)
                If Interlocked.Exchange(readerStarted, 1) = 0 Then
                    ' A background thread, so an open connection does not keep the process alive.
                    Dim t As New Thread(AddressOf ReadLoop) With {.IsBackground = True}
                    t.Start()
                End If
            End AddHandler
            RemoveHandler(value As ReceiveHandler)
                receiveHandlers = CType([Delegate].Remove(receiveHandlers, value), ReceiveHandler)
            End RemoveHandler
            RaiseEvent(sender As CLS_ConnectedClient, ReceivedMessage As String)
                ' A local copy, so a RemoveHandler that empties the list between the check and the
                ' call cannot lead to a call on Nothing.
                Dim handlers = receiveHandlers
                If handlers IsNot Nothing Then handlers(sender, ReceivedMessage)
            End RaiseEvent
        End Event

        Public Sub New(AcceptedClient As Socket)
            ClientSocket = AcceptedClient
            ' True hands the socket to the stream: closing or disposing the stream closes the
            ' socket too.
            stream = New NetworkStream(AcceptedClient, True)
        End Sub

        Public Sub Send(Message As String)
            ' The appended LF is the message boundary; an LF inside Message would reach a line
            ' reader such as ReadLoop as two messages.
            Dim data = Encoding.UTF8.GetBytes(Message & vbLf)
            ' Keeps concurrent Send calls from interleaving their bytes on the stream; reads are
            ' not under this lock.
            SyncLock writeLock
                stream.Write(data, 0, data.Length)
            End SyncLock
        End Sub

        Private Sub ReadLoop()
            Try
                ' ReadLine strips LF, CR or CR LF, and the reader decodes UTF-8 characters whose
                ' bytes arrive in separate packets.
                Dim reader As New StreamReader(stream, Encoding.UTF8)
                Do
                    Dim line = reader.ReadLine()
                    ' Nothing means the peer closed the connection; read errors end the loop
                    ' through the Catch instead.
                    If line Is Nothing Then Exit Do
                    ' Blank lines, such as a bare LF from the peer, raise nothing.
                    If line.Length > 0 Then RaiseEvent OnReceive(Me, line)
                Loop
            Catch ex As Exception
            End Try
            Try
                ClientSocket.Close()
            Catch
            End Try
            ' Raised once, on the reader thread, after the socket is closed; if no OnReceive
            ' handler was ever attached the reader never runs, so this never fires.
            RaiseEvent OnDisconnected(Me)
        End Sub
    End Class
End Namespace
