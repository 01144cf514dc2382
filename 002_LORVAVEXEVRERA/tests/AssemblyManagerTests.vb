Imports LORVAVEX.EVRERA.Common

''' <summary>
''' A plug-in as CLS_AssemblyManager expects it: a public class with ExecuteOption(Id, Parameters).
''' </summary>
Public Class SamplePlugin
    Public Class Result
        Public Property OK As Boolean
        Public Property Description As String
        Public Property Data As String
    End Class

    Public Function ExecuteOption(Id As String, Parameters As String) As Result
        Return New Result With {.OK = True, .Description = "dominio " & AppDomain.CurrentDomain.FriendlyName, .Data = Id & ":" & Parameters.ToUpper()}
    End Function
End Class

Public Class AssemblyManagerTests

    <Fact>
    Public Sub LoadExecuteUnload_InOwnDomain()
        Dim manager As New CLS_AssemblyManager()
        manager.LoadAssembly("ExecuteProcess", GetType(SamplePlugin).Assembly.Location)
        Dim response = manager.ExecuteOption("7", "abc")
        manager.UnloadAssembly()
        Assert.True(response.OK)
        Assert.Equal("dominio ExecuteProcess", response.Description)
        Assert.Equal("7:ABC", response.Data)
    End Sub

End Class
