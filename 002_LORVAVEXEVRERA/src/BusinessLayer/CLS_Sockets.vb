' Sends one ASCII-encoded message to a TCP server and returns the server's reply as a string,
' opening a new connection for every call. Each method connects, writes the whole message, and
' then reads the reply from the same stream, so the server must answer on the connection it was
' sent on. The two SimpleMessage overloads take a single read, while MultipleMessage keeps reading
' until the connection ends or a marker character arrives. Sent and received text is echoed to the
' console, and socket failures are rethrown as plain exceptions carrying only the message.
Imports System
Imports System.Net.Sockets
Imports System.Text

Namespace BusinessLayer
    Public Class CLS_Sockets

        ''' <summary>
        ''' No receive timeout is set here, so the read below waits until the server sends something
        ''' or closes the connection.
        ''' </summary>
        Public Shared Function SimpleMessage(server As String, Port As Int32, Message As String) As String
            Try
                Dim results As String = ""
                'conecta al servidor
                Using client As New TcpClient(server, Port)


                    'traduccion de mensaje
                    Dim data As Byte() = Encoding.ASCII.GetBytes(Message)

                    'Stream de red
                    Dim stream As NetworkStream = client.GetStream()

                    'enviando mensaje
                    stream.Write(data, 0, data.Length)

                    Console.WriteLine("Sent: {0}", Message)

                    'recibir Respuesta
                    data = New [Byte](256) {}

                    'buffer de almacenamiento
                    Dim responseData As [String] = [String].Empty

                    Dim num As Int32 = 0
                    ' One Read returns whatever bytes have arrived so far, at most 257, because a
                    ' VB array with upper bound 256 has 257 elements; anything longer or arriving
                    ' later is not read.
                    Dim bytes As Int32 = stream.Read(data, 0, data.Length)
                    responseData = Encoding.ASCII.GetString(data, 0, bytes)
                    Console.WriteLine("Received: {0}", responseData)

                    'cierre de los objetos.
                    stream.Close()
                    client.Close()

                    results = responseData
                End Using

                Return results
            Catch e As ArgumentNullException
                Throw New Exception("ArgumentNullException: {0}", e)
            Catch e As SocketException
                Console.WriteLine("SocketException: {0}", e)
                Throw New Exception(e.Message)
            End Try
        End Function

        ''' <summary>
        ''' Performs the same exchange as the overload above, but applies a receive timeout, in
        ''' milliseconds, to the read.
        ''' </summary>
        Public Shared Function SimpleMessage(server As String, Port As Int32, TimeOut As Int32, Message As String) As String
            Try
                Dim results As String = ""
                'conecta al servidor
                Using client As New TcpClient(server, Port)


                    'traduccion de mensaje
                    Dim data As Byte() = Encoding.ASCII.GetBytes(Message)

                    'Stream de red
                    Dim stream As NetworkStream = client.GetStream()

                    'enviando mensaje
                    stream.Write(data, 0, data.Length)

                    Console.WriteLine("Sent: {0}", Message)

                    'recibir Respuesta
                    data = New [Byte](256) {}

                    'buffer de almacenamiento
                    Dim responseData As [String] = [String].Empty

                    ' The timeout is set after the write and before the read, so it limits only
                    ' the wait for the reply, and zero means no limit. When it expires, Read
                    ' throws an IOException, which neither handler below catches, so it reaches
                    ' the caller unchanged.
                    client.ReceiveTimeout = TimeOut
                    Dim num As Int32 = 0
                    Dim bytes As Int32 = stream.Read(data, 0, data.Length)
                    responseData = Encoding.ASCII.GetString(data, 0, bytes)
                    Console.WriteLine("Received: {0}", responseData)

                    'cierre de los objetos.
                    stream.Close()
                    client.Close()

                    results = responseData
                End Using

                Return results
            Catch e As ArgumentNullException
                Throw New Exception("ArgumentNullException: {0}", e)
            Catch e As SocketException
                Console.WriteLine("SocketException: {0}", e)
                Throw New Exception(e.Message)
            End Try
        End Function


        ''' <summary>
        ''' Collects a reply that may arrive in several chunks, appending each decoded chunk to
        ''' Final in arrival order.
        ''' </summary>
        Public Shared Function MultipleMessage(server As String, Port As Int32, TimeOut As Int32, Message As String) As String
            Try
                Dim Result As String = ""
                Using client As New TcpClient(server, Port)

                    'traduccion de mensaje
                    Dim data As Byte() = Encoding.ASCII.GetBytes(Message)
                    'Stream de red
                    Dim stream As NetworkStream = client.GetStream()

                    'enviando mensaje
                    stream.Write(data, 0, data.Length)

                    Console.WriteLine("Sent: {0}", Message)

                    'recibir Respuesta
                    data = New [Byte](256) {}

                    'buffer de almacenamiento
                    Dim responseData As [String] = [String].Empty

                    client.ReceiveTimeout = TimeOut
                    Dim num As Int32 = 0
                    Dim bytes As Int32
                    Dim Final As String = ""

                    Do
                        bytes = stream.Read(data, 0, data.Length)
                        ' Zero bytes means the server closed the connection, so whatever has been
                        ' gathered so far becomes the reply.
                        If bytes = 0 Then
                            Exit Do
                        End If

                        responseData = Encoding.ASCII.GetString(data, 0, bytes)
                        Final += responseData
                        ' Stops once a chunk ends with the character of code 20, and that
                        ' character is kept in the result. For chunks "AB" and then "C" plus that
                        ' character, Final is "ABC" followed by it. The marker is checked only at
                        ' the end of a chunk, so one arriving mid-chunk does not stop the loop.
                        If (responseData.Substring(responseData.Length - 1, 1) = Chr(20)) Then
                            Exit Do
                        End If
                    Loop

                    Console.WriteLine("Received: {0}", Final)

                    'cierre de los objetos.
                    stream.Close()
                    client.Close()

                    Result = Final
                End Using

                Return Result
            Catch e As ArgumentNullException
                Throw New Exception("ArgumentNullException: {0}", e)
            Catch e As SocketException
                Console.WriteLine("SocketException: {0}", e)
                Throw New Exception(e.Message)
            End Try
        End Function
    End Class
End Namespace
