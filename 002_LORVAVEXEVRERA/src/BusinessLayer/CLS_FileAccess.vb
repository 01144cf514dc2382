' Wraps local file work: writing bytes or text, reading text, loading a file or stream into a byte
' array, and moving a file into a folder. The write and read methods make three attempts one
' second apart and surface the last error. Most methods print failures to the console and rethrow
' them with the class and method name prefixed.
Namespace BusinessLayer
Public Class CLS_FileAccess

    ''' <summary>
    ''' Returns True on success and otherwise throws. A Nothing or blank path, or a Nothing or empty
    ''' array, is thrown inside the loop, so it is also tried three times and takes about two
    ''' seconds before the error leaves.
    ''' </summary>
    Public Shared Function WriteFile(FileFullName As String, Data() As Byte) As Boolean
        Try
            Dim MyFIle As System.IO.FileStream

            ' Attempts 0 and 1 sleep one second after a failure; attempt 2 passes its error to the
            ' outer catch, which logs it.
            For i As Integer = 0 To 2
                Try
                    If Not FileFullName Is Nothing AndAlso Not FileFullName.Trim = "" AndAlso Not Data Is Nothing AndAlso Data.Length > 0 Then
                        MyFIle = New System.IO.FileStream(FileFullName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                        Using MyFIle
                            MyFIle.Write(Data, 0, Data.Length)
                            MyFIle.Close()
                        End Using
                        Return True
                    Else
                        Throw New Exception("WriteFile: No recibí los parámetros para grabar el archivo.")
                    End If
                Catch ex As Exception
                    If i < 2 Then
                        Threading.Thread.Sleep(1000)
                    Else
                        Throw ex
                    End If
                End Try
            Next

        Catch ex As Exception
            Console.WriteLine(String.Format("CLS_FileAccess.WriteFile: {0}", ex.Message))
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Needs a stream that reports Length; a length past Int32.MaxValue makes Convert.ToInt32 throw
    ''' OverflowException.
    ''' </summary>
    Public Shared Function GetStreamAsByteArray(stream As System.IO.Stream) As Byte()
        Dim Size As Integer = Convert.ToInt32(stream.Length)
        Dim Bytes As Byte() = New Byte(Size - 1) {}
        Dim Offset As Integer = 0
        ' Read may return fewer bytes than asked, so the loop keeps going until Size bytes arrive
        ' or Read returns 0.
        Do While Offset < Size
            Dim Count As Integer = stream.Read(Bytes, Offset, Size - Offset)
            If Count = 0 Then Exit Do
            Offset += Count
        Loop
        ' The caller's stream is closed here and cannot be reused afterward.
        stream.Close()

        Return Bytes
    End Function

    Public Shared Function WriteTextFile(FileName As String, TextContent As String) As Boolean
        Try
            For i As Integer = 0 To 2
                Try
                    ' StreamWriter given only a path replaces any existing file and writes UTF-8
                    ' without a byte-order mark.
                    Using sw = New IO.StreamWriter(FileName)
                        sw.Write(TextContent)
                    End Using

                    Return True
                Catch ex As Exception
                    If i < 2 Then
                        Threading.Thread.Sleep(1000)
                    Else
                        Throw ex
                    End If
                End Try
            Next

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_FileAccess.WriteTextFile: {0}. {1}", ex.Message, FileName)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Function

    Public Shared Function ReadTextFile(FileName As String) As String
        Dim Result As String = Nothing
        Try
            For i As Integer = 0 To 2
                Try
                    ' A missing file counts as a failed attempt, so a file that appears within
                    ' about two seconds is still read.
                    If Not String.IsNullOrEmpty(FileName) AndAlso IO.File.Exists(FileName) Then
                        Using sr = New IO.StreamReader(FileName)
                            Result = sr.ReadToEnd()
                        End Using
                        Exit For
                    Else
                        Throw New Exception("Archivo especificado incorrecto.")
                    End If
                Catch ex As Exception
                    If i < 2 Then
                        Threading.Thread.Sleep(1000)
                    Else
                        Throw ex
                    End If
                End Try
            Next

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_FileAccess.ReadTextFile: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return Result
    End Function

    Public Shared Function GetFileAsByteArray(FileName As String) As Byte()
        Try
            Dim Content As Byte() = Nothing

            ' Other readers may open the file meanwhile, but writers are refused.
            Using fs = New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                ' An empty file gives ReDim Content(-1), which is an empty array; a file over
                ' Int32.MaxValue bytes makes CInt overflow.
                ReDim Content(CInt(fs.Length) - 1)
                fs.Read(Content, 0, Content.Length)
                fs.Close()
            End Using

            Return Content
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_FileAccess.GetFileAsByteArray: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the file was moved or already sits in TargetDirectory. With an empty
    ''' TargetDirectory or no file at FilePath it reaches the end without Return and yields False.
    ''' </summary>
    Public Shared Function MoveToDirectory(FilePath As String, TargetDirectory As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(TargetDirectory) AndAlso IO.File.Exists(FilePath) Then
                Dim fi = New IO.FileInfo(FilePath)
                If Not IO.Directory.Exists(TargetDirectory) Then
                    IO.Directory.CreateDirectory(TargetDirectory)
                End If

                Dim TargetFilePath = IO.Path.Combine(TargetDirectory, fi.Name)
                ' When source and target are the same path, nothing is deleted or moved, which
                ' keeps the delete below from removing the source itself.
                If String.Compare(FilePath, TargetFilePath) <> 0 Then
                    ' An existing file of the same name is deleted first, since File.Move does not
                    ' overwrite.
                    If IO.File.Exists(TargetFilePath) Then
                        IO.File.Delete(TargetFilePath)
                    End If

                    IO.File.Move(FilePath, TargetFilePath)
                End If

                Return True
            End If

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_FileAccess.MoveToDirectory: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Works like the overload above, but the moved file takes TargetName instead of its own name:
    ''' C:\in\a.txt moved to D:\out with b.txt ends as D:\out\b.txt.
    ''' </summary>
    Public Shared Function MoveToDirectory(FilePath As String, TargetDirectory As String, TargetName As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(TargetDirectory) AndAlso IO.File.Exists(FilePath) Then
                Dim fi = New IO.FileInfo(FilePath)
                If Not IO.Directory.Exists(TargetDirectory) Then
                    IO.Directory.CreateDirectory(TargetDirectory)
                End If

                Dim TargetFilePath = IO.Path.Combine(TargetDirectory, TargetName)
                If String.Compare(FilePath, TargetFilePath) <> 0 Then
                    If IO.File.Exists(TargetFilePath) Then
                        IO.File.Delete(TargetFilePath)
                    End If

                    IO.File.Move(FilePath, TargetFilePath)
                End If

                Return True
            End If

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_FileAccess.MoveToDirectory: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

End Class
End Namespace
