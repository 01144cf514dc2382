Namespace BusinessLayer
''' <summary>
''' Converts objects to and from single-row DataTables by reflection and stores one object per XML
''' file through a DataSet, next to static string encryption wrappers that forward to component
''' classes with fixed key arguments. CLS_EntityObject maps each public property to a column, lets
''' FieldMapping rename columns, and stores Color as an ARGB integer and TimeSpan as a string, in
''' both directions. The nested EntityXml first resolves the file path. Load then fills the object
''' from the first row of the named table, or falls back to Save, which writes the object's row to
''' the file. Failures are rethrown with the method name prefixed to the message.
''' </summary>
Public Class CLS_Encryption

    ''' <summary>
    ''' Esta función se encuentra obsoleta. Utilice en su lugar la función <see cref="LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.AES256_Encrypt">AES256_Encrypt</see>
    ''' </summary>
    ''' <param name="Datos"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Obsolete("Esta función se encuentra obsoleta. Utilice en su lugar la función [AES256_Encrypt]")>
    Public Shared Function Encrypt(ByVal Datos As String) As String
        ' Any exception from the component call is caught and becomes an empty string.
        Try
            Return LORVAVEX.EVRERA.Components.CLS_RIJNDAEL.Encrypt(Datos, "RIJNDAEL_PASSPHRASE_PLACEHOLDER", "RIJNDAEL_SALT_PLACEHOLDER", Text.Encoding.UTF8.GetString(New Byte() {83, 72, 65, 49}), 2, "RIJNDAEL_IV_PLACEHOLDER", 256)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Esta función se encuentra obsoleta. Utilice en su lugar la función <see cref="LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.AES256_Decrypt">AES256_Decrypt</see>
    ''' </summary>
    ''' <param name="DatosEncriptados"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Obsolete("Esta función se encuentra obsoleta. Utilice en su lugar la función [AES256_Decrypt]")>
    Public Shared Function Decrypt(ByVal DatosEncriptados As String) As String
        ' Passes the same fixed arguments as Encrypt, and any exception likewise becomes an empty
        ' string.
        Try
            Return LORVAVEX.EVRERA.Components.CLS_RIJNDAEL.Decrypt(DatosEncriptados, "RIJNDAEL_PASSPHRASE_PLACEHOLDER", "RIJNDAEL_SALT_PLACEHOLDER", Text.Encoding.UTF8.GetString(New Byte() {83, 72, 65, 49}), 2, "RIJNDAEL_IV_PLACEHOLDER", 256)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' There is no exception handling here, so errors from CLS_AES256 reach the caller.
    ''' </summary>
    Public Shared Function AES256_Encrypt(ByVal plain_text As String) As String
        Return EVRERA.Components.CLS_AES256.Encrypt(plain_text, "AES256_KEY_PLACEHOLDER", "AES256_SALT_PLACEHOLDER")
    End Function

    Public Shared Function AES256_Decrypt(ByVal cipher_text As String) As String
        Return EVRERA.Components.CLS_AES256.Decrypt(cipher_text, "AES256_KEY_PLACEHOLDER", "AES256_SALT_PLACEHOLDER")
    End Function
End Class

