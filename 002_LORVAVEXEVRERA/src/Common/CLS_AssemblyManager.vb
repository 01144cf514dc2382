Imports System.Reflection
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace Common
    ''' <summary>
    ''' Carga un ensamblado de complemento en un AppDomain propio, ejecuta su opción y lo descarga.
    ''' El complemento expone una clase pública con un método público ExecuteOption(Id As String, Parameters As String)
    ''' que devuelve un objeto con las propiedades OK, Description y Data.
    ''' </summary>
    Public Class CLS_AssemblyManager
        Private domain As AppDomain
        Private loader As AssemblyLoader

        Public Sub LoadAssembly(ByVal Name As String, ByVal AssemblyFile As String)
            UnloadAssembly()
            Dim setup As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory}
            domain = AppDomain.CreateDomain(Name, Nothing, setup)
            loader = CType(domain.CreateInstanceAndUnwrap(GetType(AssemblyLoader).Assembly.FullName, GetType(AssemblyLoader).FullName), AssemblyLoader)
            loader.Load(IO.Path.GetFullPath(AssemblyFile))
        End Sub

        Public Function ExecuteOption(ByVal Id As String, ByVal Parameters As String) As CLS_ServerZeroClient.Response
            If loader Is Nothing Then Throw New Exception("No se ha cargado el ensamblado.")
            Dim result = loader.Execute(Id, Parameters)
            Return New CLS_ServerZeroClient.Response(Id) With {.OK = result.Item1, .Description = result.Item2, .Data = result.Item3}
        End Function

        Public Sub UnloadAssembly()
            loader = Nothing
            If domain IsNot Nothing Then AppDomain.Unload(domain)
            domain = Nothing
        End Sub

        ''' <summary>
        ''' Vive dentro del AppDomain del complemento; sólo cruzan la frontera textos y valores simples.
        ''' </summary>
        Friend Class AssemblyLoader
            Inherits MarshalByRefObject
            Private target As Object
            Private method As MethodInfo

            Public Sub Load(ByVal AssemblyFile As String)
                For Each t In Assembly.LoadFrom(AssemblyFile).GetExportedTypes()
                    method = t.GetMethod("ExecuteOption", New Type() {GetType(String), GetType(String)})
                    If method IsNot Nothing AndAlso Not t.IsAbstract Then
                        If Not method.IsStatic Then target = Activator.CreateInstance(t)
                        Return
                    End If
                Next
                Throw New Exception("El ensamblado no expone el método ExecuteOption(String, String).")
            End Sub

            Public Function Execute(ByVal Id As String, ByVal Parameters As String) As Tuple(Of Boolean, String, String)
                Dim r = method.Invoke(target, New Object() {Id, Parameters})
                If r Is Nothing Then Throw New Exception("El ensamblado no devolvió una respuesta.")
                Dim read = Function(name As String) r.GetType().GetProperty(name)?.GetValue(r)
                Return Tuple.Create(CBool(If(read("OK"), False)), CStr(read("Description")), CStr(read("Data")))
            End Function
        End Class
    End Class
End Namespace
