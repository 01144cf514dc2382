Imports System.IO
Imports System.Text
Imports Ionic.Zip

Namespace BusinessLayer
    ''' <summary>
    ''' Class for manipulating Zip and 7z files
    ''' Requires reference to Ionic.Zip.dll
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_Zip
        ''' <summary>
        ''' The entry is named with SourceFileName exactly as passed, so folders in that path become
        ''' folders inside the archive. Returns True on success; failures throw.
        ''' </summary>
        Overloads Shared Function CompressFile(SourceFileName As String, TargetZipFile As String) As Boolean
            Using z = New ZipFile()
                With z
                    .AddEntry(SourceFileName, CLS_FileAccess.GetFileAsByteArray(SourceFileName))
                    .Save(TargetZipFile)
                End With
            End Using
            Return True
        End Function

        ''' <summary>
        ''' Here SourceFileName only names the entry and no file is read. Content is stored as
        ''' UTF-8.
        ''' </summary>
        Overloads Shared Function CompressFile(SourceFileName As String, Content As String, TargetZipFile As String) As Boolean
            Using z = New ZipFile()
                With z
                    .AddEntry(SourceFileName, Content, Encoding.UTF8)
                    .Save(TargetZipFile)
                End With
            End Using
            Return True
        End Function

        Overloads Shared Function CompressFileByPath(SourceFileName As String, ContentPath As String, TargetZipFile As String) As Boolean
            Using z = New ZipFile()
                With z
                    ' ReadAllText decodes the file by its byte-order mark, and the text is then
                    ' re-encoded as UTF-8.
                    .AddEntry(SourceFileName, File.ReadAllText(ContentPath), Encoding.UTF8)
                    .Save(TargetZipFile)
                End With
            End Using
            Return True
        End Function

        ''' <summary>
        ''' Only the first entry is extracted, and an empty archive writes nothing but still returns
        ''' the path. The entry is written to TargetXMLFile itself, whatever its name in the archive.
        ''' </summary>
        Shared Function DecompressFile(SourceZipFile As String, TargetXMLFile As String) As String
            Using zip = ZipFile.Read(SourceZipFile)
                For Each e As ZipEntry In zip
                    Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(TargetXMLFile)))
                    Using fs = File.Create(TargetXMLFile)
                        e.Extract(fs)
                    End Using
                    Exit For ' Only one file is expected in the archive
                Next
            End Using
            Return TargetXMLFile
        End Function
    End Class
End Namespace
