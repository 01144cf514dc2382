// Stand-in for SQL Server Management Objects (SMO) as LORVAVEX.EVRERA's CLS_SMO uses them: ServerConnection,
// Server.Databases(name), and Transfer with the options it sets and TransferData. The served SMO packages run on
// Microsoft.Data.SqlClient, whose .NET Framework build calls into kernel32 and ends the process under Mono; this one
// copies through the framework's System.Data.SqlClient. TransferData creates the source database's tables in the
// destination database (columns from INFORMATION_SCHEMA.COLUMNS, identity and primary key from the source's key
// information), copies their rows, then creates its views and procedures from their text in sys.sql_modules, in the
// order they were made. A server that gives no such text (the SQL Server stand-in of stubs/SqlServer) has its views
// and procedures left out under ContinueScriptingOnError, which also lets the copy go on past an object that cannot
// be created; the reason is written to standard error.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using Microsoft.SqlServer.Management.Common;

namespace Microsoft.SqlServer.Management.Common
{
    public class ServerConnection
    {
        internal readonly string ServerInstance, Login, Password;

        public ServerConnection(string serverInstance, string userName, string password)
        {
            ServerInstance = serverInstance; Login = userName; Password = password;
        }

        internal static SqlConnection Open(string server, string login, string password, string database)
        {
            var c = new SqlConnection(new SqlConnectionStringBuilder { DataSource = server, UserID = login, Password = password, InitialCatalog = database }.ConnectionString);
            c.Open();
            return c;
        }
    }
}

namespace Microsoft.SqlServer.Management.Smo
{
    public class Server
    {
        internal readonly ServerConnection Connection;

        public Server(ServerConnection connection)
        {
            Connection = connection;
            Databases = new DatabaseCollection(this);
        }

        public DatabaseCollection Databases { get; }
    }

    public class DatabaseCollection
    {
        private readonly Server _server;

        internal DatabaseCollection(Server server) { _server = server; }

        /// <summary>The database of that name on the server, or null when there is none.</summary>
        public Database this[string name]
        {
            get
            {
                var c = _server.Connection;
                using (var cn = ServerConnection.Open(c.ServerInstance, c.Login, c.Password, "master"))
                using (var cmd = new SqlCommand("SELECT name FROM sys.databases WHERE name = @name", cn))
                {
                    cmd.Parameters.AddWithValue("@name", name);
                    return cmd.ExecuteScalar() is string found ? new Database(_server, found) : null;
                }
            }
        }
    }

    public class Database
    {
        internal readonly Server Parent;
        internal readonly string Name;

        internal Database(Server parent, string name) { Parent = parent; Name = name; }
    }

    public class ScriptingOptions
    {
        /// <summary>Objects are always made after those they use: tables first, then views and procedures in the order they were made.</summary>
        public bool WithDependencies { get; set; }
        /// <summary>An object that cannot be read or created is left out (the reason goes to standard error) instead of ending the transfer.</summary>
        public bool ContinueScriptingOnError { get; set; }
    }

    public class Transfer
    {
        private readonly Database _database;

        public Transfer(Database database)
        {
            _database = database ?? throw new ArgumentNullException(nameof(database));
        }

        public ScriptingOptions Options { get; } = new ScriptingOptions();
        /// <summary>Every table, view and procedure of the source database (otherwise nothing is copied).</summary>
        public bool CopyAllObjects { get; set; }
        /// <summary>The schemas of the copied tables are made in the destination.</summary>
        public bool CopyAllSchemas { get; set; }
        /// <summary>The objects are created in the destination.</summary>
        public bool CopySchema { get; set; }
        /// <summary>The tables' rows are copied.</summary>
        public bool CopyData { get; set; }
        public string DestinationServer { get; set; }
        public string DestinationDatabase { get; set; }
        public string DestinationLogin { get; set; }
        public string DestinationPassword { get; set; }

        public void TransferData()
        {
            var c = _database.Parent.Connection;
            using (var source = ServerConnection.Open(c.ServerInstance, c.Login, c.Password, _database.Name))
            using (var target = ServerConnection.Open(DestinationServer, DestinationLogin, DestinationPassword, DestinationDatabase))
            {
                if (!CopyAllObjects) return;
                var tables = Rows(source, "SELECT TABLE_SCHEMA, TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE' ORDER BY TABLE_NAME");
                if (CopySchema && CopyAllSchemas)
                    foreach (string schema in tables.Select(t => (string)t[0]).Distinct(StringComparer.OrdinalIgnoreCase).Where(s => !s.Equals("dbo", StringComparison.OrdinalIgnoreCase)))
                        Try("schema " + schema, () => Execute(target, "CREATE SCHEMA " + Quote(schema)));
                foreach (var t in tables) CopyTable(source, target, (string)t[0], (string)t[1]);
                if (!CopySchema) return;
                var modules = new List<object[]>();
                Try("views and procedures", () => modules = Rows(source, "SELECT o.name, m.definition FROM sys.sql_modules m JOIN sys.objects o ON o.object_id = m.object_id WHERE o.type IN ('V', 'P') ORDER BY o.object_id"));
                foreach (var m in modules) Try((string)m[0], () => Execute(target, (string)m[1]));
            }
        }

