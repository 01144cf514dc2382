Imports System.Collections.Specialized
Imports System.Reflection

Namespace BusinessLayer
''' <summary>
''' Esta clase contiene las funciones relacionadas a la reflexión de datos de objetos.
''' </summary>
Public Class CLS_Reflection

    ''' <summary>
    ''' Activator.CreateInstance needs a public parameterless constructor on iType, value types
    ''' excepted, and throws otherwise.
    ''' </summary>
    Public Shared Function CreateObject(ByVal iType As Type) As Object
        Return System.Activator.CreateInstance(iType)
    End Function
    ''' <summary>
    ''' Shallow copy: each getter result is assigned as is, so reference-typed properties end up
    ''' shared by source and copy; read-only properties keep whatever the constructor set.
    ''' </summary>
    Public Shared Function CopyPropertyValues(ByVal SourceObject As Object) As Object
        Try

            'Validamos que el objeto fuente no sea nulo o vacío
            If SourceObject Is Nothing Then _
              Throw New Exception("No recibí una instancia del objeto.")

            'Creamos la misma instancia del tipo de objeto en DestObject
            Dim DestObject As Object = CLS_Reflection.CreateObject(SourceObject.GetType())

            'Obtenemos la información acerca de las propiedades públicas del objeto Source
            Dim SourceType As Type = SourceObject.GetType()
            Dim SourceProperties As PropertyInfo() = SourceType.GetProperties()

            If (Not (SourceProperties) Is Nothing) AndAlso (SourceProperties.Length > 0) Then

                ' GetProperties guarantees no order, so no setter may rely on another property
                ' already being copied; a writable indexed property throws because no index is
                ' passed.
                For Each ObjectInfo As PropertyInfo In SourceProperties

                    'Si la propiedad permite escritura, la copiamos
                    If ObjectInfo.CanWrite = True Then ObjectInfo.SetValue(DestObject, ObjectInfo.GetValue(SourceObject, Nothing), Nothing)

                Next ObjectInfo

            End If

            'Retornamos el objeto nuevo
            Return DestObject

        Catch exp As Exception
            Dim msg As String = String.Format("CLS_Reflection.CopyPropertyValues: {0}", exp.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function
    Public Shared Function GetConstantFieldInfoArray(ByVal TargetType As Type) As FieldInfo()
        Try

            ' Use Reflection to get all of the constant/literal fields of interest.
            Dim fields As FieldInfo() = TargetType.GetFields((BindingFlags.Static Or (BindingFlags.Public Or BindingFlags.FlattenHierarchy)))

            'Declare and create list used to store constant FieldInfo references
            Dim tmpList As New ArrayList()

            'iterate through list of fields.
            For Each item As FieldInfo In fields
                ' IsLiteral is true only for Const fields, which keeps ReadOnly fields out.
                If ((Not (item.IsInitOnly)) _
                            AndAlso item.IsLiteral) Then
                    'Add constate/literal field to list
                    tmpList.Add(item)
                End If
            Next item

            'Convert arrayList to a FieldInfo[] array 
            Return CType(tmpList.ToArray(GetType(FieldInfo)), FieldInfo())
        Catch exp As Exception
            Dim msg As String = String.Format("CLS_Reflection.GetConstantFieldInfoArray: {0}", exp.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function
    Public Shared Function GetConstantValueStringCollection(ByVal TargeType As Type, ByVal ConvertToLowerCase As Boolean, ByVal TrimWhiteSpace As Boolean) As StringCollection
        Try
            ' Declare needed variables.
            Dim StrCollection As StringCollection = Nothing
            Dim CnstFieldArray As FieldInfo() = GetConstantFieldInfoArray(TargeType)
            Dim CnstString As String = ""
            Dim CnstObject As Object = Nothing
            Dim i As Integer = 0

            ' Create StringCollection.
            StrCollection = New StringCollection()

            ' Iterate through the FieldInfo array and build list of
            ' constant values.
            For Each fi As FieldInfo In CnstFieldArray
                CnstObject = Nothing
                CnstString = ""

                ' Get the constant value.
                CnstObject = fi.GetValue(Nothing)

                'Convert value to a string
                If (ConvertToLowerCase) Then
                    ' A Const set to Nothing makes ToString throw, failing the whole call. ToLower
                    ' follows the current culture.
                    CnstString = CnstObject.ToString().ToLower()
                Else
                    CnstString = CnstObject.ToString()
                End If

                'Trim string of any white space.
                If (TrimWhiteSpace) Then
                    CnstString = CnstString.Trim()
                End If

                ' Add constant value to the list.
                StrCollection.Add(CnstString)
            Next fi

            ' Return the list of constant values
            Return StrCollection

        Catch exp As Exception
            Dim msg As String = String.Format("CLS_Reflection.GetConstantValueStringCollection: {0}", exp.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

End Class
End Namespace