Public Class CLS_EntityObject
    ''' <summary>
    ''' Keys are property names and values are column names; FindFieldMapped ignores entries whose
    ''' value is null or whitespace, so those properties keep their own name as the column.
    ''' </summary>
    Public Property FieldMapping As Hashtable
    ''' <summary>
    ''' Permite llenar todos los campos de un objeto, con la información de una fila.
    ''' </summary>
    ''' <param name="EntityObject"></param>
    ''' <param name="Row"></param>
    ''' <remarks></remarks>
    Public Sub FillEntityObject(ByRef EntityObject As Object, ByVal Row As DataRow)
        Try
            ' GetProperties returns the public properties, including read-only ones, which the
            ' CanWrite test below skips.
            Dim Propiedades() As Reflection.PropertyInfo = EntityObject.GetType().GetProperties()
            For Each Propiedad As Reflection.PropertyInfo In Propiedades

                Dim FieldName As String = FindFieldMapped(Propiedad.Name)
                If FieldName Is Nothing Then FieldName = Propiedad.Name
                ' A property is skipped silently when there is no row, when it has no setter, or
                ' when its resolved column is absent, so extra properties and missing columns are
                ' tolerated.
                If Row IsNot Nothing AndAlso Propiedad.CanWrite AndAlso Row.Table.Columns.Contains(FieldName) Then
                    Dim tipo As Type = Propiedad.PropertyType
                    ' The conversion type must match what GetEntityRow stores: Color columns hold
                    ' Integer and TimeSpan columns hold String.
                    Select Case Propiedad.PropertyType
                        Case GetType(System.Drawing.Color)
                            tipo = GetType(Integer)
                        Case GetType(TimeSpan)
                            tipo = GetType(String)
                    End Select
                    Dim valor As Object = Row.Item(FieldName)
                    ' A DBNull cell sets a string-typed conversion to empty; for any other type,
                    ' Continue For leaves the property at its current value.
                    If IsDBNull(valor) Then
                        Select Case tipo
                            Case GetType(String)
                                valor = String.Empty
                            Case Else
                                Continue For
                        End Select
                    End If
                    ' Converts at run time to the chosen type, for example the cell "42" to 42 for
                    ' an Integer property; a failed conversion lands in the Catch below.
                    Dim colValue = CTypeDynamic(valor, tipo)

                    Dim PropiedadTipo As Type = Propiedad.PropertyType
                    ' Adjusts by the real property type, for example the integer -65536 becomes
                    ' opaque red through Color.FromArgb, and the string "01:30:00" becomes a
                    ' 90-minute TimeSpan.
                    Select Case PropiedadTipo
                        Case GetType(String)
                            If colValue Is Nothing OrElse (IsDBNull(colValue) OrElse String.IsNullOrEmpty((colValue))) Then colValue = String.Empty
                        Case GetType(Boolean)
                            If colValue Is Nothing OrElse (IsDBNull(colValue) OrElse String.IsNullOrEmpty((colValue))) Then colValue = False
                        Case GetType(Color)
                            colValue = Color.FromArgb(colValue)
                        Case GetType(TimeSpan)
                            colValue = TimeSpan.Parse(colValue.ToString())
                        Case Else
                    End Select

                    Propiedad.SetValue(EntityObject, colValue, Nothing)
                End If
            Next
        Catch ex As Exception
            ' The rethrown message carries the method name before the inner message, so nested
            ' calls build prefixes such as "Load: FillEntityObject: ...".
            Throw New Exception(String.Format("FillEntityObject: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Permite obtener una fila con la información del objeto entregado.
    ''' </summary>
    ''' <param name="EntityObject"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEntityRow(ByVal EntityObject As Object) As DataRow
        Try
            ' The row belongs to a new, empty table that gains columns as the properties are
            ' visited; the row is not added to the table's Rows, which the private Save does.
            Dim Row As DataRow = (New DataTable()).NewRow()
            Dim Propiedades() As Reflection.PropertyInfo = EntityObject.GetType().GetProperties()
            For Each Propiedad As Reflection.PropertyInfo In Propiedades

                Dim FieldName As String = FindFieldMapped(Propiedad.Name)
                If FieldName Is Nothing Then FieldName = Propiedad.Name

                Dim tipo As Type = Propiedad.PropertyType
                Select Case Propiedad.PropertyType
                    Case GetType(Color)
                        tipo = GetType(Integer)
                    Case GetType(TimeSpan)
                        tipo = GetType(String)
                    Case Else
                End Select
                ' When two properties resolve to the same column name, the column is created once
                ' and the later property's value overwrites the earlier one.
                If Row.Table.Columns.Contains(FieldName) = False Then Row.Table.Columns.Add(FieldName, tipo)

                ' Color and TimeSpan values are converted late-bound below, for example opaque red
                ' to -65536 through ToArgb.
                Dim valorPropiedad As Object = Propiedad.GetValue(EntityObject, Nothing)
                Dim PropiedadTipo As Type = Propiedad.PropertyType
                Select Case PropiedadTipo
                    Case GetType(String)
                        If valorPropiedad Is Nothing OrElse (IsDBNull(valorPropiedad) OrElse String.IsNullOrEmpty((valorPropiedad))) Then valorPropiedad = String.Empty
                    Case GetType(Color)
                        valorPropiedad = valorPropiedad.ToArgb()
                    Case GetType(TimeSpan)
                        valorPropiedad = valorPropiedad.ToString()
                    Case Else
                End Select
                Row.Item(FieldName) = valorPropiedad
            Next
            Return Row
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityRow: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Permite verificar si un campo se encuentra asignando a otro campo.
    ''' </summary>
    ''' <param name="FieldName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindFieldMapped(ByVal FieldName As String) As String
        ' Returns Nothing when there is no mapping, when the name is blank, when the key is absent
        ' or when the mapped value is blank; both callers then fall back to the property name.
        Try
            If FieldMapping IsNot Nothing Then
                If FieldName IsNot Nothing AndAlso Not String.IsNullOrEmpty(FieldName.Trim()) Then
                    If FieldMapping.ContainsKey(FieldName) Then
                        Dim FieldMapped As String = CType(FieldMapping(FieldName), String)
                        If FieldMapped IsNot Nothing AndAlso Not String.IsNullOrEmpty(FieldMapped.Trim()) Then Return FieldMapped
                    End If
                End If
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("FindFieldMapped: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Each instance owns its own CLS_EntityObject, and the FieldMapping property forwards to it so
    ''' that mappings set here apply to both Load and Save.
    ''' </summary>
    Public Class EntityXml

#Region "Properties"

        ''' <summary>
        ''' Created in both constructors before any use, so the FieldMapping accessors always have
        ''' an object to forward to.
        ''' </summary>
        Dim m_EntityObject As CLS_EntityObject

        Public ReadOnly Property FilePath As String
            Get
                Return m_FilePath
            End Get
        End Property
        Private m_FilePath As String

        Public ReadOnly Property FileName As String
            Get
                Return m_FileName
            End Get
        End Property
        Private m_FileName As String

        Public ReadOnly Property TableName As String
            Get
                Return m_TableName
            End Get
        End Property
        Private m_TableName As String

        Public ReadOnly Property DataSetName As String
            Get
                Return m_DataSetName
            End Get
        End Property
        Private m_DataSetName As String

        Public ReadOnly Property FullFileName As String
            Get
                Return m_FullFileName
            End Get
        End Property
        Private m_FullFileName As String

        Public ReadOnly Property EntityDataSet As DataSet
            Get
                Return m_EntityDataSet
            End Get
        End Property
        Private m_EntityDataSet As DataSet

        Public Property FieldMapping As Hashtable
            Get
                Return m_EntityObject.FieldMapping
            End Get
            Set(value As Hashtable)
                m_EntityObject.FieldMapping = value
            End Set
        End Property

#End Region

#Region "New"

        ''' <summary>
        ''' With no names given, VerifyFilePath settles on the current directory and the file
        ''' EntityObject.xml, and creates the directory if needed.
        ''' </summary>
        Public Sub New()
            m_EntityObject = New CLS_EntityObject
            VerifyFilePath()
        End Sub

        ''' <summary>
        ''' The dataset and table names may be empty here; Load and Save later default them to the
        ''' file name and the object's type name.
        ''' </summary>
        Public Sub New(ByVal FileName As String, ByVal FilePath As String, ByVal DataSetName As String, ByVal TableName As String)
            m_FileName = FileName
            m_FilePath = FilePath
            m_TableName = TableName
            m_DataSetName = DataSetName
            m_EntityObject = New CLS_EntityObject
            VerifyFilePath()
        End Sub

#End Region

#Region "Commands"

        Public Sub Load(ByRef EntityObject As Object)
            ' The dataset name defaults to the file name, which the constructor's VerifyFilePath
            ' has already defaulted.
            If m_DataSetName Is Nothing OrElse String.IsNullOrEmpty(m_DataSetName.Trim()) Then m_DataSetName = m_FileName
            Dim TempDataSet As DataSet = New DataSet(m_DataSetName)
            Try
                ' A missing file is created from the object's current values, and the object
                ' itself is left unchanged.
                If VerifyFilePath() = False Then
                    Save(EntityObject, TempDataSet)
                Else
                    TempDataSet.ReadXml(m_FullFileName)
                    ' The table name defaults to the object's type name, so an object of class
                    ' Settings reads the table "Settings".
                    If m_TableName Is Nothing OrElse String.IsNullOrEmpty(m_TableName) Then m_TableName = EntityObject.GetType().Name
                    If TempDataSet IsNot Nothing Then
                        ' Only the first row of the table is used, since Save writes one row per
                        ' object.
                        If TempDataSet.Tables.Count > 0 AndAlso TempDataSet.Tables.Contains(m_TableName) AndAlso TempDataSet.Tables(m_TableName).Rows.Count > 0 Then
                            m_EntityObject.FillEntityObject(EntityObject, TempDataSet.Tables(m_TableName).Rows(0))
                        Else
                            ' The existing table is removed first so that Save's Tables.Add does
                            ' not hit a duplicate name; any other tables read from the file stay
                            ' in the dataset and are written back.
                            If TempDataSet.Tables.Contains(m_TableName) Then TempDataSet.Tables.Remove(m_TableName)
                            Save(EntityObject, TempDataSet)
                        End If
                    Else
                        Throw New Exception("No fue posible cargar la información del XML.")
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Load: {0}", ex.Message))
            Finally
                ' The previous dataset is released before the new one is recorded as
                ' EntityDataSet.
                If m_EntityDataSet IsNot Nothing Then m_EntityDataSet.Dispose()
                m_EntityDataSet = TempDataSet
                TempDataSet.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' The public overload starts from an empty dataset, so the written file holds only this
        ''' object's table.
        ''' </summary>
        Public Sub Save(ByVal EntityObject As Object)
            If m_DataSetName Is Nothing OrElse String.IsNullOrEmpty(m_DataSetName.Trim()) Then m_DataSetName = m_FileName
            Dim TempDataSet As DataSet = New DataSet(m_DataSetName)
            Try
                VerifyFilePath()
                Save(EntityObject, TempDataSet)
            Catch ex As Exception
                Throw New Exception(String.Format("Save: {0}", ex.Message))
            Finally
                If m_EntityDataSet IsNot Nothing Then m_EntityDataSet.Dispose()
                m_EntityDataSet = TempDataSet
                TempDataSet.Dispose()
            End Try
        End Sub

        Private Sub Save(ByVal EntityObject As Object, ByRef TempDataSet As DataSet)
            Try
                ' Uses the same default table name as Load, so a file saved without a table name
                ' can be read back.
                If m_TableName Is Nothing OrElse String.IsNullOrEmpty(m_TableName) Then m_TableName = EntityObject.GetType().Name
                Dim nRow As DataRow = m_EntityObject.GetEntityRow(EntityObject)
                ' The table name becomes the XML element name for the row, which is how Load finds
                ' it again.
                nRow.Table.TableName = m_TableName
                nRow.Table.Rows.Add(nRow)
                TempDataSet.Tables.Add(nRow.Table)
                ' WriteXml writes the dataset's full contents to the path, so the file ends up
                ' holding exactly the tables in TempDataSet.
                If IO.File.Exists(m_FullFileName) = False Then IO.File.Create(m_FullFileName).Close()
                TempDataSet.WriteXml(m_FullFileName)
            Catch ex As Exception
                Throw New Exception(String.Format("Save: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Any extension on the file name is replaced, so "config.dat" becomes "config.xml" under
        ''' the path; the method creates the directory as a side effect and reports whether the file
        ''' already exists.
        ''' </summary>
        Private Function VerifyFilePath() As Boolean
            Try
                If m_FilePath Is Nothing OrElse String.IsNullOrEmpty(m_FilePath) Then m_FilePath = Environment.CurrentDirectory
                If m_FileName Is Nothing OrElse String.IsNullOrEmpty(m_FileName) Then m_FileName = "EntityObject"
                m_FullFileName = IO.Path.Combine(m_FilePath, String.Format("{0}.xml", IO.Path.GetFileNameWithoutExtension(m_FileName)))
                If IO.Directory.Exists(m_FilePath) = False Then IO.Directory.CreateDirectory(m_FilePath)
                Return IO.File.Exists(m_FullFileName)
            Catch ex As Exception
                Throw New Exception(String.Format("VerifyFilePath: {0}", ex.Message))
            End Try
        End Function

#End Region

    End Class

End Class
End Namespace
