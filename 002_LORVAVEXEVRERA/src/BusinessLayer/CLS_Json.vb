Imports System.Web.Script.Serialization

Namespace BusinessLayer
''' <summary>
''' Each call builds a new JavaScriptSerializer with default settings, including its default maximum
''' JSON length.
''' </summary>
Public Class CLS_Json

    Public Shared Function SerializeObject(Obj As Object) As String
        Dim serializer As New JavaScriptSerializer()
        Dim json As String = serializer.Serialize(Obj)
        ' Mono writes every date before the year 100 as 0100-01-01, which reads back as that date; there it is written
        ' as .NET writes DateTime.MinValue, so MinValue reads back as MinValue.
        Return If(Type.GetType("Mono.Runtime") Is Nothing, json, json.Replace("\/Date(-59011459200000)\/", "\/Date(-62135596800000)\/"))
    End Function

    Public Shared Function DeserializeObject(Json As String, TargetType As Type) As Object
        Dim serializer As New JavaScriptSerializer()
        Return serializer.Deserialize(Json, TargetType)
    End Function

End Class
End Namespace
