Namespace Data
    ''' <summary>
    ''' DataSet tipado con las tablas generales que usan SqlHelper (esquema de tablas) y CLS_Numeric (valor/descripción).
    ''' </summary>
    Public Class GeneralTables
        Inherits DataSet

        ''' <summary>
        ''' Una fila por columna de la tabla a crear (TableName); una fila sin FieldName lleva sólo InitializeQuery.
        ''' </summary>
        Public Class DatabaseSchemaDataTable
            Inherits TypedTableBase(Of DatabaseSchemaRow)

            ''' <summary>
            ''' The column defaults make a fresh row read as empty text, no identity and nulls
            ''' allowed, which are the same values the getters return for DBNull.
            ''' </summary>
            Public Sub New()
                MyBase.New()
                TableName = "DatabaseSchema"
                Columns.Add("FieldName", GetType(String)).DefaultValue = ""
                Columns.Add("SQLTypeName", GetType(String)).DefaultValue = ""
                ' The False and True defaults match how the IsIdentity and AllowNull getters read
                ' DBNull.
                Columns.Add("IsIdentity", GetType(Boolean)).DefaultValue = False
                Columns.Add("AllowNull", GetType(Boolean)).DefaultValue = True
                Columns.Add("InitializeQuery", GetType(String)).DefaultValue = ""
                Columns.Add("DefaultValue", GetType(String)).DefaultValue = ""
            End Sub

            ''' <summary>
            ''' Together with GetRowType, this makes NewRow and the typed row enumeration yield
            ''' DatabaseSchemaRow objects, so casting them works.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
                Return New DatabaseSchemaRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(DatabaseSchemaRow)
            End Function
        End Class

        Public Class DatabaseSchemaRow
            Inherits DataRow

            Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Public Property FieldName As String
                Get
                    ' ToString turns DBNull into an empty string, so the string getters never
                    ' return Nothing for a null cell.
                    Return Me("FieldName").ToString()
                End Get
                Set(value As String)
                    Me("FieldName") = value
                End Set
            End Property

            Public Property SQLTypeName As String
                Get
                    Return Me("SQLTypeName").ToString()
                End Get
                Set(value As String)
                    Me("SQLTypeName") = value
                End Set
            End Property

            Public Property IsIdentity As Boolean
                Get
                    ' DBNull reads as False, the same as the column default.
                    Return Not IsDBNull(Me("IsIdentity")) AndAlso CBool(Me("IsIdentity"))
                End Get
                Set(value As Boolean)
                    Me("IsIdentity") = value
                End Set
            End Property

            Public Property AllowNull As Boolean
                Get
                    ' DBNull reads as True, the same as the column default: a column allows nulls
                    ' unless a row says otherwise.
                    Return IsDBNull(Me("AllowNull")) OrElse CBool(Me("AllowNull"))
                End Get
                Set(value As Boolean)
                    Me("AllowNull") = value
                End Set
            End Property

            Public Property InitializeQuery As String
                Get
                    Return Me("InitializeQuery").ToString()
                End Get
                Set(value As String)
                    Me("InitializeQuery") = value
                End Set
            End Property

            ''' <summary>
            ''' This property is a field of the schema row and is separate from the
            ''' DataColumn.DefaultValue set in the constructor.
            ''' </summary>
            Public Property DefaultValue As String
                Get
                    Return Me("DefaultValue").ToString()
                End Get
                Set(value As String)
                    Me("DefaultValue") = value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Pares valor/descripción (p. ej. las cadenas de formato de CLS_Numeric.GetFormatStringTable).
        ''' </summary>
        Public Class ValueDescriptionDataTableDataTable
            Inherits TypedTableBase(Of ValueDescriptionDataTableRow)

            ''' <summary>
            ''' These columns have no defaults, so a new row holds DBNull until it is set, and the
            ''' getters then read an empty string.
            ''' </summary>
            Public Sub New()
                MyBase.New()
                TableName = "ValueDescriptionDataTable"
                Columns.Add("Value", GetType(String))
                Columns.Add("Description", GetType(String))
            End Sub

            ''' <summary>
            ''' The cast succeeds because NewRowFromBuilder below builds this row type.
            ''' </summary>
            Public Function NewValueDescriptionDataTableRow() As ValueDescriptionDataTableRow
                Return CType(NewRow(), ValueDescriptionDataTableRow)
            End Function

            Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
                Return New ValueDescriptionDataTableRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(ValueDescriptionDataTableRow)
            End Function
        End Class

        Public Class ValueDescriptionDataTableRow
            Inherits DataRow

            Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Public Property Value As String
                Get
                    ' Reads an empty string for a DBNull cell.
                    Return Me("Value").ToString()
                End Get
                Set(value As String)
                    Me("Value") = value
                End Set
            End Property

            Public Property Description As String
                Get
                    Return Me("Description").ToString()
                End Get
                Set(value As String)
                    Me("Description") = value
                End Set
            End Property
        End Class
    End Class
End Namespace
