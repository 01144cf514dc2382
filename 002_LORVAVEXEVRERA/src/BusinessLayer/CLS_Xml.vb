' Converts between XML files, XML text and objects, and reads attributes out of loaded documents.
' The reading helpers turn a file or a UTF-8 byte array into a string, and WriteXMLString parses
' text before saving it, so only well-formed XML is written. The two attribute lookups take an
' already loaded XmlDocument and match attribute names case-insensitively, returning the first
' hit. Unlike the rest, they are instance methods, so callers need a CLS_Xml instance.
' Serialization uses XmlSerializer with UTF-8 in both directions, and null or blank input gives
' Nothing rather than an exception.
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization


Namespace BusinessLayer
    ''' <summary>
    '''     Xml Class
    ''' </summary>
    ''' <remarks>
    '''     000-000-000 11-Abril-2016 Class Creation
    ''' </remarks>

    Public Class CLS_Xml
        ''' <summary>
        ''' Reports failure through ErrorMessage instead of throwing. An empty path, an absent file
        ''' or a load error all end in the catch, which leaves the error text there and returns
        ''' Nothing.
        ''' </summary>
        Public Shared Function GetXMLString(XMLPath As String, Optional ByRef ErrorMessage As String = "") As String
            Try
                If Not String.IsNullOrEmpty(XMLPath) AndAlso File.Exists(XMLPath) Then
                    Dim xmlDocument As New XmlDocument()
                    xmlDocument.Load(XMLPath)
                    Dim sw As New StringWriter()
                    Dim xw As New XmlTextWriter(sw)
                    ' Writes out the parsed document rather than the raw file, so insignificant
                    ' whitespace from the file is not kept in the returned text.
                    xmlDocument.WriteTo(xw)
                    Return sw.ToString()
                Else
                    Throw New Exception($"No se ha recibido una ruta correcta de archivo XML.")
                End If
            Catch ex As Exception
                ErrorMessage = ex.Message
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Decodes the bytes as UTF-8 without parsing them, so the result need not be valid XML.
        ''' </summary>
        Public Shared Function GetXMLString(XMLBytes As Byte()) As String
            Dim enc As New UTF8Encoding()
            Return enc.GetString(XMLBytes)
        End Function
        Public Shared Function WriteXMLString(FullFileName As String, XMLString As String) As Boolean
            Try
                Dim xDoc As XmlDocument = New XmlDocument()
                ' Parsing first means malformed text throws here and no file is written. Trim
                ' removes leading whitespace that would otherwise make a leading XML declaration
                ' invalid.
                xDoc.LoadXml(XMLString.Trim())
                xDoc.Save(FullFileName)
                Return True
            Catch ex As Exception
                Dim Message As String = $"CLS_Xml.WriteXMLString: {ex.Message}"
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Searches only the root element's attributes. It returns Nothing when the root has no
        ''' attributes or no name matches, but throws ArgumentException when the document is Nothing
        ''' or the name is empty.
        ''' </summary>
        Function GetDocumentAttribute(Document As XmlDocument, AttributeName As String) As XmlAttribute
            Dim Result As XmlAttribute = Nothing
            If (Document IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(AttributeName)) Then
                If (Document.DocumentElement IsNot Nothing) AndAlso (Document.DocumentElement.Attributes IsNot Nothing) AndAlso (Document.DocumentElement.Attributes.Count > 0) Then
                    For Each xA As XmlAttribute In Document.DocumentElement.Attributes
                        ' The third argument True makes the comparison ignore case, so "Version"
                        ' matches "version", and the first match wins.
                        If String.Compare(AttributeName, xA.Name, True) = 0 Then
                            Result = xA
                            Exit For
                        End If
                    Next
                End If
            Else
                Throw New ArgumentException("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
            Return Result
        End Function

        ''' <summary>
        ''' Looks only at the first element with that tag name in document order and returns the
        ''' value of its matching attribute. It returns an empty string when the element or the
        ''' attribute is absent, and throws when any argument is missing.
        ''' </summary>
        Function GetAttributeFromNode(Document As XmlDocument, NodeName As String, AttributeName As String) As String
            Dim Result As String = ""
            If (Document IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(NodeName)) AndAlso (Not String.IsNullOrEmpty(AttributeName)) Then
                Dim xNodeList As XmlNodeList = Document.GetElementsByTagName(NodeName)
                If (xNodeList IsNot Nothing) AndAlso (xNodeList.Count > 0) AndAlso (xNodeList.Item(0).Attributes IsNot Nothing) AndAlso (xNodeList.Item(0).Attributes.Count > 0) Then
                    For Each xA As XmlAttribute In xNodeList.Item(0).Attributes
                        If String.Compare(AttributeName, xA.Name, True) = 0 Then
                            Result = xA.Value
                            Exit For
                        End If
                    Next
                End If
            Else
                Throw New Exception("No recib[i los parametros necesarios para ejecutar esta funcion.")
            End If
            Return Result
        End Function

        ''' <summary>
        ''' Escapes each character on its own: &amp; becomes &amp;amp;, &lt; becomes &amp;lt;, &gt;
        ''' becomes &amp;gt;, and everything else, quotes included, is copied. For example,
        ''' "a&lt;b&amp;c" gives "a&amp;lt;b&amp;amp;c".
        ''' </summary>
        Public Shared Function XMLScape(XMLString As String) As String
            Dim scapeCode As String = String.Empty
            Dim Result As String = String.Empty
            For Each ch As String In XMLString
                If String.Compare(ch, "&") = 0 Then
                    scapeCode = "&amp;"
                ElseIf String.Compare(ch, "<") = 0 Then
                    scapeCode = "&lt;"
                ElseIf String.Compare(ch, ">") = 0 Then
                    scapeCode = "&gt;"
                Else
                    scapeCode = ch
                End If
                Result += scapeCode
            Next
            Return Result
        End Function

        Public Shared Function DeserializeXmlIntoObject(XmlString As String, Obj As Type) As Object
            Try
                ' Blank text or a missing type returns Nothing rather than throwing, while any
                ' parse or type mismatch is rethrown with the method name prefixed.
                If ((Not String.IsNullOrWhiteSpace(XmlString)) AndAlso (Obj IsNot Nothing)) Then
                    Using ms = New MemoryStream(Encoding.UTF8.GetBytes(XmlString))
                        Dim serializer = New XmlSerializer(Obj)
                        Return serializer.Deserialize(ms)
                    End Using
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception($"DeserializeXmlIntoObject: {ex.Message}")
            End Try
        End Function

        Public Shared Function SerializeObjectIntoXml(Obj As Object) As String
            Try
                If (Obj IsNot Nothing) Then

                    Using ms = New MemoryStream()
                        Using writer = New StreamWriter(ms, Encoding.UTF8)
                            ' Uses the runtime type of Obj, so a derived instance is serialized
                            ' with its own members rather than those of a declared base type.
                            Dim serializer As XmlSerializer = New XmlSerializer(Obj.GetType())
                            serializer.Serialize(writer, Obj)
                            ' Reads back everything written to the memory stream as UTF-8 text; a
                            ' null object skips this and returns Nothing.
                            Return Encoding.UTF8.GetString(ms.ToArray())
                        End Using
                    End Using
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                Throw New Exception($"SerializeObjectIntoXml: {ex.Message}")
            End Try
        End Function


    End Class

End Namespace
