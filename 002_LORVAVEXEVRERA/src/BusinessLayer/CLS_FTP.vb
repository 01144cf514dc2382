Imports System.IO
Imports System.Net

Namespace BusinessLayer
''' <summary>
''' FTP helpers built on FtpWebRequest. Requests that set UsePassive = False use active mode, where
''' the server opens the data connection back to this machine. Errors are rethrown as a new
''' Exception carrying a prefixed message.
''' </summary>
Public Class CLS_FTP

    ''' <summary>
    ''' Elimina un archivo en un ftp especificado en CompleteFTPPath
    ''' </summary>
    ''' <param name="CompleteFTPPath"></param>
    ''' <param name="UName"></param>
    ''' <param name="PWD"></param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteFile(CompleteFTPPath As String, Optional UName As String = "", Optional PWD As String = "")
        Try


            ' Get the object used to communicate with the server.
            Dim request As FtpWebRequest = CType(FtpWebRequest.Create(New Uri(CompleteFTPPath)), FtpWebRequest)
            request.Credentials = New NetworkCredential(UName, PWD)
            request.Method = WebRequestMethods.Ftp.DeleteFile
            request.UsePassive = False
            ' If the server refuses the delete, for example because the file is missing,
            ' GetResponse throws.
            Dim response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
            response.Close()

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_FTP.ReplaceUploadFileUsingFTP: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub

    ''' <summary>
    ''' Establece si el archivo de FtpFilePath existe
    ''' </summary>
    ''' <param name="FtpFilePath"></param>
    ''' <param name="UName"></param>
    ''' <param name="PWD"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FileExist(FtpFilePath As String, Optional UName As String = "", Optional PWD As String = "") As Boolean
        ' Uses the file timestamp command as an existence probe. Any failure reads as False: a
        ' missing file, denied access, a bad URI or a network error.
        Try
            Dim request As FtpWebRequest = CType(FtpWebRequest.Create(New Uri(FtpFilePath)), FtpWebRequest)
            request.Credentials = New NetworkCredential(UName, PWD)
            request.Method = WebRequestMethods.Ftp.GetDateTimestamp
            request.UsePassive = False
            Dim response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
            response.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Establece si el directorio especificado existe
    ''' </summary>
    ''' <param name="dir"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FolderExist(dir As String, Optional UName As String = "", Optional PWD As String = "") As Boolean
        ' Any error while listing reads as False. Only errors while building the request, such as
        ' a malformed URI, are rethrown.
        Dim Result As Boolean = False
        Try

            Dim request As FtpWebRequest = CType(FtpWebRequest.Create(New Uri(dir)), FtpWebRequest)
            request.Credentials = New NetworkCredential(UName, PWD)
            request.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            request.UseBinary = True
            request.UsePassive = False

            Dim response As FtpWebResponse = Nothing
            Try
                response = CType(request.GetResponse(), FtpWebResponse)
                response.Close()
                Result = True
                Return Result
            Catch ex As Exception
                'Sí, efectivamente este catch puede suceder por permisos de acceso en el ftp.
                If Not response Is Nothing Then
                    response.Close()
                End If
                Result = False
                Return Result
            End Try

        Catch ex As Exception
            Dim Message As String = "CLS_FTP.FolderExist: " & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Crea un Folder en el FTP
    ''' </summary>
    ''' <param name="Folder"></param>
    ''' <remarks></remarks>
    Public Shared Sub CreateFolder(Folder As String, Optional UName As String = "", Optional PWD As String = "")
        Try


            ' Skips MakeDirectory when the listing succeeds, so an existing folder raises no
            ' error. A folder that exists but cannot be listed still reaches MakeDirectory.
            If Not FolderExist(Folder, UName, PWD) Then

                ' Get the object used to communicate with the server.
                Dim request As FtpWebRequest = CType(FtpWebRequest.Create(New Uri(Folder)), FtpWebRequest)
                request.Credentials = New NetworkCredential(UName, PWD)
                ' UsePassive is left at its default (True) here, unlike the listing above.
                request.Method = WebRequestMethods.Ftp.MakeDirectory
                Dim response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
                response.Close()
            End If

        Catch ex As Exception
            Dim Message As String = "CLS_FTP.ReplaceUploadFileUsingFTP: " & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub

    ''' <summary>
    ''' Realiza la creación de un folder sin verificar su existencia
    ''' </summary>
    ''' <param name="Folder"></param>
    ''' <remarks></remarks>
    Public Shared Sub CreateFolderFast(Folder As String, Optional UName As String = "", Optional PWD As String = "")
        ' Saves the listing round trip. Any server refusal, such as a folder that already exists,
        ' is rethrown.
        Try

            ' Get the object used to communicate with the server.
            Dim request As FtpWebRequest = CType(FtpWebRequest.Create(New Uri(Folder)), FtpWebRequest)
            request.Credentials = New NetworkCredential(UName, PWD)
            request.Method = WebRequestMethods.Ftp.MakeDirectory
            Dim response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
            response.Close()

        Catch ex As Exception
            Dim Message As String = "CLS_FTP.ReplaceUploadFileUsingFTP: " & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub

    ''' <summary>
    ''' Carga un archivo utilizando FTP y devuelve el nombre del archivo original o su cambio para evitar duplicados en destino
    ''' </summary>
    ''' <param name="FTPPath"></param>
    ''' <param name="FileName"></param>
    ''' <param name="CompleteLocalPath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UploadFileUsingFTP(FTPPath As String, FileName As String, CompleteLocalPath As String, Optional UName As String = "", Optional PWD As String = "") As String
        Dim Result As String = Nothing
        Try

            Dim MyFileInfo = New IO.FileInfo(CompleteLocalPath)
            Dim fileExt As String
            ' A FileName without "." has an empty extension.
            If FileName.IndexOf(".") >= 0 Then
                fileExt = FileName.Substring(FileName.IndexOf("."))
                FileName = FileName.Remove(FileName.IndexOf("."))
            Else
                fileExt = ""
            End If
            'Verificar la existencia del archivo y en su existencia cambiar el nombre del nuevo a cargar para registrarlo con nombre único
            If FileExist(FTPPath & FileName & fileExt, UName, PWD) Then
                Dim FileC As Integer = 1
                Dim NewName As String = $"{FileName}{FileC}"

                While FileExist(FTPPath & NewName & fileExt, UName, PWD)
                    FileC += 1
                    NewName = $"{FileName}{FileC}"
                End While

                FileName = NewName
            End If

            Dim req As FtpWebRequest = CType(FtpWebRequest.Create(New Uri(FTPPath & FileName & fileExt)), FtpWebRequest)
            req.Credentials = New NetworkCredential(UName, PWD)
            req.KeepAlive = False 'Y esta línea es necesaria para que en el servicio la primera carga no de un error de límite excedido
            req.UsePassive = False
            req.Method = WebRequestMethods.Ftp.UploadFile
            req.UseBinary = True
            ' The declared length is the local file size in bytes.
            req.ContentLength = MyFileInfo.Length
            Using stream As FileStream = MyFileInfo.OpenRead
                Dim BufferLength As Integer
                BufferLength = 2048
                ' New Byte(2048) allocates 2049 bytes. Reads use only the first 2048.
                Dim bytes As Byte() = New Byte(BufferLength) {}
                Using ftpstream As System.IO.Stream = req.GetRequestStream
                    Dim contentlen As Integer
                    ' Read returns 0 at end of file, which ends the loop. An empty file sends no data.
                    contentlen = stream.Read(bytes, 0, BufferLength)

                    While contentlen <> 0
                        ftpstream.Write(bytes, 0, contentlen)
                        contentlen = stream.Read(bytes, 0, BufferLength)
                    End While

                    stream.Close()
                    ftpstream.Close()
                    Result = FileName & fileExt
                End Using
            End Using
        Catch ex As Exception
            Dim Message As String = "CLS_FTP.UploadFileUsingFTP: " & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Carga un archivo utilizando FTP con un nombre destino especificado TargetFile
    ''' </summary>
    ''' <param name="FTPPath">Trayectoria del archivo en FTP</param>
    ''' <param name="CompleteLocalPath">Trayectoria completa del archivo local</param>
    ''' <param name="TargetFile">Nombre del archivo destino</param>
    ''' <returns>Nombre completo del archivo en el FTP</returns>
    ''' <remarks></remarks>
    Public Shared Function UploadFileUsingFTPToTargetFile(FTPPath As String, CompleteLocalPath As String, TargetFile As String, Optional UName As String = "", Optional PWD As String = "") As String
        ' Overwrites any file already named TargetFile. Returns the local file's Name, not
        ' TargetFile.
        Dim Result As String = Nothing
        Try

            Dim MyFileInfo = New IO.FileInfo(CompleteLocalPath)

            Dim req As FtpWebRequest = CType(FtpWebRequest.Create(New Uri(FTPPath & TargetFile)), FtpWebRequest)
            req.Credentials = New NetworkCredential(UName, PWD)
            req.KeepAlive = False 'Y esta línea es necesaria para que en el servicio la primera carga no de un error de límite excedido
            req.UsePassive = False
            req.Method = WebRequestMethods.Ftp.UploadFile
            req.UseBinary = True
            req.ContentLength = MyFileInfo.Length
            Using stream As FileStream = MyFileInfo.OpenRead
                Dim BufferLength As Integer
                BufferLength = 2048
                Dim bytes As Byte() = New Byte(BufferLength) {}
                Using ftpstream As System.IO.Stream = req.GetRequestStream
                    Dim contentlen As Integer
                    contentlen = stream.Read(bytes, 0, BufferLength)

                    While contentlen <> 0
                        ftpstream.Write(bytes, 0, contentlen)
                        contentlen = stream.Read(bytes, 0, BufferLength)
                    End While

                    stream.Close()
                    ftpstream.Close()
                    Result = MyFileInfo.Name
                End Using
            End Using
        Catch ex As Exception
            Dim Message As String = "CLS_FTP.UploadFileUsingFTP: " & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Uploads to the exact path given, replacing any file of that name.
    ''' </summary>
    Public Shared Sub ReplaceUploadFileUsingFTP(CompleteFTPPath As String, CompleteLocalPath As String, Optional UName As String = "", Optional PWD As String = "")
        Try

            Dim MyFileInfo = New IO.FileInfo(CompleteLocalPath)
            Dim req As FtpWebRequest = CType(FtpWebRequest.Create(New Uri(CompleteFTPPath)), FtpWebRequest)
            req.Credentials = New NetworkCredential(UName, PWD)
            req.KeepAlive = False 'Y esta línea es necesaria para que en el servicio la primera carga no de un error de límite excedido
            req.UsePassive = False
            req.Method = WebRequestMethods.Ftp.UploadFile
            req.UseBinary = True
            req.ContentLength = MyFileInfo.Length
            Using stream As FileStream = MyFileInfo.OpenRead
                Dim BufferLength As Integer
                BufferLength = 2048
                Dim bytes As Byte() = New Byte(BufferLength) {}
                Using ftpstream As System.IO.Stream = req.GetRequestStream
                    Dim contentlen As Integer
                    contentlen = stream.Read(bytes, 0, BufferLength)

                    While contentlen <> 0
                        ftpstream.Write(bytes, 0, contentlen)
                        contentlen = stream.Read(bytes, 0, BufferLength)
                    End While

                    stream.Close()
                    ftpstream.Close()
                End Using
            End Using
        Catch ex As Exception
            Dim Message As String = "CLS_FTP.ReplaceUploadFileUsingFTP: " & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates or truncates CompleteLocalPath. bytesRead starts at 1 so the loop runs at least
    ''' once. The last pass writes zero bytes when Read returns 0.
    ''' </summary>
    Public Shared Sub DownLoadFile(CompleteFTPPath As String, CompleteLocalPath As String, Optional UName As String = "", Optional PWD As String = "")
        Try

            Dim req As FtpWebRequest = CType(FtpWebRequest.Create(New Uri(CompleteFTPPath)), FtpWebRequest)
            req.Credentials = New NetworkCredential(UName, PWD)
            req.Method = WebRequestMethods.Ftp.DownloadFile
            req.KeepAlive = False 'Y esta línea es necesaria para que en el servicio la primera carga no de un error de límite excedido
            req.UseBinary = True
            Using response As FtpWebResponse = CType(req.GetResponse, FtpWebResponse)
                Using stream = response.GetResponseStream
                    Using f1 As New FileStream(CompleteLocalPath, IO.FileMode.Create)
                        Dim buffer(2047) As Byte
                        Dim bytesRead As Integer = 1
                        While bytesRead <> 0
                            bytesRead = stream.Read(buffer, 0, buffer.Length)
                            f1.Write(buffer, 0, bytesRead)
                        End While

                        stream.Close()
                        f1.Flush()
                        f1.Close()
                        stream.Close()
                        response.Close()
                        req = Nothing
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Dim Message As String = "CLS_FTP.DownLoadFile: " & ex.Message
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub

End Class
End Namespace
