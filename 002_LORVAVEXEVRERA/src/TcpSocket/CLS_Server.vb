Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace TcpSocket
    ''' <summary>
    ''' Servidor TCP: acepta conexiones en un hilo de fondo y entrega cada socket en SocketAccepted.
    ''' </summary>
    Public Class CLS_Server
        ''' <summary>
        ''' Datos del evento SocketAccepted (el nombre lo fija el código que lo consume).
        ''' </summary>
        Public Class SocketAcceptedEventHandler
            Inherits EventArgs
            Public Property AcceptedClient As Socket
        End Class

        Public Delegate Sub SocketAcceptedHandler(sender As Object, e As SocketAcceptedEventHandler)
        ''' <summary>
        ''' Raised on the accept thread for each connection; if a handler throws, its message is
        ''' written to the console and accepting goes on.
        ''' </summary>
        Public Event SocketAccepted As SocketAcceptedHandler

        Private listener As TcpListener

        Public ReadOnly Property Listening As Boolean

        Public Sub Start(Port As Integer)
            ' Calling Start again moves to the new port instead of leaving the previous listener
            ' open.
            [Stop]()
            ' IPAddress.Any accepts connections on every local interface.
            listener = New TcpListener(IPAddress.Any, Port)
            listener.Start()
            _Listening = True
            ' Each loop keeps its own listener, so after a restart the old loop fails on its
            ' stopped listener and exits while the new loop runs.
            Dim current = listener
            Dim t As New Thread(Sub() AcceptLoop(current)) With {.IsBackground = True}
            t.Start()
        End Sub

        Public Sub [Stop]()
            ' Stopping the listener makes a blocked AcceptSocket throw, which is what ends
            ' AcceptLoop.
            _Listening = False
            If listener IsNot Nothing Then listener.Stop()
            listener = Nothing
        End Sub

        Private Sub AcceptLoop(current As TcpListener)
            Do
                Dim s As Socket
                Try
                    s = current.AcceptSocket()
                Catch ex As Exception
                    Exit Do ' listener stopped
                End Try
                Try
                    RaiseEvent SocketAccepted(Me, New SocketAcceptedEventHandler With {.AcceptedClient = s})
                Catch ex As Exception
                    Console.WriteLine(String.Format("CLS_Server.SocketAccepted: {0}", ex.Message))
                End Try
            Loop
        End Sub
    End Class
End Namespace
