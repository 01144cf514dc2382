' Copies a whole SQL Server database, schema and data, from one server to another using SQL Server
' Management Objects. CopyDatabase connects to the source with SQL login credentials and has
' SqlHelper create the target database on the destination server. It then runs a Transfer set to
' copy every object, schema and row into that database.
Imports Microsoft.SqlServer.Management
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common

Namespace DataAccess

    Public Class CLS_SMO
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Throws when either connection info is Nothing. Failures while connecting, creating or
        ''' transferring propagate as exceptions, so True is returned only after TransferData has
        ''' finished.
        ''' </summary>
        Public Function CopyDatabase(ByVal SourceConnectionInfo As EntityObjects.CLS_SQLConnectionInfo, ByVal TargetConnectionInfo As EntityObjects.CLS_SQLConnectionInfo) As Boolean
            If SourceConnectionInfo Is Nothing Then Throw New Exception("No ha especificado los datos de conexión de origen.")
            If TargetConnectionInfo Is Nothing Then Throw New Exception("No ha especificado los datos de conexión de destino.")

            Dim sourceServer As New Server(New ServerConnection(SourceConnectionInfo.Server,
                                                                SourceConnectionInfo.UserName,
                                                                SourceConnectionInfo.Password))

            Dim sourceDatabase As Database = sourceServer.Databases(SourceConnectionInfo.Database)
            ' The target database is created before the Transfer is built, and the Transfer then
            ' writes into it through DestinationDatabase.
            SqlHelper.CreateDatabase(TargetConnectionInfo.Server, TargetConnectionInfo.UserName, TargetConnectionInfo.Password, TargetConnectionInfo.Database)

            Dim transferDatabaseSchemaAndData As New Transfer(sourceDatabase)
            With transferDatabaseSchemaAndData
                ' WithDependencies brings along the objects that copied objects depend on, and
                ' ContinueScriptingOnError lets the transfer go on past objects that fail to
                ' script.
                .CopyAllObjects = True : .Options.WithDependencies = True : .Options.ContinueScriptingOnError = True
                .CopyAllObjects = True : .CopyData = True : .CopyAllSchemas = True
                .DestinationServer = TargetConnectionInfo.Server : .DestinationDatabase = TargetConnectionInfo.Database : .DestinationLogin = TargetConnectionInfo.UserName : .DestinationPassword = TargetConnectionInfo.Password
                .CopySchema = True
                .TransferData()
            End With

            Return True

        End Function

    End Class

End Namespace
