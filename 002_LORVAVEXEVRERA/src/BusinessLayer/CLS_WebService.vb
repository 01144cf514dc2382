Imports System.IO
Imports System.Net
Imports System.Security
Imports System.Text

Namespace BusinessLayer
    Public Class CLS_WebService
        ''' <summary>
        ''' Invocador genérico de servicios web SOAP 1.1 (estilo ASMX, espacio de nombres http://tempuri.org/).
        ''' </summary>
        Public Class SOAP
            ''' <summary>
            ''' Namespace used twice: as the xmlns of the header and body elements that Element
            ''' builds, and as the prefix of the SOAPAction header, so the service must declare its
            ''' methods in this same namespace.
            ''' </summary>
            Private Const ServiceNamespace As String = "http://tempuri.org/"
            ''' <summary>
            ''' Endpoint that Invoke posts to; it is read on each call, so changing it affects only
            ''' later calls.
            ''' </summary>
            Public Property Url As String

            Public Sub New(ByVal Url As String)
                Me.Url = Url
            End Sub

            ''' <summary>
            ''' Describes one call: MethodName names the body element and ends the SOAPAction,
            ''' HeaderParams fill the header element named HeaderName, and Params become children of
            ''' the method element in the dictionary's enumeration order.
            ''' </summary>
            Public Class WsRequestInfo
                Public Property MethodName As String
                Public Property HeaderName As String
                Public Property HeaderParams As Dictionary(Of String, String)
                ''' <summary>
                ''' Only the values are escaped; keys are written as raw element names, so each must
                ''' be a valid XML name.
                ''' </summary>
                Public Property Params As Dictionary(Of String, String)
            End Class

            Public Class WsResponseInfo
                ''' <summary>
                ''' Holds the server's HTTP status, or ServiceUnavailable when the request failed
                ''' without any HTTP response.
                ''' </summary>
                Public Property StatusCode As HttpStatusCode
                ''' <summary>
                ''' Stays Nothing on success; on an HTTP error it wraps the WebException, with the
                ''' SOAP faultstring as its message when one is found.
                ''' </summary>
                Public Property ResponseExceptionInfo As Exception
                ''' <summary>
                ''' El XML completo de la respuesta (sobre SOAP), legible con DataSet.ReadXml.
                ''' </summary>
                Public Property ResponseString As String
            End Class

            ''' <summary>
            ''' Envía HeaderParams dentro del encabezado HeaderName y Params dentro del elemento MethodName.
            ''' Un error HTTP o SOAP Fault vuelve en StatusCode y ResponseExceptionInfo, no como excepción.
            ''' </summary>
            Public Function Invoke(ByRef RequestInfo As WsRequestInfo) As WsResponseInfo
                Dim envelope As New StringBuilder()
                envelope.Append("<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"">")
                ' The header is written only when HeaderName is set; HeaderParams without a
                ' HeaderName are dropped.
                If Not String.IsNullOrEmpty(RequestInfo.HeaderName) Then
                    envelope.AppendFormat("<soap:Header>{0}</soap:Header>", Element(RequestInfo.HeaderName, RequestInfo.HeaderParams))
                End If
                envelope.AppendFormat("<soap:Body>{0}</soap:Body></soap:Envelope>", Element(RequestInfo.MethodName, RequestInfo.Params))

                Dim result As New WsResponseInfo()
                ' The request is created outside the Try, so an exception from WebRequest.Create
                ' reaches the caller instead of ending up in the result.
                Dim request = CType(WebRequest.Create(Url), HttpWebRequest)
                request.Method = "POST"
                request.ContentType = "text/xml; charset=utf-8"
                ' The action is the namespace followed by the method name, in double quotes; for
                ' MethodName GetUser it is the namespace constant with GetUser appended, then
                ' quoted.
                request.Headers.Add("SOAPAction", """" & ServiceNamespace & RequestInfo.MethodName & """")
                ' UTF-8 matches both the XML declaration and the charset in ContentType.
                Dim body = Encoding.UTF8.GetBytes(envelope.ToString())
                Try
                    Using s = request.GetRequestStream()
                        s.Write(body, 0, body.Length)
                    End Using
                    ' GetResponse throws a WebException for error statuses, so this block sees
                    ' only successful replies.
                    Using response = CType(request.GetResponse(), HttpWebResponse)
                        result.StatusCode = response.StatusCode
                        ' The whole reply is decoded as UTF-8, whatever charset the response
                        ' headers name.
                        result.ResponseString = New StreamReader(response.GetResponseStream(), Encoding.UTF8).ReadToEnd()
                    End Using
                Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse
                    Using response = CType(ex.Response, HttpWebResponse)
                        result.StatusCode = response.StatusCode
                        result.ResponseString = New StreamReader(response.GetResponseStream(), Encoding.UTF8).ReadToEnd()
                    End Using
                    ' Descendants with a plain name matches only an unqualified faultstring
                    ' element, the form SOAP 1.1 uses; if none is found, the WebException message
                    ' is used.
                    Dim fault = Xml.Linq.XDocument.Parse(result.ResponseString).Descendants("faultstring").FirstOrDefault()
                    result.ResponseExceptionInfo = New Exception(If(fault IsNot Nothing, fault.Value, ex.Message), ex)
                Catch ex As Exception
                    ' This status is set locally and was not sent by any server; it covers
                    ' failures such as name resolution, refused connections or timeouts.
                    result.StatusCode = HttpStatusCode.ServiceUnavailable
                    result.ResponseExceptionInfo = ex
                End Try
                Return result
            End Function

            ''' <summary>
            ''' Builds an element named Name in the service namespace with one child per pair. For
            ''' example, Login with the pair user = a&amp;b gives a Login element holding a user
            ''' element whose text is a&amp;amp;b. A Nothing dictionary gives an empty element.
            ''' </summary>
            Private Shared Function Element(ByVal Name As String, ByVal Values As Dictionary(Of String, String)) As String
                Dim sb As New StringBuilder()
                sb.AppendFormat("<{0} xmlns=""{1}"">", Name, ServiceNamespace)
                If Values IsNot Nothing Then
                    For Each kv In Values
                        ' SecurityElement.Escape turns the characters < > & " ' into entities, so
                        ' values cannot break the envelope.
                        sb.AppendFormat("<{0}>{1}</{0}>", kv.Key, SecurityElement.Escape(kv.Value))
                    Next
                End If
                Return sb.AppendFormat("</{0}>", Name).ToString()
            End Function
        End Class
    End Class
End Namespace
