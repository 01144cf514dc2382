Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Net.NetworkInformation
Imports LORVAVEX.EVRERA.Data.GeneralTables
Imports System.Text
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.Clases
Imports System.DirectoryServices.AccountManagement

Namespace DataAccess
''' <summary>
''' Every member except ViewExists is Shared. When CHKConnections is set, each call that takes a
''' connection string is routed to one of the three preloaded connection and transaction pairs.
''' Otherwise each call opens its own connection. Most members rethrow errors as a plain Exception
''' carrying only a prefixed message, so the original exception type and inner exception are not
''' kept.
''' </summary>
Public Class SqlHelper

#Region "Versiones Unidas de los Métodos de Acceso a Datos (Hay de dos tipos)"

    ''' <summary>
    ''' Este prefijo se debe utilizar para todas las vistas que creamos para mostrar la informacion en los modulos. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Const VWBaseName As String = "uvw_Query_"
    ''' <summary>
    ''' Clase que contiene las conexiones ya precargadas y abiertas y las transacciones iniciadas en MODULE_BASE.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared _CHKConnections As CLS_CHKConnections
    ''' <summary>
    ''' Clase que contiene las conexiones ya precargadas y abiertas y las transacciones iniciadas en MODULE_BASE.
    ''' </summary>
    ''' <value>CLS_CHKConnections</value>
    ''' <returns>CLS_CHKConnections</returns>
    ''' <remarks></remarks>
    Public Shared Property CHKConnections() As CLS_CHKConnections
        Get
            Return _CHKConnections
        End Get
        Set(value As CLS_CHKConnections)
            ' Setting this switches every helper that takes a connection string between the shared
            ' connections and connections opened per call; Nothing returns to per-call
            ' connections.
            _CHKConnections = value
        End Set
    End Property

    ''' <summary>
    ''' Función encargada de devolver una tupla conexion/transacción dependiendo de la cadena de conexión que recibe en el parámetro ConnectionString.
    ''' </summary>
    ''' <param name="ConnectionString">Cadena de conexión a verificar.</param>
    ''' <returns>Tuple(Of SqlConnection, SQLTransaction)</returns>
    ''' <remarks></remarks>
    Public Shared Function GetCHKConnections(ConnectionString As String) As Tuple(Of SqlConnection, SqlTransaction)
        Dim SQLCSB As SqlConnectionStringBuilder = New SqlConnectionStringBuilder(ConnectionString)
        Dim DataBaseName As String = Nothing
        If SQLCSB IsNot Nothing Then
            DataBaseName = SQLCSB.InitialCatalog
        End If
        If Not String.IsNullOrEmpty(DataBaseName) Then
            ' The match is a case-sensitive substring test, checked in the order Ebook, Estuder,
            ' Password, and the first hit wins. For example, catalog "Ventas" also matches a
            ' connection string containing "Ventas2".
            If CHKConnections.ConnectionEbook.ConnectionString.Contains(DataBaseName) Then
                Return New Tuple(Of SqlConnection, SqlTransaction)(CHKConnections.ConnectionEbook, CHKConnections.TransactionEbook)
            ElseIf CHKConnections.ConnectionEstuder.ConnectionString.Contains(DataBaseName) Then
                Return New Tuple(Of SqlConnection, SqlTransaction)(CHKConnections.ConnectionEstuder, CHKConnections.TransactionEstuder)
            ElseIf CHKConnections.ConnectionPassword.ConnectionString.Contains(DataBaseName) Then
                Return New Tuple(Of SqlConnection, SqlTransaction)(CHKConnections.ConnectionPassword, CHKConnections.TransactionPassword)
            Else
                Return Nothing
            End If
        Else
            If ConnectionString.Contains("Initial Catalog=") Then
                Dim AskPos As Integer = ConnectionString.IndexOf("Initial Catalog=") + "Initial Catalog=".Length
                ' The value runs from just after "Initial Catalog=" (16 characters) to the next
                ' ";". For example, "Server=x;Initial Catalog=Ventas;..." gives "Ventas". A ";"
                ' must follow the value, or Substring throws. The keyword must be spelled exactly
                ' this way.
                DataBaseName = ConnectionString.Substring(AskPos, ConnectionString.IndexOf(";", AskPos) - AskPos)
                If Not String.IsNullOrEmpty(DataBaseName) Then
                    If CHKConnections.ConnectionEbook.ConnectionString.Contains(DataBaseName) Then
                        Return New Tuple(Of SqlConnection, SqlTransaction)(CHKConnections.ConnectionEbook, CHKConnections.TransactionEbook)
                    ElseIf CHKConnections.ConnectionEstuder.ConnectionString.Contains(DataBaseName) Then
                        Return New Tuple(Of SqlConnection, SqlTransaction)(CHKConnections.ConnectionEstuder, CHKConnections.TransactionEstuder)
                    ElseIf CHKConnections.ConnectionPassword.ConnectionString.Contains(DataBaseName) Then
                        Return New Tuple(Of SqlConnection, SqlTransaction)(CHKConnections.ConnectionPassword, CHKConnections.TransactionPassword)
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Función que devuelve los datos de una consulta dada.
    ''' </summary>
    ''' <param name="SelectStatement">Instrucción de búsqueda</param>
    ''' <param name="ConnectionString">Cadena de conexión a utilizar</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal ConnectionString As String) As DataTable
        ' Queries run with a 90-second command timeout unless another value is given.
        Return ExecuteDatatable(SelectStatement, ConnectionString, 90)
    End Function
    ''' <summary>
    ''' Función que devuelve los datos de una consulta dada.
    ''' </summary>
    ''' <param name="SelectStatement">Instrucción de búsqueda</param>
    ''' <param name="ConnectionString">Cadena de conexión a utilizar</param>
    ''' <param name="CommandTimeout">Tiempo, en segundos, que se debe esperar mientras se ejecuta el comando SQL</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal ConnectionString As String, ByVal CommandTimeout As Integer) As DataTable
        Return ExecuteDatatable(SelectStatement, Nothing, ConnectionString, CommandTimeout)
    End Function
    ''' <summary>
    ''' Función que devuelve los datos de una consulta dada.
    ''' </summary>
    ''' <param name="SelectStatement">Instrucción de búsqueda.</param>
    ''' <param name="ConnectionString">Cadena de conexión a utilizar.</param>
    ''' <param name="Parameters">Parámetros serializados.</param>
    ''' <param name="CommandTimeout">Tiempo, en segundos, que se debe esperar mientras se ejecuta el comando SQL.</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal Parameters As Hashtable, ByVal ConnectionString As String, ByVal CommandTimeout As Integer) As DataTable
        Try
            If (Not String.IsNullOrEmpty(SelectStatement)) AndAlso (Not String.IsNullOrEmpty(ConnectionString)) Then
                If _CHKConnections IsNot Nothing Then
                    Dim Tupl As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(ConnectionString)
                    ' When the shared connections are loaded but none matches this catalog,
                    ' nothing runs and the function returns Nothing. It does not fall back to a
                    ' connection of its own.
                    If Tupl IsNot Nothing Then
                        ' On the shared path, CommandTimeout is not passed on. The
                        ' command timeout becomes the shared connection's ConnectionTimeout.
                        Return ExecuteDatatable(SelectStatement, Tupl.Item1, Tupl.Item2, Parameters)
                    End If
                Else
                    Dim dt As DataTable = New DataTable
                    Dim Conn As SqlConnection = New SqlConnection(ConnectionString)
                    Try
                        Conn.Open()
                        Dim Cmd As SqlCommand = New SqlCommand(SelectStatement, Conn)
                        Cmd.CommandTimeout = CommandTimeout

                        If (Parameters IsNot Nothing) Then SetCommandParameters(Cmd, Parameters)

                        Dim da As SqlDataAdapter = New SqlDataAdapter(Cmd)

                        da.Fill(dt)
                        ' The DataTable is detached after Fill, so it stays usable once the connection
                        ' is closed and disposed.
                        Conn.Close()

                        If Conn IsNot Nothing Then Conn.Dispose()
                        If Cmd IsNot Nothing Then Cmd.Dispose()
                        If da IsNot Nothing Then da.Dispose()

                        Return dt
                    Finally
                        Conn.Dispose()
                    End Try
                End If

            Else
                Throw New Exception("No recibí los parámetros completos.")
            End If

        Catch ex As Exception
            Dim msg As String = "SqlHelper.ExecuteDatatable: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Realiza una consulta SQL transaccionado y devuelve el resultado en un DataTable.
    ''' </summary>
    ''' <param name="SelectStatement">La consulta SQL a realizar.</param>
    ''' <param name="Connection">SQLConnection a utilizar.</param>
    ''' <param name="Transaction">SQLTransaction a utilizar.</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal Connection As SqlConnection, ByVal Transaction As SqlTransaction, Optional ByVal Parameters As Hashtable = Nothing) As DataTable
        Try
            If (Not String.IsNullOrEmpty(SelectStatement)) AndAlso (Not String.IsNullOrEmpty(Connection.ConnectionString)) Then
                Dim dt As DataTable = New DataTable
                Dim Cmd As SqlCommand = New SqlCommand(SelectStatement, Connection, Transaction)
                ' The connection's connect timeout is reused as the command timeout: 15 seconds
                ' unless the connection string sets another value.
                Cmd.CommandTimeout = Connection.ConnectionTimeout
                If (Parameters IsNot Nothing) Then SetCommandParameters(Cmd, Parameters)
                Dim da As SqlDataAdapter = New SqlDataAdapter(Cmd)
                da.Fill(dt)
                If Cmd IsNot Nothing Then Cmd.Dispose()
                If da IsNot Nothing Then da.Dispose()
                Return dt
            Else
                Throw New Exception("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = "SqlHelper.ExecuteDatatable: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' SELECT transaccionado que devuelve un DataTable.
    ''' </summary>
    ''' <param name="SelectStatement">Instrucción SQL</param>
    ''' <param name="Connection">SQLConnection a utilizar</param>
    ''' <returns>Devuelve los valores de la consulta en un DataTable.</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal Connection As SqlConnection) As DataTable
        Try
            If (Not String.IsNullOrEmpty(SelectStatement)) AndAlso (Not String.IsNullOrEmpty(Connection.ConnectionString)) Then
                Dim dt As DataTable = New DataTable
                Dim Cmd As SqlCommand = New SqlCommand(SelectStatement, Connection)
                Cmd.CommandTimeout = Connection.ConnectionTimeout
                Dim da As SqlDataAdapter = New SqlDataAdapter(Cmd)
                da.Fill(dt)
                If Cmd IsNot Nothing Then Cmd.Dispose()
                If da IsNot Nothing Then da.Dispose()
                Return dt
            Else
                Throw New Exception("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = "SqlHelper.ExecuteDatatable: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' SELECT transaccionado que devuelve un DataTable.
    ''' </summary>
    ''' <param name="SelectStatement">Instrucción SQL</param>
    ''' <param name="Connection">SQLConnection a utilizar</param>
    ''' <param name="TimeOut">TimeOut de la instrucción en segundos</param>
    ''' <returns>Devuelve los valores de la consulta en un DataTable.</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal Connection As SqlConnection, ByVal TimeOut As Integer) As DataTable
        Try
            If (Not String.IsNullOrEmpty(SelectStatement)) AndAlso (Not String.IsNullOrEmpty(Connection.ConnectionString)) Then
                Dim dt As DataTable = New DataTable
                Dim Cmd As SqlCommand = New SqlCommand(SelectStatement, Connection)
                Cmd.CommandTimeout = TimeOut
                Dim da As SqlDataAdapter = New SqlDataAdapter(Cmd)
                da.Fill(dt)
                If Cmd IsNot Nothing Then Cmd.Dispose()
                If da IsNot Nothing Then da.Dispose()
                Return dt
            Else
                Throw New Exception("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = "SqlHelper.ExecuteDatatable: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' SELECT transaccionado que devuelve un DataTable.
    ''' </summary>
    ''' <param name="SelectStatement">Instrucción SQL</param>
    ''' <param name="Transaction">SqlTransaction</param>
    ''' <returns>Devuelve los valores de la consulta en un DataTable.</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, ByVal Transaction As SqlTransaction) As DataTable
        Try
            If (Not String.IsNullOrEmpty(SelectStatement)) AndAlso (Not String.IsNullOrEmpty(Transaction.Connection.ConnectionString)) Then
                Dim dt As DataTable = New DataTable
                Dim Cmd As SqlCommand = New SqlCommand(SelectStatement, Transaction.Connection, Transaction)
                Cmd.CommandTimeout = Transaction.Connection.ConnectionTimeout
                Dim da As SqlDataAdapter = New SqlDataAdapter(Cmd)
                da.Fill(dt)
                If Cmd IsNot Nothing Then Cmd.Dispose()
                If da IsNot Nothing Then da.Dispose()
                Return dt
            Else
                Throw New Exception("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = "SqlHelper.ExecuteDatatable: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Carga al comando los parámetros entregados por el usuario.
    ''' </summary>
    ''' <param name="Command">SqlCommand a evaluar y cargar.</param>
    ''' <param name="ht">Lista de parámetros.</param>
    ''' <remarks></remarks>
    Private Shared Sub SetCommandParameters(ByRef Command As SqlClient.SqlCommand, ByVal ht As Hashtable)
        If (ht IsNot Nothing) AndAlso (ht.Keys.Count > 0) Then
            ' A Hashtable has no defined key order, so parameters must be matched by name, never
            ' by position. An empty table adds none.
            For Each key In ht.Keys
                Command.Parameters.AddWithValue(key, ht(key))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Ejecuta una acción de actualización, inserción o destrucción.
    ''' </summary>
    ''' <param name="Query">La consulta SQL a ejecutar.</param>
    ''' <param name="Connectionstring">La cadena de conexión a utilizar.</param>
    ''' <returns>Devuelve un Integer con la cantidad de filas afectadas.</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteNonQuery(ByVal Query As String, ByVal Connectionstring As String) As Integer
        Try
            If String.IsNullOrEmpty(Query) Then
                Throw New ArgumentException("No se especificó el query a ejecutar.")
            Else
                If String.IsNullOrEmpty(Connectionstring) Then
                    Throw New ArgumentException("No se especificó el string de conexión a utilizar.")
                Else
                    If _CHKConnections IsNot Nothing Then
                        Dim Tupl As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)
                        ' With shared connections loaded, a connection string that matches none of
                        ' them runs nothing and returns 0.
                        If Tupl IsNot Nothing Then
                            Return ExecuteNonQuery(Query, Tupl.Item1, Tupl.Item2)
                        End If
                    Else
                        Using cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(Connectionstring)
                            cn.Open()
                            Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(Query)
                                cmd.Connection = cn
                                Return cmd.ExecuteNonQuery()
                            End Using
                        End Using
                    End If
                End If
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("SqlHelper.ExecuteNonQuery: {0}. Al intentar ejecutar el siguiente query: {1}", ex.Message, Query)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Ejecuta una acción de actualización, inserción o destrucción.
    ''' </summary>
    ''' <param name="Query">La consulta SQL a ejecutar.</param>
    ''' <param name="Connection">El SQLConnection a utilizar.</param>
    ''' <returns>Devuelve un Integer con la cantidad de filas afectadas.</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteNonQuery(ByVal Query As String, ByVal Connection As SqlConnection, ByVal Transaction As SqlTransaction, Optional TimeOut As Integer = 0) As Integer
        Try
            If (Not String.IsNullOrEmpty(Query)) AndAlso (Connection IsNot Nothing) Then
                Dim Cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(Query, Connection, Transaction)
                ' A TimeOut of 0 keeps SqlCommand's default of 30 seconds, whereas the string
                ' overload below sets 0 directly, meaning no limit.
                If TimeOut <> 0 Then Cmd.CommandTimeout = TimeOut
                Return Cmd.ExecuteNonQuery()
            Else
                Throw New ArgumentException("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("SqlHelper.ExecuteNonQuery: {0}. Al intentar ejecutar el siguiente query: {1}", ex.Message, Query)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Ejecuta una acción de actualización, inserción o destrucción.
    ''' </summary>
    ''' <param name="Query">La consulta SQL a ejecutar.</param>
    ''' <param name="Connectionstring">La cadena de conexión a utilizar.</param>
    ''' <param name="Timeout">El tiempo en segundos que debe esperar para ejecutar la instrucción.</param>
    ''' <returns>Devuelve un Integer con la cantidad de filas afectadas.</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteNonQuery(ByVal Query As String, ByVal Connectionstring As String, ByVal Timeout As Integer) As Integer
        Try
            If (Not String.IsNullOrEmpty(Query)) AndAlso (Not String.IsNullOrEmpty(Connectionstring)) Then
                If _CHKConnections IsNot Nothing Then
                    Dim Tupl As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)
                    If Tupl IsNot Nothing Then
                        Return ExecuteNonQuery(Query, Tupl.Item1, Tupl.Item2, Timeout)
                    End If
                Else
                    Using cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(Connectionstring)
                        cn.Open()
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(Query)
                            cmd.Connection = cn
                            cmd.CommandTimeout = Timeout
                            Return cmd.ExecuteNonQuery()
                        End Using
                    End Using
                End If
            Else
                Throw New ArgumentException("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("SQLDisconectedSchema.ExecuteNonQuery: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Ejecuta una acción de actualización, inserción o destrucción.
    ''' </summary>
    ''' <param name="cmd">El SQLCommand a utilizar.</param>
    ''' <param name="Connectionstring">El nombre del SQLConnection (UNIDOC/UNIESTUDER/ACCESS_DB) a utilizar.</param>
    ''' <returns>Devuelve un Integer con la cantidad de filas afectadas.</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteNonQuery(ByVal cmd As SqlClient.SqlCommand, ByVal Connectionstring As String) As Integer
        Try
            If cmd IsNot Nothing Then
                If _CHKConnections IsNot Nothing Then
                    Dim Tupl As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)
                    If Tupl IsNot Nothing Then
                        ' The caller's command is moved onto the shared connection and
                        ' transaction, overwriting any it had.
                        cmd.Connection = Tupl.Item1
                        cmd.Transaction = Tupl.Item2
                        Return cmd.ExecuteNonQuery()
                    End If
                Else
                    ' Without shared connections, the command runs on whatever connection the
                    ' caller already set on it, and Connectionstring is ignored.
                    Return cmd.ExecuteNonQuery()
                End If
            Else
                Throw New ArgumentException("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error: Al intentar ejecutar el siguiente query: {0} - SQLConnectedSchema.ExecuteScalar", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Ejecuta una consulta generando un resultado de consulta.
    ''' </summary>
    ''' <param name="Query">La consulta SQL.</param>
    ''' <param name="Connectionstring">Cadena de conexión a utilizar.</param>
    ''' <returns>Devuelve un Object con el resultado de la consulta stual. Si no recibe valores, devuelve Nothing.</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteScalar(ByVal Query As String, ByVal Connectionstring As String) As Object
        ' Scalar queries default to a 30-second command timeout.
        Return ExecuteScalar(Query, Connectionstring, 30)
    End Function
    ''' <summary>
    ''' Ejecuta una consulta generando un resultado de consulta.
    ''' </summary>
    ''' <param name="Query">La consulta SQL.</param>
    ''' <param name="Connectionstring">Cadena de conexión a utilizar.</param>
    ''' <returns>Devuelve un Object con el resultado de la consulta stual. Si no recibe valores, devuelve Nothing.</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteScalar(ByVal Query As String, ByVal Connectionstring As String, ByVal CommandTimeout As Integer) As Object
        Try
            If (Not String.IsNullOrEmpty(Query)) AndAlso (Not String.IsNullOrEmpty(Connectionstring)) Then
                If _CHKConnections IsNot Nothing Then
                    Dim Tupl As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)
                    If Tupl IsNot Nothing Then
                        ' CommandTimeout is not passed on to the shared-transaction overload.
                        Return ExecuteScalar(Query, Tupl.Item1, Tupl.Item2)
                    End If
                Else
                    Using cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(Connectionstring)
                        cn.Open()
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(Query)
                            cmd.Connection = cn
                            cmd.CommandTimeout = CommandTimeout
                            Return cmd.ExecuteScalar()
                        End Using
                    End Using
                End If
            Else
                Throw New ArgumentException("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error: {1}. Al intentar ejecutar el siguiente query: {0} - SQLConnectedSchema.ExecuteScalar", Query, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Ejecuta una consulta generando un resultado de consulta.
    ''' </summary>
    ''' <param name="cmd">El objeto SQLCommand a utilizar.</param>
    ''' <param name="Connectionstring">La conexión a donde debería correr el SQLCommand.</param>
    ''' <returns>Devuelve un Object con el resultado de la consulta stual. Si no recibe valores, devuelve Nothing.</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteScalar(ByVal cmd As SqlClient.SqlCommand, ByVal Connectionstring As String) As Object
        Try
            If cmd IsNot Nothing Then
                If _CHKConnections IsNot Nothing Then
                    Dim Tupl As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)
                    If Tupl IsNot Nothing Then
                        cmd.Connection = Tupl.Item1
                        cmd.Transaction = Tupl.Item2
                        Return cmd.ExecuteScalar()
                    End If
                Else
                    Using cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(Connectionstring)
                        cn.Open()
                        cmd.Connection = cn
                        Return cmd.ExecuteScalar()
                    End Using
                End If
            Else
                Throw New ArgumentException("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error: Al intentar ejecutar el siguiente query: {0} - SQLConnectedSchema.ExecuteScalar", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Realiza una consulta SQL transaccionada.
    ''' </summary>
    ''' <param name="Query">La consulta SQL a realizar.</param>
    ''' <param name="Connection">SQLConnection a utilizar.</param>
    ''' <returns>Devuelve el valor directo que devuelve la consulta. Excepto que la consulta contenga más de un valor, devuelve un Object.</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteScalar(ByVal Query As String, ByVal Connection As SqlConnection, ByVal Transaction As SqlTransaction) As Object
        Try
            If (Not String.IsNullOrEmpty(Query)) AndAlso (Connection IsNot Nothing) Then
                Using Cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(Query, Connection, Transaction)
                    ' No timeout is set, so the SqlCommand default of 30 seconds applies.
                    Return Cmd.ExecuteScalar()
                End Using
            Else
                Throw New ArgumentException("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error: {1}. Al intentar ejecutar el siguiente query: {0} - SQLConnectedSchema.ExecuteScalar", Query, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Realiza una consultä y devuelve el resultado en un objeto SQLDataReader
    ''' </summary>
    ''' <param name="Query">La consulta SQL a realizar.</param>
    ''' <param name="Connectionstring">La cadena de conexión a utilizar.</param>
    ''' <returns>SQLDataReader</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteReader(ByVal Query As String, ByVal Connectionstring As String) As SqlClient.SqlDataReader
        Return ExecuteReader(Query, Connectionstring, 30)
    End Function
    ''' <summary>
    ''' Realiza una consultä y devuelve el resultado en un objeto SQLDataReader
    ''' </summary>
    ''' <param name="Query">La consulta SQL a realizar.</param>
    ''' <param name="Connectionstring">La cadena de conexión a utilizar.</param>
    ''' <param name="CommandTimeout">Cantidad de segundos que puede durar la consulta antes de que se cancele automáticamente.</param>
    ''' <returns>SQLDataReader</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteReader(ByVal Query As String, ByVal Connectionstring As String, ByVal CommandTimeout As Integer) As SqlClient.SqlDataReader
        Try
            If (Not String.IsNullOrEmpty(Query)) AndAlso (Not String.IsNullOrEmpty(Connectionstring)) Then
                If _CHKConnections IsNot Nothing Then
                    Dim Tupl As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)
                    If Tupl IsNot Nothing Then
                        ' CommandTimeout is not passed on; on the shared path the SqlCommand
                        ' default applies.
                        Return ExecuteReader(Query, Tupl.Item1, Tupl.Item2)
                    End If
                Else
                    Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(Connectionstring)
                    Try
                        cn.Open()
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(Query)
                            cmd.Connection = cn
                            cmd.CommandTimeout = CommandTimeout
                            ' CloseConnection ties cn to the reader. The caller owns the reader and
                            ' must close it to release the connection, since cn is not disposed here
                            ' once the reader is open.
                            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
                        End Using
                    Catch
                        cn.Dispose()
                        Throw
                    End Try
                End If
            Else
                Throw New ArgumentException("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error: {1}. Al intentar ejecutar el siguiente query: {0} - ExecuteReader", Query, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Realiza una consulta y devuelve el resultado en un objeto SQLDataReader
    ''' </summary>
    ''' <param name="Query">La consulta SQL a realizar.</param>
    ''' <param name="Connection">SQLConnection a utilizar.</param>
    ''' <returns>SQLDataReader</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteReader(ByVal Query As String, ByVal Connection As SqlConnection, ByVal Transaction As SqlTransaction) As SqlClient.SqlDataReader
        Try
            If (Not String.IsNullOrEmpty(Query)) AndAlso (Connection IsNot Nothing) Then
                Using Cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(Query, Connection, Transaction)
                    ' On a shared connection the reader is opened without CloseConnection. The
                    ' caller must close it before any other command runs on that connection,
                    ' because SqlClient allows one open reader per connection without MARS.
                    Return Cmd.ExecuteReader()
                End Using
            Else
                Throw New ArgumentException("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error: {1}. Al intentar ejecutar el siguiente query: {0} - ExecuteReader", Query, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

#End Region

#Region "Acceso a Datos Por Medio de Procedimientos Almacenados"


    ''' <summary>
    ''' Devuelve una tabla a partir de un procedimiento almacenado y un ConnectionString
    ''' </summary>
    ''' <param name="SPName">Nombre del procedimiento almacenado.</param>
    ''' <param name="ConnectionString">Cadena de conexión SQL</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ConnectionString As String) As DataTable
        Return GetTableFromStoredProcedure(SPName, Nothing, ConnectionString)
    End Function
    ''' <summary>
    ''' Devuelve una tabla a partir de un procedimiento almacenado y un ConnectionString
    ''' </summary>
    ''' <param name="SPName">Nombre del procedimiento almacenado.</param>
    ''' <param name="ConnectionString">Cadena de conexión SQL</param>
    ''' <param name="TimeOut">Límite de tiempo para la instrucción</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ConnectionString As String, ByVal TimeOut As Integer) As DataTable
        Return GetTableFromStoredProcedure(SPName, Nothing, ConnectionString, TimeOut)
    End Function
    ''' <summary>
    ''' Devuelve una tabla a partir de un procedimiento almacenado, sus parámetros y un ConnectionString
    ''' </summary>
    ''' <param name="SPName">Nombre del procedimiento almacenado.</param>
    ''' <param name="ParameterValues">Parámetros requeridos del procedimiento.</param>
    ''' <param name="ConnectionString">Cadena de conexión SQL</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As String) As DataTable
        ' Stored procedures default to a 90-second command timeout.
        Return GetTableFromStoredProcedure(SPName, ParameterValues, ConnectionString, 90)
    End Function
    ''' <summary>
    ''' Devuelve una tabla a partir de un procedimiento almacenado, sus parámetros y un ConnectionString
    ''' </summary>
    ''' <param name="SPName">Nombre del procedimiento almacenado.</param>
    ''' <param name="ParameterValues">Parámetros requeridos del procedimiento.</param>
    ''' <param name="ConnectionString">Cadena de conexión SQL</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As SqlConnection) As DataTable
        Return GetTableFromStoredProcedure(SPName, ParameterValues, ConnectionString, 90)
    End Function
    ''' <summary>
    ''' Devuelve una tabla a partir de un procedimiento almacenado, sus parámetros y un ConnectionString
    ''' </summary>
    ''' <param name="SPName">Nombre del procedimiento almacenado.</param>
    ''' <param name="ParameterValues">Parámetros requeridos del procedimiento.</param>
    ''' <param name="ConnectionString">Cadena de conexión SQL</param>
    ''' <param name="TimeOut">Límite de tiempo para la instrucción</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As String, ByVal TimeOut As Integer) As DataTable
        Try
            If (Not String.IsNullOrEmpty(SPName)) AndAlso (Not String.IsNullOrEmpty(ConnectionString)) Then
                Dim dRtn As DataTable = New DataTable
                Dim da As SqlDataAdapter = Nothing
                If _CHKConnections IsNot Nothing Then
                    Dim Tupl As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(ConnectionString)
                    ' Tupl is used without a check. If no shared connection matches, this throws
                    ' and the Catch rewraps the error.
                    da = New SqlDataAdapter(New SqlCommand(SPName, Tupl.Item1, Tupl.Item2))
                Else
                    da = New SqlDataAdapter(SPName, ConnectionString)
                End If
                da.SelectCommand.CommandType = CommandType.StoredProcedure
                da.SelectCommand.CommandTimeout = TimeOut
                If (ParameterValues IsNot Nothing) AndAlso (ParameterValues.Count > 0) Then
                    For Each key In ParameterValues.Keys
                        da.SelectCommand.Parameters.AddWithValue(key.ToString, ParameterValues(key))
                    Next
                End If
                da.Fill(dRtn)
                da.Dispose()

                Return dRtn
            Else
                Throw New Exception("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = "SQLHelper.GetTableFromStoredProcedure: " & ex.GetType.ToString & vbNewLine & ex.Message & vbNewLine & ex.StackTrace
            Console.WriteLine(msg)
            Throw New Exception(msg)
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Devuelve un DataSet a partir de un procedimiento almacenado, sus parámetros y un ConnectionString
    ''' </summary>
    ''' <param name="SPName">Nombre del procedimiento almacenado.</param>
    ''' <param name="ParameterValues">Parámetros requeridos del procedimiento.</param>
    ''' <param name="ConnectionString">Cadena de conexión SQL</param>
    ''' <param name="TimeOut">Límite de tiempo para la instrucción en segundos</param>
    ''' <returns>DataSet</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDataSetFromStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As String, ByVal TimeOut As Integer) As DataSet
        Try
            If (Not String.IsNullOrEmpty(SPName)) AndAlso (Not String.IsNullOrEmpty(ConnectionString)) Then
                Dim dRtn As DataSet = New DataSet
                Dim da As SqlDataAdapter = Nothing
                If _CHKConnections IsNot Nothing Then
                    Dim Tupl As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(ConnectionString)
                    da = New SqlDataAdapter(New SqlCommand(SPName, Tupl.Item1, Tupl.Item2))
                Else
                    da = New SqlDataAdapter(SPName, ConnectionString)
                End If
                da.SelectCommand.CommandType = CommandType.StoredProcedure
                da.SelectCommand.CommandTimeout = TimeOut
                If (ParameterValues IsNot Nothing) AndAlso (ParameterValues.Count > 0) Then
                    For Each key In ParameterValues.Keys
                        da.SelectCommand.Parameters.AddWithValue(key.ToString, ParameterValues(key))
                    Next
                End If
                da.Fill(dRtn)
                da.Dispose()

                Return dRtn
            Else
                Throw New Exception("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = "SQLHelper.GetDataSetFromStoredProcedure: " & ex.GetType.ToString & vbNewLine & ex.Message & vbNewLine & ex.StackTrace
            Console.WriteLine(msg)
            Throw New Exception(msg)
        Finally

        End Try
    End Function

    Public Shared Function ExecuteStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As String) As Object
        Return ExecuteStoredProcedure(SPName, ParameterValues, ConnectionString, 90)
    End Function
    Public Shared Function ExecuteStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As String, ByVal Timeout As Integer) As Object
        Return ExecuteStoredProcedure(SPName, ParameterValues, Nothing, ConnectionString, Timeout)
    End Function
    Public Shared Function ExecuteStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal OutputParameters As Hashtable, ByVal ConnectionString As String, ByVal Timeout As Integer) As Object
        Try
            If (Not String.IsNullOrEmpty(SPName)) AndAlso (Not String.IsNullOrEmpty(ConnectionString)) Then
                Dim result As Object = Nothing
                Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(SPName)
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandTimeout = Timeout
                    If (ParameterValues IsNot Nothing) AndAlso (ParameterValues.Count > 0) Then
                        For Each key In ParameterValues.Keys
                            cmd.Parameters.AddWithValue(key.ToString, ParameterValues(key))
                        Next
                    End If
                    If (OutputParameters IsNot Nothing) AndAlso (OutputParameters.Count > 0) Then
                        For Each key In OutputParameters.Keys
                            ' The constructor's BigInt is replaced by the initializer, so every
                            ' output parameter is NVarChar(4000). Its value comes back as a
                            ' string, or DBNull, whatever type the procedure declares.
                            Dim sqlParam = New SqlParameter(key.ToString, SqlDbType.BigInt) With {.Direction = ParameterDirection.Output, .SqlDbType = SqlDbType.NVarChar, .Size = 4000}
                            cmd.Parameters.Add(sqlParam)
                        Next
                    End If
                    ' The result is the first column of the first row of the first result set, not
                    ' the procedure's return value.
                    result = ExecuteScalar(cmd, ConnectionString)
                    If (OutputParameters IsNot Nothing) AndAlso (OutputParameters.Count > 0) Then
                        For Each prm As SqlParameter In cmd.Parameters
                            ' Output values are written back into the caller's Hashtable under the
                            ' parameter name.
                            If prm.Direction = ParameterDirection.Output Then OutputParameters(prm.ParameterName) = prm.Value
                        Next
                    End If
                End Using
                Return result
            Else
                Throw New Exception("No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_SQLDisconectedSchema.ExecuteStoredProcedure: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function


#End Region

#Region "Métodos transaccionados para obtener datos"

    ''' <summary>
    ''' Devuelve una tabla a partir de un procedimiento almacenado, sus parámetros y un ConnectionString
    ''' </summary>
    ''' <param name="SPName">Nombre del procedimiento almacenado.</param>
    ''' <param name="ParameterValues">Parámetros requeridos del procedimiento.</param>
    ''' <param name="ConnectionString">Cadena de conexión SQL</param>
    ''' <param name="TimeOut">Límite de tiempo para la instrucción</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As SqlClient.SqlConnection, ByVal TimeOut As Integer) As DataTable
        Try
            Dim dRtn As DataTable = New DataTable
            ' No transaction is attached to this command. If Connection has a pending local
            ' transaction, SqlClient rejects the command; use the shared-transaction overloads
            ' instead. Fill opens a closed connection and closes it again, and leaves an open one
            ' open.
            Dim da As SqlDataAdapter = New SqlDataAdapter(SPName, ConnectionString)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.CommandTimeout = TimeOut
            If (ParameterValues IsNot Nothing) AndAlso (ParameterValues.Count > 0) Then
                For Each key In ParameterValues.Keys
                    da.SelectCommand.Parameters.AddWithValue(key.ToString, ParameterValues(key))
                Next
            End If
            da.Fill(dRtn)
            da.Dispose()

            Return dRtn
        Catch ex As Exception
            Dim msg As String = "SQLHelper.GetTableFromStoredProcedure: " & ex.GetType.ToString & vbNewLine & ex.Message & vbNewLine & ex.StackTrace
            Console.WriteLine(msg)
            Throw New Exception(msg)
        Finally
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Devuelve un DataTable con los datos del schema de una consulta dada.
    ''' </summary>
    ''' <param name="SelectStatement">La consulta SQL a ejecutar.</param>
    ''' <param name="ConnectionString">La cadena de conexión a utilizar.</param>
    ''' <returns>DataTable con el esquema de datos.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSchemaTable(ByVal SelectStatement As String, ByVal ConnectionString As String) As DataTable
        If CHKConnections IsNot Nothing Then
            Dim Tupl As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(ConnectionString)
            If Tupl IsNot Nothing Then
                Using cmd As SqlCommand = New SqlCommand(SelectStatement, Tupl.Item1, Tupl.Item2)
                    Dim reader As SqlDataReader = cmd.ExecuteReader()
                    Dim dtSchema As DataTable = reader.GetSchemaTable()
                    ' The reader is closed before returning, so the shared connection is free for
                    ' its next command.
                    reader.Close()
                    Return dtSchema
                End Using
            End If
        Else
            Using cn As SqlConnection = New SqlConnection(ConnectionString)
                cn.Open()
                Dim dtSchema As DataTable = GetSchemaTable(SelectStatement, cn)
                cn.Close()
                Return dtSchema
            End Using
        End If
        ' With shared connections loaded and no match, Nothing is returned without running the
        ' statement.
        Return Nothing
    End Function

    ''' <summary>
    ''' Devuelve un DataTable con los datos del schema de una consulta dada.
    ''' </summary>
    ''' <param name="SQLStatement">La consulta SQL a ejecutar.</param>
    ''' <param name="Connection">La cadena de conexión a utilizar.</param>
    ''' <returns>DataTable con el esquema de datos.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSchemaTable(ByVal SQLStatement As String, ByVal Connection As SqlConnection) As DataTable
        Using cmd As SqlCommand = New SqlCommand(SQLStatement, Connection)
            Using reader As SqlDataReader = cmd.ExecuteReader()
                Return reader.GetSchemaTable()
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Verifica si una tabla existe en esta base de datos.
    ''' </summary>
    ''' <param name="Tablename">Nombre de la tabla.</param>
    ''' <param name="ConnectionString">Cadena de Conexión a utilizar.</param>
    ''' <returns>Valor verdadero si existe la tabla, de lo contrario false.</returns>
    ''' <remarks></remarks>
    Public Shared Function TableExists(ByVal Tablename As String, ByVal ConnectionString As String) As Boolean
        Try
            Dim sb As StringBuilder = New StringBuilder
            ' The name is matched in any schema.
            sb.AppendFormat("if exists(select table_name from information_schema.tables where table_name = '{0}') select 1; else select 0;", SqlText(Tablename))
            ' The query returns 1 or 0, which is converted to Integer here.
            Dim rtn As Integer = ExecuteScalar(sb.ToString, ConnectionString)
            If rtn > 0 Then Return True
            Return False
        Catch ex As Exception
            Dim msg As String = "SQLDisconectedSchema.TableExists: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Devuelve un valor verdadero si la tabla contiene la columna indicada.
    ''' </summary>
    ''' <param name="TableName">Nombre de la tabla</param>
    ''' <param name="Column">La columna a comprobar</param>
    ''' <param name="ConnectionString">La cadena de conexión necesaria para evaluar la tabla.</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Shared Function TableContainsColumn(ByVal TableName As String, ByVal [Column] As String, ByVal ConnectionString As String) As Boolean
        Dim strQueryChecker As String = String.Format("select column_name from information_schema.columns where table_name = '{0}' and column_name = '{1}';", SqlText(TableName), SqlText([Column]))
        Dim colName As Object = ExecuteScalar(strQueryChecker, ConnectionString)
        ' Nothing, when no such column is found, gives False. Any returned name gives True.
        If Not String.IsNullOrEmpty(colName) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Verifica si una vista existe en esta base.
    ''' </summary>
    ''' <param name="ViewName">Nombre de la vista a verificar</param>
    ''' <returns>Devuelve verdadero si encontró la vista o falso en caso contrario.</returns>
    ''' <remarks></remarks>
    Function ViewExists(ByVal ViewName As String, ByVal ConnectionString As String) As Boolean
        ' Unlike the other members, this is not Shared, so callers need a SqlHelper instance.
        If String.IsNullOrEmpty(ViewName) Then Throw New ArgumentNullException("No especificó el nombre de la vista.")
        If String.IsNullOrEmpty(ConnectionString) Then Throw New ArgumentNullException("No especificó el string de conexión que permite conectarse a la base de datos.")
        Dim strQueryChecker As String = String.Format("IF EXISTS(select * FROM sys.views where name = '{0}') select 1; else select 0;", SqlText(ViewName))
        Dim res As Object = ExecuteScalar(strQueryChecker, ConnectionString)
        ' The check yields 1 or 0, so Nothing only appears if the query returns no row.
        Return If(res IsNot Nothing AndAlso res = 1, True, False)
    End Function

    ''' <summary>
    ''' Verifica la existencia de una base de datos con estos nombres de servidor, usuario y password.
    ''' </summary>
    ''' <param name="Server">Nombre del servidor.</param>
    ''' <param name="User">Nombre del usuario.</param>
    ''' <param name="Password">Password</param>
    ''' <param name="Database">Nombre de la base de datos</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Shared Function VerifyDatabaseConnection(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As Boolean
        Try
            ' SQL login is used only when all four values are non-blank. With a blank user or
            ' password, but server and database given, integrated security is tried instead.
            If Server IsNot Nothing AndAlso Server.Trim <> "" AndAlso User IsNot Nothing AndAlso User.Trim <> "" AndAlso Password IsNot Nothing AndAlso Password.Trim <> "" AndAlso Database IsNot Nothing AndAlso Database.Trim <> "" Then
                Using cn As SqlConnection = New SqlConnection
                    With cn
                        .ConnectionString = SqlLoginConnectionString(Server, User, Password, Database)
                        'Debemos Hacer una Transacción para determinar si existe la base de datos.
                        .Open()
                        .Close()
                        Return True
                    End With
                End Using
            ElseIf Not String.IsNullOrEmpty(Server) AndAlso Not String.IsNullOrEmpty(Database) Then
                Return VerifyDatabaseConnectionWithWindowsAuth(Server, Database)
            Else
                Throw New Exception("No recibí todos los parámetros para establecer la conexión.")
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Verifica la existencia de una base de datos con estos nombres de servidor, usuario y password utilizando la Integrated Security
    ''' de Windows.
    ''' </summary>
    ''' <param name="Server">Nombre del servidor.</param>
    ''' <param name="Database">Nombre de la base de datos</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Shared Function VerifyDatabaseConnectionWithWindowsAuth(ByVal Server As String, ByVal Database As String) As Boolean
        Try
            If Server IsNot Nothing AndAlso Server.Trim <> "" AndAlso Database IsNot Nothing AndAlso Database.Trim <> "" Then
                Using cn As SqlConnection = New SqlConnection
                    With cn
                        .ConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0};Server={1}", Database, Server)
                        'Debemos Hacer una Transacción para determinar si existe la base de datos.
                        .Open()
                        .Close()
                        Return True
                    End With
                End Using
            Else
                Throw New Exception("No recibí todos los parámetros para establecer la conexión.")
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Verifica la existencia de una base de datos con estos nombres de servidor, usuario y password.
    ''' </summary>
    ''' <param name="ConnectionString">Cadena de conexión a utilizar en la verificación.</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>Por medio de la Security Integrated de windows.</remarks>
    Public Shared Function VerifyDatabaseConnection(ByVal ConnectionString As String) As Boolean
        Try
            If ConnectionString IsNot Nothing AndAlso ConnectionString.Trim <> "" Then
                Using cn As SqlConnection = New SqlConnection
                    With cn
                        .ConnectionString = ConnectionString
                        Try
                            'Debemos Hacer una Transacción para determinar si existe la base de datos.
                            .Open()
                            .Close()
                            Return True
                        Catch ex As Exception
                            ' Any failure to open, including a bad catalog or login, is reported
                            ' as False rather than thrown.
                            Return False
                        End Try
                    End With
                End Using
            Else
                Throw New Exception("No recibí todos los parámetros para establecer la conexión.")
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Verifica la existencia de una base de datos con estos nombres de servidor, usuario y password.
    ''' </summary>
    ''' <param name="ConnectionString">Cadena de conexión a utilizar en la verificación.</param>
    ''' <param name="Timeout">Límite de segundos de espera.</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>Por medio de la Security Integrated de windows.</remarks>
    Public Shared Function VerifyDatabaseConnection(ByVal ConnectionString As String, ByVal Timeout As Integer) As Boolean
        Try
            If ConnectionString IsNot Nothing AndAlso ConnectionString.Trim <> "" Then
                ' Timeout is in seconds and bounds how long Open waits; a failed Open returns
                ' False.
                Using cn As SqlConnection = New SqlConnection(String.Format(ConnectionString & ";Connection Timeout={0}", Timeout))
                    With cn
                        'Debemos Hacer una Transacción para determinar si existe la base de datos.
                        Try
                            Console.Write("Tiempo de espera -->" & .ConnectionTimeout)
                            .Open()
                            .Close()
                            Return True
                        Catch ex As Exception
                            Return False
                        End Try
                    End With
                End Using
            Else
                Throw New Exception("No recibí todos los parámetros para establecer la conexión.")
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Crea una tabla a partir de su esquema.
    ''' </summary>
    ''' <param name="dtSchema">El Esquema de la tabla a crear.</param>
    ''' <param name="CurrentConnectionString">El connection string a utilizar para crear la tabla.</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Shared Function CreateTable(ByVal dtSchema As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable, ByVal CurrentConnectionString As String) As Boolean
        Try
            Dim CreatePrimaryKey As String = ""
            Dim CreateTableStructure As String = ""
            Dim CreateInitializeQuery As String = ""
            For Each field As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow In dtSchema.Rows
                If Not String.IsNullOrEmpty(field.FieldName.ToString()) Then
                    ' For example, Id int identity with AllowNull false and Name nvarchar(50) with
                    ' AllowNull true gives "[Id] int IDENTITY(1,1) NOT NULL" and "[Name]
                    ' nvarchar(50) NULL".
                    Dim createQuery = "[" & SqlBracketName(field.FieldName) & "] " & field.SQLTypeName & " " & IIf(field.IsIdentity, "IDENTITY(1,1) ", "") & IIf(Not field.AllowNull, "NOT NULL", "NULL")
                    CreateTableStructure &= IIf(Not CreateTableStructure.Trim = String.Empty, "," & createQuery, createQuery)
                    If field.IsIdentity = True Then
                        ' Only one primary key statement is kept. If several rows are identity
                        ' fields, the last one read defines the key.
                        CreatePrimaryKey = "ALTER TABLE [" & SqlBracketName(dtSchema.TableName) & "] ADD CONSTRAINT [PK_" & SqlBracketName(dtSchema.TableName) & "] PRIMARY KEY CLUSTERED ([" & SqlBracketName(field.FieldName.ToString.Trim) & "]) WITH FILLFACTOR = 90 ON [PRIMARY] ; "
                    End If
                Else
                    ' Rows with an empty FieldName are not columns. Their InitializeQuery text is
                    ' appended after the CREATE and the primary key, with no separator added.
                    CreateInitializeQuery &= field.InitializeQuery.ToString.Trim
                End If
            Next
            ' With the example above this gives "CREATE TABLE dbo.[T] ([Id] int IDENTITY(1,1) NOT
            ' NULL,[Name] nvarchar(50) NULL) ON [PRIMARY] ; ALTER TABLE [T] ADD CONSTRAINT [PK_T]
            ' PRIMARY KEY CLUSTERED ([Id]) WITH FILLFACTOR = 90 ON [PRIMARY] ; ", all run as one
            ' batch. The function returns True or throws, never False.
            CreateTableStructure = "CREATE TABLE dbo.[" & SqlBracketName(dtSchema.TableName) & "] (" & CreateTableStructure & ") ON [PRIMARY] ; " &
            IIf(Not CreatePrimaryKey.Trim = String.Empty, CreatePrimaryKey, "") & CreateInitializeQuery
            ExecuteNonQuery(CreateTableStructure, CurrentConnectionString)
            Return True
        Catch ex As Exception
            Throw New Exception("SqlHelper.CreateTable : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Función que adiciona Columnas (con sus datos e instrucciones) a una Tabla Existente
    ''' </summary>
    ''' <param name="dtSchema">Tabla con estructura de columnas a adicionar.</param>
    ''' <param name="ConnectionString">ConnectionString de la base de datos prindipal.</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Shared Function VerifyTableDefinition(ByVal dtSchema As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable, ByVal ConnectionString As String) As Boolean
        Try
            If dtSchema IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                'Primero, Verificamos si este squema existe en la tabla.
                Dim dtCurrent As DataTable = GetTableWithNoData(dtSchema.TableName, ConnectionString)
                Dim ModificationQuery As StringBuilder = New StringBuilder
                Dim ModifyTableQuery As StringBuilder = New StringBuilder
                For Each field As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow In dtSchema.Rows
                    ' Only missing columns are added. Existing columns are never altered or
                    ' dropped.
                    If Not dtCurrent.Columns.Contains(field.FieldName) Then
                        If (Not String.IsNullOrEmpty(field.FieldName)) AndAlso (Not String.IsNullOrEmpty(field.SQLTypeName)) Then
                            If Not String.IsNullOrEmpty(ModificationQuery.ToString.Trim) Then ModificationQuery.Append(", ")
                            ' For example, a missing Qty int with AllowNull false and default 0
                            ' gives "[Qty] int NOT NULL DEFAULT (0)". A NOT NULL column without a
                            ' default cannot be added to a table that already has rows.
                            ModificationQuery.Append(String.Format("[{0}] {1} {2} {3}", SqlBracketName(field.FieldName), field.SQLTypeName, IIf(field.AllowNull, "NULL", "NOT NULL"), IIf(Not String.IsNullOrEmpty(field.DefaultValue.ToString.Trim), String.Format("DEFAULT ({0})", field.DefaultValue.ToString.Trim), "")))
                            If Not String.IsNullOrEmpty(field.InitializeQuery.Trim) Then ModifyTableQuery.AppendLine(field.InitializeQuery.Trim)
                        End If
                    End If
                Next
                If Not String.IsNullOrEmpty(ModificationQuery.ToString.Trim) Then
                    Dim AlterTable As String = String.Format("alter table [{0}] add {1}", SqlBracketName(dtSchema.TableName), ModificationQuery.ToString)
                    ExecuteNonQuery(AlterTable, ConnectionString)
                    ' The initialize queries run as a separate batch after the ALTER. A single
                    ' batch that referenced the newly added columns would fail to compile.
                    If Not String.IsNullOrEmpty(ModifyTableQuery.ToString.Trim) Then ExecuteNonQuery(ModifyTableQuery.ToString, ConnectionString)
                End If
            End If
            Return True
        Catch ex As Exception
            Dim Msg As String = String.Format("SqlHelper.VerifyTableDefinition: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function
    ''' <summary>
    ''' Merodo que devuelve la estructura de una tabla o vista en un DataTable
    ''' </summary>
    ''' <param name="TableName">Nombre de la tabla o vista</param>
    ''' <param name="ConnectionString">Cadena de conexión a utilizar</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTableWithNoData(ByVal TableName As String, ByVal ConnectionString As String) As DataTable
        Dim dResp As DataTable = Nothing
        Try
            Dim dCustomers As New DataTable("TableSchema")
            Using cn As New SqlConnection(ConnectionString)
                cn.Open()
                ' "where 1=2" returns no rows, so FillSchema brings only the column definitions
                ' and keys.
                Using cm As New SqlCommand(String.Format("select * from [{0}] where 1=2", SqlBracketName(TableName)), cn)
                    Using da As New SqlDataAdapter(cm)
                        da.FillSchema(dCustomers, SchemaType.Mapped)
                    End Using
                End Using
                cn.Close()
            End Using
            dResp = dCustomers
        Catch ex As Exception
            Dim msg As String = String.Format("SqlHelper.GetTableWithNoData: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return dResp
    End Function

    ''' <summary>
    ''' Crear o modificar una vista en la base de datos
    ''' </summary>
    ''' <param name="ViewName">Nombre de la vista a Crear o Modificar</param>
    ''' <param name="ViewQuery">Query a Implementar</param>
    ''' <returns></returns>
    Public Shared Function CreateView(ByVal ViewName As String, ByVal ViewQuery As String) As Boolean
        Try
            ' The name sits inside brackets that are themselves inside an N'...' literal, so both
            ' escapes apply, brackets first.
            Dim strQueryChecker As String = "if exists (select * from dbo.sysobjects where id = object_id(N'[dbo].[" & SqlText(SqlBracketName(ViewName)) & "]') and OBJECTPROPERTY(id, N'IsView') = 1)" & vbNewLine
            strQueryChecker &= "SELECT 1 AS RESPUESTA;" & vbNewLine
            strQueryChecker &= "Else" & vbNewLine
            strQueryChecker &= "SELECT 0 AS RESPUESTA;"
            ' The check and the CREATE or ALTER always use the system connection string, whichever
            ' database the caller is working in.
            Dim Response As String = ExecuteScalar(strQueryChecker, [GLOBAL].CONFIG.SystemConnectionString)
            Dim strSQLView As String
            Dim strCreate As String
            Dim intExec As Integer
            Dim exist As Boolean
            If Response IsNot Nothing AndAlso Response = "1" Then
                strCreate = "ALTER VIEW [dbo].[" & SqlBracketName(ViewName) & "] AS"
                exist = True
            Else
                strCreate = "CREATE VIEW [dbo].[" & SqlBracketName(ViewName) & "] AS"
                exist = False
            End If

            ' ViewQuery must be a single SELECT, because it is placed inside parentheses. For
            ' example, "v" and "select 1 as a" give "CREATE VIEW [dbo].[v] AS (select 1 as a)".
            strSQLView = String.Format("{0} ({1})", strCreate, ViewQuery)
            intExec = ExecuteNonQuery(strSQLView, [GLOBAL].CONFIG.SystemConnectionString)
            Return True
        Catch ex As Exception
            ' Errors are shown to the user instead of thrown, and the function then returns False.
            MessageBox.Show("Error en la función CreateView(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Eliminar una Vista de la base de datos
    ''' </summary>
    ''' <param name="ViewName">Nombre de la Vista a Eliminar</param>
    ''' <returns></returns>
    Public Shared Function DropView(ByVal ViewName As String) As Boolean
        Dim strSQLView As String = ""
        Try
            Dim strQueryChecker As String = "if exists (select * from dbo.sysobjects where id = object_id(N'[dbo].[" & SqlText(SqlBracketName(ViewName)) & "]') and OBJECTPROPERTY(id, N'IsView') = 1)" & vbNewLine
            strQueryChecker &= "SELECT 1 AS RESPUESTA;" & vbNewLine
            strQueryChecker &= "Else" & vbNewLine
            strQueryChecker &= "SELECT 0 AS RESPUESTA;"
            Dim Response As String = ExecuteScalar(strQueryChecker, [GLOBAL].CONFIG.SystemConnectionString)
            Dim intExec As Integer
            Dim exist As Boolean
            If Response IsNot Nothing AndAlso Response = "1" Then
                strSQLView = "Drop VIEW [dbo].[" & SqlBracketName(ViewName) & "]"
                exist = True
            Else
                exist = False
            End If

            If exist Then
                intExec = ExecuteNonQuery(strSQLView, [GLOBAL].CONFIG.SystemConnectionString)
                Return True
            End If
        Catch ex As Exception
            ' DropView returns True only when the view existed and was dropped. It returns False
            ' when the view was absent or an error was shown.
            MessageBox.Show("Error en la función DropView(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Eliminar un Procedimiento Almacenado de la base de datos
    ''' </summary>
    ''' <param name="ProcedureName">Nombre del Procedimiento Almacenado a Eliminar</param>
    ''' <returns></returns>
    Public Shared Function DropProcedure(ByVal ProcedureName As String) As Boolean
        Dim strSQLProcedure As String
        ' When the object is absent this does nothing. Failures propagate, unlike DropView, and
        ' True is returned otherwise.
        strSQLProcedure = String.Format("IF OBJECT_ID('dbo.{0}') IS NOT NULL DROP PROCEDURE [{1}];", SqlText(ProcedureName), SqlBracketName(ProcedureName))
        ExecuteNonQuery(strSQLProcedure, [GLOBAL].CONFIG.SystemConnectionString)
        Return True
    End Function
    ''' <summary>
    ''' Eliminar una Función de la base de datos
    ''' </summary>
    ''' <param name="FunctionName">Nombre de la Función a Eliminar</param>
    ''' <returns></returns>
    Public Shared Function DropFunction(ByVal FunctionName As String) As Boolean
        Dim strFunctionDrop As String
        strFunctionDrop = String.Format("IF OBJECT_ID ('dbo.{0}') IS NOT NULL DROP FUNCTION [{1}];", SqlText(FunctionName), SqlBracketName(FunctionName))
        ExecuteNonQuery(strFunctionDrop, [GLOBAL].CONFIG.SystemConnectionString)
        Return True
    End Function
    ''' <summary>
    ''' Eliminar una tabla de la base de datos especificada
    ''' </summary>
    ''' <param name="TableName">Nombre de la tabla a eliminar</param>
    ''' <param name="ConnectionString">Indicar el objeto de conexion a utilizar en la eliminación de la tabla.(UNIESTUDER,UNIDOC,PASSWORD)</param>
    ''' <returns></returns>
    Public Shared Function DropTable(ByVal TableName As String, ByVal ConnectionString As String) As Boolean
        Dim sb As New StringBuilder
        ' The IF covers only the next statement, so the drop is skipped when no table of that name
        ' exists in any schema.
        sb.AppendLine(String.Format("if exists(select table_name from information_schema.tables where table_name = '{0}')", SqlText(TableName)))
        sb.AppendLine(String.Format("drop table [{0}]", SqlBracketName(TableName)))
        ExecuteNonQuery(sb.ToString, ConnectionString)
        Return True
    End Function
    ''' <summary>
    ''' Seleccionar todos los datos de una Vista
    ''' </summary>
    ''' <param name="ViewName">Nombre de la Vista a consultar en la base de datos</param>
    ''' <returns></returns>
    Public Shared Function SelectView(ByVal ViewName As String) As DataTable
        Dim strSQLView As String = ""
        Dim vista As DataTable = Nothing
        Dim exist As Boolean
        Try
            Dim strQueryChecker As String = "if exists (select * from dbo.sysobjects where id = object_id(N'[dbo].[" & SqlText(SqlBracketName(ViewName)) & "]') and OBJECTPROPERTY(id, N'IsView') = 1)" & vbNewLine
            strQueryChecker &= "SELECT 1 AS RESPUESTA;" & vbNewLine
            strQueryChecker &= "Else" & vbNewLine
            strQueryChecker &= "SELECT 0 AS RESPUESTA;"
            Dim Response As String = ExecuteScalar(strQueryChecker, [GLOBAL].CONFIG.SystemConnectionString)
            If Response IsNot Nothing AndAlso Response = "1" Then
                strSQLView = "Select * From [dbo].[" & SqlBracketName(ViewName) & "]"
                exist = True
            Else
                strSQLView = False
            End If

            If exist Then
                vista = ExecuteDatatable(strSQLView, [GLOBAL].CONFIG.SystemConnectionString)
            End If

            Return vista
        Catch ex As Exception
            ' After a shown error, SelectView returns Nothing. It also returns Nothing when the
            ' view does not exist.
            MessageBox.Show("Error en la función SelectView(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Devuelve el nombre del archivo LOG correspondiente a este ConnectionString.
    ''' </summary>
    ''' <param name="ConnectionString">Cadena de conexión de la cual debemos obtener el nombre del log.</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Shared Function GetLogName(ByVal ConnectionString As String) As String
        Try
            Dim sqlQuery As String = "select [name] from sys.database_files where type = 1"
            ' With no log file row, ExecuteScalar gives Nothing and ToString throws. With several
            ' log files, the first returned row is used.
            Return ExecuteScalar(sqlQuery, ConnectionString).ToString
        Catch ex As Exception
            Dim msg As String = String.Format("SqlHelper.GetLogName: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Joins SQL login values as "server=...;uid=...;pwd=...;database=...", leaving database out
    ''' when it is Nothing. A value that holds ';', '=' or quotes is quoted, so it arrives whole.
    ''' </summary>
    Friend Shared Function SqlLoginConnectionString(ByVal Server As String, ByVal UserName As String, ByVal Password As String, Optional ByVal DataBase As String = Nothing) As String
        Dim builder As New System.Data.Common.DbConnectionStringBuilder()
        builder("server") = Server
        builder("uid") = UserName
        builder("pwd") = Password
        If DataBase IsNot Nothing Then builder("database") = DataBase
        Return builder.ConnectionString
    End Function

    Public Shared Function BuildSQLConnectionString(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As String
        Try
            Dim cn As New StringBuilder
            ' In Visual Basic, Nothing compares equal to "", so a missing user or password also
            ' selects Windows authentication. For example, ("srv","u","p","Db") gives
            ' "server=srv;uid=u;pwd=p;database=Db", while ("srv","","","Db") gives
            ' "server=srv;database=Db;Integrated Security=SSPI".
            If Server <> "" AndAlso User <> "" AndAlso Password <> "" Then
                cn.Append(SqlLoginConnectionString(Server, User, Password, Database))
            Else
                cn.AppendFormat("server={0};", Server)
                cn.AppendFormat("database={0};", Database)
                cn.AppendFormat("Integrated Security=SSPI")
            End If
            Return cn.ToString
        Catch ex As Exception
            Dim msg As String = String.Format("SqlHelper.BuildSQLConnectionString: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Shared Function ShrinkLogFile(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As Boolean
        Try
            Dim ConnectionString As String = BuildSQLConnectionString(Server, User, Password, Database)
            If Not String.IsNullOrEmpty(ConnectionString) Then
                Dim LogName As String = GetLogName(ConnectionString)
                If Not String.IsNullOrEmpty(LogName) Then
                    Dim Query = New StringBuilder
                    Query.AppendLine(String.Format("ALTER DATABASE [{0}]", SqlBracketName(Database)))
                    ' The order matters. The log is switched to SIMPLE recovery first so the
                    ' shrink can release its space. It is then set back to FULL, which leaves the
                    ' log backup chain broken until the next full or differential backup.
                    Query.AppendLine("SET RECOVERY SIMPLE;")
                    ' If the shrink or the final ALTER throws, the database stays in SIMPLE
                    ' recovery. Nothing here restores the earlier model.
                    ExecuteNonQuery(Query.ToString, ConnectionString)

                    Query = New StringBuilder
                    Query.AppendLine(String.Format("DBCC SHRINKFILE ([{0}], 1); ", SqlBracketName(LogName)))
                    ' The shrink target of 1 is in megabytes. It gets up to 999 seconds to run.
                    ExecuteNonQuery(Query.ToString, ConnectionString, 999)

                    Query = New StringBuilder
                    Query.AppendLine(String.Format("ALTER DATABASE [{0}] ", SqlBracketName(Database)))
                    Query.AppendLine("SET RECOVERY FULL;")
                    ' This always ends in FULL, whatever recovery model the database had before
                    ' the call.
                    ExecuteNonQuery(Query.ToString, ConnectionString)
                    Return True
                Else
                    Throw New Exception("No obtuve el nombre del archivo log de esta base de datos.")
                End If
            Else
                Throw New Exception("No pude obtener el string de conexion para la base de datos.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("SqlHelper.BuildSQLConnectionString: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Shared Function CreateDatabase(ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal Database As String) As Boolean
        Try
            ' CREATE DATABASE is run from Master, since the new database does not exist yet.
            Dim strConn As String = BuildSQLConnectionString(Server, UserName, Password, "Master")
            Dim strQuery As String = String.Format("create database [{0}]", SqlBracketName(Database))
            ExecuteNonQuery(strQuery, strConn)
            Return True
        Catch ex As Exception
            Dim msg As String = String.Format("SqlHelper.CreateDatabase: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Shared Function DropDatabase(ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal Database As String) As Boolean
        Try
            ' No database is named, so this runs in the login's default database.
            Dim strConn As String = SqlLoginConnectionString(Server, UserName, Password)
            ' SINGLE_USER WITH ROLLBACK IMMEDIATE rolls back and disconnects other sessions, so
            ' the DROP in the same batch is not blocked by them.
            Dim strQuery As String = String.Format("ALTER DATABASE [{0}] SET SINGLE_USER WITH ROLLBACK IMMEDIATE;", SqlBracketName(Database))
            strQuery = String.Format("{0}DROP DATABASE [{1}];", strQuery, SqlBracketName(Database))
            Dim intResult As Integer = ExecuteNonQuery(strQuery, strConn)
            Return True
        Catch ex As Exception
            Dim msg As String = String.Format("SqlHelper.DropDatabase: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Shared Function StoreProcedureExists(ByVal SPName As String) As Boolean
        Try
            ' OBJECT_ID matches any object named dbo.<SPName>, not only procedures, so a table or
            ' view with that name also returns True.
            Dim strQuery As String = String.Format("IF OBJECT_ID('dbo.{0}') IS NOT NULL SELECT 1 AS REPONSE ELSE SELECT 0 AS RESPONSE;", SqlText(SPName))
            Dim intResponse As Integer = ExecuteScalar(strQuery, [GLOBAL].CONFIG.SystemConnectionString)
            Return intResponse = 1
        Catch ex As Exception
            Dim msg As String = String.Format("SqlHelper.StoreProcedureExists: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Shared Function ChechForUniqueColumn(ByVal TableName As String, ByVal ColumnName As String, ByVal ConnectionString As String) As Boolean
        If (Not String.IsNullOrEmpty(TableName)) AndAlso (Not String.IsNullOrEmpty(ColumnName)) AndAlso ConnectionString IsNot Nothing AndAlso ConnectionString.Trim <> "" Then
            'Primer Escenario, La Tabla Tiene la Columna num_doc
            Dim ColumnRef As String = "[" & SqlBracketName(ColumnName) & "]"
            Dim TableRef As String = "[" & SqlBracketName(TableName) & "]"
            Dim strQuery As String = "if exists(select column_name from information_schema.columns where table_name = '" & SqlText(TableName) & "' and column_name = 'num_doc') select 1 else select 0"
            ' When the table has a num_doc column, only rows with num_doc > 0 are checked for
            ' repeats.
            If ExecuteScalar(strQuery, ConnectionString) = 1 Then
                strQuery = "   if exists(select " & ColumnRef & " from " & TableRef & " where num_doc > 0 GROUP BY " & ColumnRef & " HAVING(COUNT(" & ColumnRef & ") > 1)) select 1 else select 0"
            Else
                ' COUNT of the column skips NULLs, so several NULL rows never count as a repeat. For
                ' example, values 5, 5, 7 give a group of 5 with a count of 2, so this selects 1 and
                ' the function returns False.
                strQuery = "   if exists(select " & ColumnRef & " from " & TableRef & " GROUP BY " & ColumnRef & " HAVING(COUNT(" & ColumnRef & ") > 1)) select 1 else select 0"
            End If
            Dim Result As Integer = ExecuteScalar(strQuery, ConnectionString)
            ' True means no value repeats; 1 from the query means at least one value repeats.
            If Result = 0 Then
                Return True
            Else
                Return False
            End If
        Else
            Throw New Exception("ChechForUniqueColumn: No recibí lo parámetros correctamente.")
        End If
    End Function

    Public Shared Function InfoBackUpToRestore(ByVal BakFile As String, ByVal ConnectionString As String) As DataTable
        ' RESTORE runs on the server, so BakFile is a path on the SQL Server machine, not the
        ' client's.
        Dim query As String = "RESTORE FILELISTONLY FROM DISK = '" & SqlText(BakFile) & "'"
        Return ExecuteDatatable(query, ConnectionString)
    End Function

    Public Shared Function RestoreDatabase(ByVal NewDataBaseName As String, ByVal BakFile As String, ByVal RestorePath As String, ByVal dtBackUpInfo As DataTable, ByVal ConnectionString As String) As Boolean
        ' This relies on row 0 of the RESTORE FILELISTONLY result being the data file and row 1
        ' the log file. A backup with more files only has these two moved. One with fewer rows
        ' throws here.
        Dim NewDBFile As String = dtBackUpInfo.Rows(0)("LogicalName").ToString.Trim
        Dim NewDBLogFile As String = dtBackUpInfo.Rows(1)("LogicalName").ToString.Trim

        RestorePath = Funciones.mod_path_(RestorePath)
        ' Files are placed at RestorePath plus the new name, with ".MDF" and "_log.LDF" appended.
        ' The path returned by mod_path_ is joined directly, so it must end with a separator. For
        ' example, "D:\Data\" and "Ventas" give "D:\Data\Ventas.MDF" and "D:\Data\Ventas_log.LDF".
        Dim query As String = "RESTORE DATABASE [" & SqlBracketName(NewDataBaseName) & "] FROM DISK = '" & SqlText(BakFile) & "' With MOVE '" & SqlText(NewDBFile) & "' TO '" & SqlText(RestorePath & NewDataBaseName) & ".MDF', MOVE '" & SqlText(NewDBLogFile) & "' TO '" & SqlText(RestorePath & NewDataBaseName) & "_log.LDF'"

        ExecuteNonQuery(query, ConnectionString, 999)
        Return True
    End Function
    Public Shared Function BackupDatabase(ByVal Database As String, ByVal BackupFileFullName As String, ByVal ConnectionString As String) As Boolean
        Dim query As String = String.Format("BACKUP DATABASE [{0}] TO DISK='{1}'", SqlBracketName(Database), SqlText(BackupFileFullName))
        ' Passing 0 means no time limit when this helper opens its own connection. On a shared
        ' connection it means the 30-second SqlCommand default.
        ExecuteNonQuery(query, ConnectionString, 0)
        Return True
    End Function
    Public Shared Function GetSQLDataDirectory(ByVal MasterConnectionString As String) As String
        Dim SqlDataDirectory As String = ""
        Dim strSQLDb As String = "SELECT name, physical_name AS current_file_location FROM sys.master_files"
        Dim dtResult As DataTable = ExecuteDatatable(strSQLDb, MasterConnectionString)
        If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
            ' The rows have no ORDER BY, so the directory comes from whichever file SQL Server
            ' lists first. No rows give an empty string.
            Dim Path As String = dtResult.Rows(0)("current_file_location").ToString.Trim
            Dim fInfo As FileInfo = New FileInfo(Path)
            SqlDataDirectory = fInfo.DirectoryName
        End If
        Return SqlDataDirectory
    End Function
    Public Shared Function GetSelectStatement(ByVal Fields As List(Of String), ByVal TableName As String, ByVal FilterString As String) As String
        Dim strSelect As String = Nothing
        If Not String.IsNullOrEmpty(TableName) Then

            Dim strFields As String = ""
            If (Fields IsNot Nothing) AndAlso Fields.Count > 0 Then
                For Each CF As String In Fields
                    If CF IsNot Nothing AndAlso CF.Trim <> "" Then
                        strFields &= IIf(Not strFields.Trim = "", ", " & CF, CF)
                    End If
                Next
            Else
                ' A Nothing or empty field list selects every column.
                strFields = "*"
            End If

            If Not String.IsNullOrEmpty(strFields) Then
                ' Blank field names are skipped, and TableName and FilterString are inserted as
                ' given, without brackets. For example, {"Id", "", "Name"}, "T", "Id>3" gives
                ' "select Id, Name from T where Id>3". If every field is blank, the result is
                ' Nothing.
                strSelect = String.Format("select {0} from {1}{2}", strFields, TableName, IIf(FilterString IsNot Nothing AndAlso FilterString.Trim <> "", " where " & FilterString, ""))
            End If
        End If
        Return strSelect
    End Function
    Public Shared Function GetAllDataBsesFrominstance() As List(Of String)
        Try
            Dim strSelect As String = "SELECT NAME FROM SYS.DATABASES"
            Dim dtResult As DataTable = ExecuteDatatable(strSelect, [GLOBAL].CONFIG.SystemConnectionString)
            If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                Dim lstDb As List(Of String) = New List(Of String)
                For Each dr As DataRow In dtResult.Rows
                    lstDb.Add(dr(0).ToString)
                Next
                ' An instance with no databases listed gives Nothing, not an empty list.
                Return lstDb
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function
    Public Shared Function GetDBFieldLength(ByVal Tablename As String, ByVal FieldName As String, ByVal ConnectionString As String) As Double
        Dim res As Double
        Dim strChk As String = String.Format("select character_maximum_length from information_schema.columns where table_name = '{0}' and column_name = '{1}';", SqlText(Tablename), SqlText(FieldName))
        Dim ln As Object = ExecuteScalar(strChk, ConnectionString)
        ' The result is 0 when the column is not found or has no character length. Types declared
        ' as (max) report -1.
        If ln IsNot Nothing AndAlso IsNumeric(ln) Then
            res = CDbl(ln)
        End If
        Return res
    End Function
    Public Shared Function ResizeCharacterDBField(ByVal Tablename As String, ByVal FieldName As String, ByVal CharacterLength As Integer, ByVal ConnectionString As String) As Boolean
        ' The column always becomes nvarchar of the given length, whatever character type it had
        ' before.
        Dim strChk As String = String.Format("if exists(select character_maximum_length from information_schema.columns where character_maximum_length <> {0}) alter table [{1}] alter column [{2}] nvarchar({0});", CharacterLength, SqlBracketName(Tablename), SqlBracketName(FieldName))
        If GetDBFieldLength(Tablename, FieldName, ConnectionString) <> CharacterLength Then ExecuteNonQuery(strChk, ConnectionString)
        Return True
    End Function
    ''' <summary>
    ''' Method for testing of Machine is Available
    ''' </summary>
    ''' <param name="Server">IP Address or Network Name of remoted Computer</param>
    ''' <param name="Timeout">Time in Seconds for let the responder exit.</param>
    ''' <returns>
    ''' True= Machine is available, False= Machine isn't avaiable 
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function IsHostAvailable(ByVal Server As String, Optional ByVal Timeout As Integer = 5) As Boolean
        Try
            If IsHostValid(Server) Then
                ' Only the part before "\" is pinged. For example, "srv\INST" pings "srv", since
                ' an instance name is not a host.
                Dim arNom() As String = Server.Split(CChar("\"))
                Using pngSender As Ping = New Ping()
                    ' The timeout is given in seconds; for example, 5 becomes 5000 ms.
                    Dim timeoutMilisec As Integer = Timeout * 1000
                    Dim resPing As PingReply = pngSender.Send(arNom(0).ToString(), timeoutMilisec)
                    If resPing Is Nothing Then
                        Throw New Exception("No se pudo conectar al servidor")
                    ElseIf resPing.Status <> IPStatus.Success Then
                        ' A host that blocks ping ends here and reports False even if SQL Server
                        ' on it can be reached.
                        Throw New Exception("Error")
                    End If
                End Using
            Else
                ' Names that cannot be resolved fall back to opening the Pass connection string,
                ' which answers False on failure.
                Return VerifyDatabaseConnection([GLOBAL].CONFIG.PassConnectionString)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Verify is passed string is a valid host name or IP to resolve by Ping procedure
    ''' </summary>
    ''' <param name="Host">String to parse and validate</param>
    ''' <returns>True= Found the string, False= Unknown String</returns>
    ''' <remarks></remarks>
    Private Shared Function IsHostValid(ByVal Host As String) As Boolean
        Try
            Dim arNom() As String = Host.Split(CChar("\"))
            ' These local names are accepted without a DNS lookup.
            If (arNom(0).ToString() = "(local)" OrElse arNom(0).ToString() = "local") Or
                arNom(0).ToString() = "localhost" Then
                Host = "localhost"
                Return True
            End If
            Dim addr As IPAddress = Nothing
            Dim result As Boolean
            result = IPAddress.TryParse(arNom(0).ToString(), addr)
            If result Then
                'it was a valid address
                Return True
            End If
            ' A failed DNS lookup throws, and the Catch turns that into False.
            Dim hosts() As System.Net.IPAddress = System.Net.Dns.GetHostAddresses(arNom(0).ToString())
            If (Not (hosts Is Nothing)) AndAlso (hosts.Length > 0) Then
                'this host exists
                Host = hosts(0).ToString()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Verificar la Fecha del Último Backup Exitoso para la Base de Datos Indicada.
    ''' </summary>
    ''' <param name="dbName">Nombre de la Base de Datos</param>
    ''' <returns></returns>
    Public Shared Function VerifyLastBackup(dbName As String) As DateTime
        Try
            ' Rows are ranked per database and per backup type. A database with full and log
            ' backups yields several rows, and ExecuteScalar takes whichever comes first.
            Dim strQuery As String = String.Format("WITH CTE_Backup AS 
                                    (SELECT  database_name,backup_start_date, Row_Number() OVER(PARTITION BY database_name,BS.type ORDER BY backup_start_date DESC) AS RowNum
                                    FROM msdb..backupset BS
                                    JOIN msdb.dbo.backupmediafamily BMF
                                    ON BS.media_set_id=BMF.media_set_id)

                                    SELECT backup_start_date AS last_backup_time
                                    FROM sys.databases D
                                    LEFT JOIN CTE_Backup CTE ON D.name = CTE.database_name AND RowNum = 1
                                    WHERE D.name = '{0}'", SqlText(dbName))

            Dim Result As Object = ExecuteScalar(strQuery, [GLOBAL].CONFIG.SystemConnectionString)
            ' No backup gives DBNull from the LEFT JOIN. Nothing as a DateTime is
            ' DateTime.MinValue, which is also returned on any error and when the database name is
            ' not found.
            If Result Is DBNull.Value Then Return Nothing
            Return Convert.ToDateTime(Result)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Prepara un texto para colocarlo dentro de un literal SQL entre comillas simples.
    ''' </summary>
    ''' <param name="Value">Texto a preparar.</param>
    ''' <returns>String</returns>
    Private Shared Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        ' Doubles single quotes for use inside a '...' literal only. For example, "it's" becomes
        ' "it''s", and Nothing becomes "".
        Return Value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Prepara un nombre para colocarlo entre corchetes en una instrucción SQL.
    ''' </summary>
    ''' <param name="Value">Nombre a preparar.</param>
    ''' <returns>String</returns>
    Private Shared Function SqlBracketName(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        ' Doubles closing brackets for use inside [...] only. For example, "a]b" becomes "a]]b".
        Return Value.Replace("]", "]]")
    End Function

 End Class
End Namespace
