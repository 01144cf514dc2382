// Stand-in for the Microsoft Jet OLE DB provider ("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=<file>") as
// LORVAVEX.EVRERA's CLS_OLEDB_DATA and OledbHelper use it: OleDbConnection, OleDbCommand, OleDbDataAdapter and
// OleDbCommandBuilder with the members they call. Mono's System.Data.OleDb throws NotImplementedException and no
// engine here writes Jet files (mdbtools only reads them), so the database file named by Data Source is a SQLite
// database (Mono.Data.Sqlite, part of mono-complete): Jet's [bracketed] names and ? parameters work the same; an
// empty file is an empty database; a missing file fails to open, as with Jet.
// The classes are declared in the namespace of those two files (LORVAVEX.EVRERA.DataAccess), whose own names are
// found before the ones they import from System.Data.OleDb.
using System;
using System.Data;
using System.Data.Common;
using System.IO;
using Mono.Data.Sqlite;

namespace LORVAVEX.EVRERA.DataAccess
{
    public sealed class OleDbConnection : IDisposable
    {
        internal readonly SqliteConnection Inner = new SqliteConnection();
        private string _connectionString;

        public OleDbConnection() { }
        public OleDbConnection(string connectionString) { ConnectionString = connectionString; }

        /// <summary>Only Jet/ACE providers; Data Source becomes the SQLite file.</summary>
        public string ConnectionString
        {
            get => _connectionString;
            set
            {
                var b = new DbConnectionStringBuilder { ConnectionString = value };
                string provider = b.TryGetValue("Provider", out object p) ? Convert.ToString(p) : "";
                if (provider.IndexOf("Jet.OLEDB", StringComparison.OrdinalIgnoreCase) < 0 && provider.IndexOf("ACE.OLEDB", StringComparison.OrdinalIgnoreCase) < 0)
                    throw new ArgumentException($"Jet OLE DB stand-in: provider '{provider}' is not supported.");
                string file = b.TryGetValue("Data Source", out object d) ? Convert.ToString(d) : "";
                Inner.ConnectionString = new SqliteConnectionStringBuilder { DataSource = file, FailIfMissing = true }.ConnectionString;
                _connectionString = value;
            }
        }

        public ConnectionState State => Inner.State;
        public string DataSource => Inner.DataSource;

        public void Open()
        {
            string file = new SqliteConnectionStringBuilder(Inner.ConnectionString).DataSource;
            if (!File.Exists(file)) throw new FileNotFoundException($"Could not find file '{file}'.", file);
            Inner.Open();
        }

        public void Close() => Inner.Close();
        public void Dispose() => Inner.Dispose();
    }

    public sealed class OleDbCommand : IDisposable
    {
        internal readonly SqliteCommand Inner;
        private OleDbConnection _connection;

        public OleDbCommand() : this(new SqliteCommand()) { }
        public OleDbCommand(string cmdText, OleDbConnection connection) : this(new SqliteCommand(cmdText)) { Connection = connection; }
        internal OleDbCommand(SqliteCommand inner) { Inner = inner; }

        public OleDbConnection Connection
        {
            get => _connection;
            set { _connection = value; Inner.Connection = value?.Inner; }
        }

        public string CommandText { get => Inner.CommandText; set => Inner.CommandText = value; }
        public int ExecuteNonQuery() => Inner.ExecuteNonQuery();
        public object ExecuteScalar() => Inner.ExecuteScalar();
        public void Dispose() => Inner.Dispose();
    }

    public sealed class OleDbDataAdapter : IDisposable
    {
        internal readonly SqliteDataAdapter Inner;
        private OleDbCommand _select, _insert, _update, _delete;

        public OleDbDataAdapter(string selectCommandText, OleDbConnection selectConnection)
        {
            Inner = new SqliteDataAdapter();
            SelectCommand = new OleDbCommand(selectCommandText, selectConnection);
        }

        public OleDbCommand SelectCommand { get => _select; set { _select = value; Inner.SelectCommand = value?.Inner; } }
        public OleDbCommand InsertCommand { get => _insert; set { _insert = value; Inner.InsertCommand = value?.Inner; } }
        public OleDbCommand UpdateCommand { get => _update; set { _update = value; Inner.UpdateCommand = value?.Inner; } }
        public OleDbCommand DeleteCommand { get => _delete; set { _delete = value; Inner.DeleteCommand = value?.Inner; } }

        public int Fill(DataTable dataTable) => Inner.Fill(dataTable);
        public int Fill(DataSet dataSet) => Inner.Fill(dataSet);
        public int Update(DataTable dataTable) => Inner.Update(dataTable);
        public void Dispose() => Inner.Dispose();
    }

    /// <summary>Commands generated from the adapter's single-table select with a key column.</summary>
    public sealed class OleDbCommandBuilder
    {
        private readonly SqliteCommandBuilder _inner;
        private readonly OleDbDataAdapter _adapter;

        public OleDbCommandBuilder(OleDbDataAdapter adapter) { _adapter = adapter; _inner = new SqliteCommandBuilder(adapter.Inner); }

        public OleDbCommand GetInsertCommand() => Wrap(_inner.GetInsertCommand());
        public OleDbCommand GetUpdateCommand() => Wrap(_inner.GetUpdateCommand());
        public OleDbCommand GetDeleteCommand() => Wrap(_inner.GetDeleteCommand());

        private OleDbCommand Wrap(SqliteCommand c) => new OleDbCommand(c) { Connection = _adapter.SelectCommand.Connection };
    }
}