        private void CopyTable(SqlConnection source, SqlConnection target, string schema, string table)
        {
            string name = Quote(schema) + "." + Quote(table);
            var columns = Rows(source, "SELECT COLUMN_NAME, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE, IS_NULLABLE, COLUMN_DEFAULT FROM INFORMATION_SCHEMA.COLUMNS " +
                                       "WHERE TABLE_SCHEMA = @p0 AND TABLE_NAME = @p1 ORDER BY ORDINAL_POSITION", schema, table);
            using (var select = new SqlCommand("SELECT * FROM " + name, source))
            using (var reader = select.ExecuteReader(CommandBehavior.KeyInfo))
            {
                var info = reader.GetSchemaTable().Rows.Cast<DataRow>().ToList();
                var identity = info.Where(r => r["IsAutoIncrement"] is true).Select(r => (string)r["ColumnName"]).ToList();
                var keys = info.Where(r => r["IsKey"] is true).Select(r => Quote((string)r["ColumnName"])).ToList();
                if (CopySchema)
                {
                    var defs = columns.Select(col => Quote((string)col[0]) + " " + TypeOf(col) + (identity.Contains((string)col[0]) ? " IDENTITY(1,1)" : "") +
                                                     ((string)col[5] == "NO" ? " NOT NULL" : " NULL") + (col[6] is string d ? " DEFAULT " + d : "")).ToList();
                    if (keys.Count > 0) defs.Add("PRIMARY KEY (" + string.Join(", ", keys) + ")");
                    if (!Try(name, () => Execute(target, $"CREATE TABLE {name} ({string.Join(", ", defs)})"))) return;
                }
                if (!CopyData) return;
                string[] names = Enumerable.Range(0, reader.FieldCount).Select(i => Quote(reader.GetName(i))).ToArray();
                string insert = $"INSERT INTO {name} ({string.Join(", ", names)}) VALUES ({string.Join(", ", names.Select((n, i) => "@p" + i))})";
                using (var tx = target.BeginTransaction())
                {
                    if (identity.Count > 0) Execute(target, $"SET IDENTITY_INSERT {name} ON", tx);
                    var values = new object[reader.FieldCount];
                    while (reader.Read())
                    {
                        reader.GetValues(values);
                        Execute(target, insert, tx, values);
                    }
                    if (identity.Count > 0) Execute(target, $"SET IDENTITY_INSERT {name} OFF", tx);
                    tx.Commit();
                }
            }
        }

        /// <summary>The column's type as T-SQL declares it, from its INFORMATION_SCHEMA.COLUMNS row.</summary>
        private static string TypeOf(object[] col)
        {
            string type = (string)col[1];
            switch (type.ToLowerInvariant())
            {
                case "char": case "varchar": case "nchar": case "nvarchar": case "binary": case "varbinary":
                    int length = Convert.ToInt32(col[2]);
                    return $"{type}({(length == -1 ? "max" : length.ToString())})";
                case "decimal": case "numeric":
                    return $"{type}({col[3]}, {col[4]})";
                default:
                    return type;
            }
        }

        private bool Try(string what, Action action)
        {
            try
            {
                action();
                return true;
            }
            catch (SqlException e) when (Options.ContinueScriptingOnError)
            {
                Console.Error.WriteLine($"Transfer: {what} left out: {e.Message}");
                return false;
            }
        }

        private static string Quote(string name) => "[" + name.Replace("]", "]]") + "]";

        private static void Execute(SqlConnection cn, string sql, SqlTransaction tx = null, params object[] values)
        {
            using (var cmd = new SqlCommand(sql, cn, tx))
            {
                for (int i = 0; i < values.Length; i++) cmd.Parameters.AddWithValue("@p" + i, values[i]);
                cmd.ExecuteNonQuery();
            }
        }

        private static List<object[]> Rows(SqlConnection cn, string sql, params object[] values)
        {
            var rows = new List<object[]>();
            using (var cmd = new SqlCommand(sql, cn))
            {
                for (int i = 0; i < values.Length; i++) cmd.Parameters.AddWithValue("@p" + i, values[i]);
                using (var r = cmd.ExecuteReader())
                    while (r.Read())
                    {
                        var row = new object[r.FieldCount];
                        r.GetValues(row);
                        rows.Add(row);
                    }
            }
            return rows;
        }
    }
}
