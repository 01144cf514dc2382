Imports System.Web.Script.Serialization

Namespace BusinessLayer
''' <summary>
''' Each call builds a new JavaScriptSerializer with default settings, including its default maximum
''' JSON length.
''' </summary>
Public Class CLS_Json

    Public Shared Function SerializeObject(Obj As Object) As String
        Dim serializer As New JavaScriptSerializer()
        Return serializer.Serialize(Obj)
    End Function

    Public Shared Function DeserializeObject(Json As String, TargetType As Type) As Object
        Dim serializer As New JavaScriptSerializer()
        Return serializer.Deserialize(Json, TargetType)
    End Function

End Class
End Namespace
