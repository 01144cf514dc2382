' Carries one progress or result report from a background worker: message texts, one value slot
' per primitive type, a table, the SQL step and free-form lists. A worker fills only the fields it
' needs and passes the object to CLS_BackgroundCallBack.FireEvent.
Namespace BackgroundTask
Public Class CLS_BackgroundResponseInfo
    #Region "Enumeraciones"
    Public Enum StepSQLType
        None
        Selecting
        Inserting
        Updating
        Deleting
    End Enum
    #End Region
    #Region "Propiedades"
    Property IsProcessing As Boolean
    Property MssgGral As String
    Property MssgDet As String
    Property MssgError As String
    Property StrValue As String
    Property IntValue As Integer
    Property DoubleValue As Double
    Property DecimalValue As Decimal
    Property BoolValue As Boolean
    Property TableValue As DataTable
    Property StepSQL As StepSQLType
    Property StepCustom As String
    Property DictionaryPair As DictionaryEntry
    Property DictionaryList As List(Of DictionaryEntry)
    Property Obj As Object
    Property ObjList As List(Of Object)
    #End Region
    ''' <summary>
    ''' Strings start empty and TableValue starts as a new empty table, so handlers can read them
    ''' without null checks. The list and object fields stay Nothing until a worker sets them.
    ''' </summary>
    Public Sub New()
        IsProcessing = False
        MssgGral = String.Empty
        MssgDet = String.Empty
        MssgError = String.Empty
        StrValue = String.Empty
        IntValue = 0
        DoubleValue = 0
        DecimalValue = 0
        BoolValue = False
        TableValue = New DataTable
        StepSQL = StepSQLType.None
        DictionaryPair = Nothing
        DictionaryList = Nothing
        Obj = Nothing
        ObjList = Nothing
    End Sub

End Class
End Namespace
