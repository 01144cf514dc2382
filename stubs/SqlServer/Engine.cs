// Stand-in for SQL Server, for tests and local runs: runs the project's T-SQL for real on SQLite, one file
// per catalog (<dataFolder>/<name>.db), with sessions, transactions, catalog views, tiny procedures, backups and restores.
using System.Data;
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

sealed class Column
{
    public string Name, BaseTable, BaseColumn;
    public TdsType Type;
    public bool Nullable = true, Identity, Key, Expression;
}

sealed class ResultSet { public readonly List<Column> Cols = new(); public readonly List<object[]> Rows = new(); }

/// <summary>Where a session sends what it produces (the TDS layer, or nothing for start-up scripts).</summary>
interface ISink
{
    void Result(ResultSet rs);
    void Done(ushort curCmd, long? count);
    void DatabaseChanged(string from, string to);
    void Transaction(byte envType, ulong id); // 8 begin, 9 commit, 10 rollback
}

sealed class NullSink : ISink
{
    public void Result(ResultSet rs) { }
    public void Done(ushort curCmd, long? count) { }
    public void DatabaseChanged(string from, string to) { }
    public void Transaction(byte envType, ulong id) { }
}

/// <summary>The catalogs: one SQLite file per database in the data folder; master always exists.</summary>
sealed class Catalogs
{
    public readonly string Folder;
    readonly object gate = new();
    readonly List<Session> sessions = new();

    public void Add(Session s) { lock (sessions) sessions.Add(s); }
    public void Remove(Session s) { lock (sessions) sessions.Remove(s); }
    List<Session> Using(string db, Session except) { lock (sessions) return sessions.Where(s => s != except && s.Uses(db)).ToList(); }

    /// <summary>ALTER DATABASE .. SET SINGLE_USER WITH ROLLBACK IMMEDIATE: the other sessions using it are disconnected.</summary>
    public void KillUsers(string db, Session except) { foreach (var s in Using(db, except)) { s.Kill?.Invoke(); Remove(s); } }
    public Catalogs(string folder)
    {
        Folder = Path.GetFullPath(folder);
        Directory.CreateDirectory(Folder);
        if (Find("master") == null) Create("master");
        if (Find("msdb") == null)
        {
            Create("msdb"); // the backup history: BACKUP writes it, RESTORE FILELISTONLY reads it
            using var c = Connect(Find("msdb"));
            Exec(c, "CREATE TABLE backupmediafamily (media_set_id INTEGER PRIMARY KEY AUTOINCREMENT, physical_device_name nvarchar(260)); " +
                    "CREATE TABLE backupset (backup_set_id INTEGER PRIMARY KEY AUTOINCREMENT, media_set_id int, database_name nvarchar(128) COLLATE NOCASE, " +
                    "backup_start_date datetime, backup_finish_date datetime, type char(1))");
        }
    }

    static SqliteConnection Connect(string file)
    {
        var c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = file, Pooling = false, DefaultTimeout = 15 }.ToString());
        c.Open();
        return c;
    }

    static object Exec(SqliteConnection c, string sql, params object[] values)
    {
        using var cmd = c.CreateCommand();
        cmd.CommandText = sql;
        for (int i = 0; i < values.Length; i++) cmd.Parameters.AddWithValue("@p" + i, values[i]);
        return cmd.ExecuteScalar();
    }

    public string Find(string name) =>
        Directory.GetFiles(Folder, "*.db").FirstOrDefault(f => string.Equals(Path.GetFileNameWithoutExtension(f), name, StringComparison.OrdinalIgnoreCase));

    public static string NameOf(string file) => Path.GetFileNameWithoutExtension(file);

    /// <summary>Databases in database_id order: master is 1, msdb 4, the others follow by name from 5.</summary>
    public List<(string Name, int Id)> List()
    {
        var others = Directory.GetFiles(Folder, "*.db").Select(NameOf).Where(n => !n.Equals("master", StringComparison.OrdinalIgnoreCase) && !n.Equals("msdb", StringComparison.OrdinalIgnoreCase))
                              .OrderBy(n => n, StringComparer.OrdinalIgnoreCase).ToList();
        // Only master and msdb are listed as system databases (no tempdb or model), and user
        // database ids are handed out by name order each time, so creating or dropping a database
        // renumbers those after it, unlike SQL Server, where an id is fixed when the database is
        // created.
        var l = new List<(string, int)> { ("master", 1), ("msdb", 4) };
        for (int i = 0; i < others.Count; i++) l.Add((others[i], 5 + i));
        return l;
    }

    public void Create(string name)
    {
        if (name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 || name.Trim().Length == 0) throw new SqlError(102, $"Incorrect syntax near '{name}'.");
        lock (gate)
        {
            if (Find(name) != null) throw new SqlError(1801, $"Database '{name}' already exists. Choose a different database name.");
            using var c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = Path.Combine(Folder, name + ".db"), Pooling = false }.ToString());
            c.Open();
            using var cmd = c.CreateCommand();
            cmd.CommandText = "PRAGMA journal_mode=WAL"; // readers are not blocked by a writer's open transaction
            cmd.ExecuteNonQuery();
        }
    }

    public void Drop(string name, Session by)
    {
        if (Using(name, by).Count > 0) throw new SqlError(3702, $"Cannot drop database \"{name}\" because it is currently in use.");
        lock (gate)
        {
            var f = Find(name) ?? throw new SqlError(3701, $"Cannot drop the database '{name}', because it does not exist or you do not have permission.");
            // Only master is refused here; msdb can be dropped, which SQL Server refuses for each
            // system database.
            if (name.Equals("master", StringComparison.OrdinalIgnoreCase)) throw new SqlError(3708, "Cannot drop the database 'master' because it is a system database.");
            string data = new FileInfo(f).LinkTarget ?? f; // a restored database's file, where WITH MOVE put it
            foreach (var x in new[] { f, data, data + "-wal", data + "-shm" }.Distinct()) File.Delete(x);
        }
    }

    /// <summary>A database's files as the file views report them: its SQLite file (the file WITH MOVE named, for a restored
    /// database, which the data folder links to) and the write-ahead log beside it; logical names db and db_log.</summary>
    public List<(int Id, int Type, string Name, string Physical)> Files(string db)
    {
        string f = Find(db) ?? Path.Combine(Folder, db + ".db"), data = new FileInfo(f).LinkTarget ?? f, name = NameOf(f);
        return new() { (1, 0, name, data), (2, 1, name + "_log", data + "-wal") };
    }

    /// <summary>BACKUP DATABASE .. TO DISK: a copy of the database's file at that path (replacing an earlier one there),
    /// and its row in msdb's backup history.</summary>
    public void Backup(string db, string disk)
    {
        var f = Find(db) ?? throw new SqlError(911, $"Database '{db}' does not exist. Make sure that the name is entered correctly.");
        string start = Values.DateText(DateTime.Now);
        disk = Path.GetFullPath(disk);
        try
        {
            // An existing file at the path is replaced, whereas SQL Server by default appends the
            // new backup set to the media already there.
            File.Delete(disk);
            using var c = Connect(f);
            Exec(c, "VACUUM INTO @p0", disk);
        }
        catch (Exception e) when (e is SqliteException or IOException or UnauthorizedAccessException)
        {
            throw new SqlError(3201, $"Cannot open backup device '{disk}'. Operating system error: {e.Message}");
        }
        using var m = Connect(Find("msdb"));
        Exec(m, "INSERT INTO backupmediafamily (physical_device_name) VALUES (@p0); " +
                "INSERT INTO backupset (media_set_id, database_name, backup_start_date, backup_finish_date, type) VALUES (last_insert_rowid(), @p1, @p2, @p3, 'D')",
             disk, NameOf(f), start, Values.DateText(DateTime.Now));
    }

    /// <summary>RESTORE FILELISTONLY: the files of the database last backed up to that file. The backup is a plain SQLite
    /// copy, so which database it holds comes from msdb's backup history.</summary>
    public List<(string Logical, string Physical, string Type)> FileList(string disk)
    {
        disk = Path.GetFullPath(disk);
        if (!File.Exists(disk)) throw new SqlError(3201, $"Cannot open backup device '{disk}'. Operating system error 2(The system cannot find the file specified.).");
        using var m = Connect(Find("msdb"));
        // Both the database name and the file paths come from this catalog, not from the backup
        // file. A copied backup with no history row here gives 3241 however valid it is. The paths
        // are the source database's present files, or the default path in the data folder once it
        // is gone, not those recorded at backup time as SQL Server reports them.
        var db = Exec(m, "SELECT s.database_name FROM backupset s JOIN backupmediafamily f ON f.media_set_id = s.media_set_id " +
                         "WHERE f.physical_device_name = @p0 ORDER BY s.backup_set_id DESC LIMIT 1", disk) as string
                 ?? throw new SqlError(3241, $"The media family on device '{disk}' is incorrectly formed. SQL Server cannot process this media family.");
        return Files(db).Select(x => (x.Name, x.Physical, x.Type == 0 ? "D" : "L")).ToList();
    }

    /// <summary>RESTORE DATABASE .. FROM DISK .. WITH MOVE: the new database is a copy of the backup, at the path the data
    /// file's MOVE names (linked from the data folder as name.db); the log's MOVE is checked, its log stays beside it.</summary>
    public void Restore(string db, string disk, Dictionary<string, string> moves)
    {
        var files = FileList(disk);
        foreach (var k in moves.Keys.Where(k => !files.Any(x => x.Logical.Equals(k, StringComparison.OrdinalIgnoreCase))))
            throw new SqlError(3234, $"Logical file '{k}' is not part of database '{files[0].Logical}'. Use RESTORE FILELISTONLY to list the logical file names.");
        if (db.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 || db.Trim().Length == 0) throw new SqlError(102, $"Incorrect syntax near '{db}'.");
        string link = Path.Combine(Folder, db + ".db"), data = moves.TryGetValue(files[0].Logical, out var to) ? Path.GetFullPath(to) : link;
        lock (gate)
        {
            // WITH REPLACE is not read, so restoring onto an existing database always fails with
            // 1801 here.
            if (Find(db) != null) throw new SqlError(1801, $"Database '{db}' already exists. Choose a different database name.");
            if (File.Exists(data)) throw new SqlError(5170, $"Cannot create file '{data}' because it already exists. Change the file path or the file name, and retry the operation.");
            File.Copy(disk, data);
            if (data != link) File.CreateSymbolicLink(link, data);
            using var c = Connect(link);
            Exec(c, "PRAGMA journal_mode=WAL");
        }
    }
}

/// <summary>One client connection's state: current database, transaction, SET options and variables.</summary>
sealed class Session : IDisposable
{
    public const ushort CmdSelect = 0xC1, CmdInsert = 0xC3, CmdDelete = 0xC4, CmdUpdate = 0xC5;
    static long lastTranId;

    readonly Catalogs cat;
    public string Database, LoginDatabase;
    SqliteConnection conn;
    public ISink Out = new NullSink();
    public int TranCount;
    public ulong TranId;
    bool tranFromBatch;
    public bool FmtOnly, Browse, NoCount;
    long rowCount;
    public Dictionary<string, object> Vars = new(StringComparer.OrdinalIgnoreCase);
    readonly HashSet<string> attached = new(StringComparer.OrdinalIgnoreCase);
    Dictionary<string, (long Id, string Type)> objects = new(StringComparer.OrdinalIgnoreCase);

    sealed class ReturnSignal : Exception { }
    public Action Kill; // disconnects the client of this session

    public Session(Catalogs catalogs, string database)
    {
        cat = catalogs;
        Open(string.IsNullOrEmpty(database) ? "master" : database, 4060);
        LoginDatabase = Database;
        cat.Add(this);
    }

    public bool Uses(string db) => Database.Equals(db, StringComparison.OrdinalIgnoreCase) || attached.Contains(db);

    void Open(string name, int errorNumber)
    {
        var f = cat.Find(name) ?? throw new SqlError(errorNumber, errorNumber == 4060
            ? $"Cannot open database \"{name}\" requested by the login. The login failed."
            : $"Database '{name}' does not exist. Make sure that the name is entered correctly.");
        var c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = f, Pooling = false, DefaultTimeout = 15 }.ToString());
        c.Open();
        c.CreateFunction("object_id", (string n) => ObjectId(n));
        // The type argument is ignored, so OBJECT_ID('name', 'V') also finds a table of that name;
        // SQL Server returns NULL when the type does not match.
        c.CreateFunction("object_id", (string n, string type) => ObjectId(n));
        c.CreateFunction("objectproperty", (long? id, string prop) => ObjectProperty(id, prop));
        conn?.Dispose();
        conn = c;
        attached.Clear();
        Database = Catalogs.NameOf(f);
        // procedures made with CREATE PROCEDURE are kept here
        Run("PRAGMA busy_timeout=15000; CREATE TABLE IF NOT EXISTS __procs (name TEXT PRIMARY KEY COLLATE NOCASE, params TEXT, body TEXT)");
    }

    public void Dispose()
    {
        cat.Remove(this);
        conn?.Dispose();
    }

    /// <summary>What a connection reset (a pooled connection reused) does: roll back, back to the login database.</summary>
    public void Reset(bool keepTransaction)
    {
        if (!keepTransaction && TranCount > 0) { Run("ROLLBACK"); TranCount = 0; }
        FmtOnly = Browse = NoCount = false;
        Vars.Clear();
        if (!Database.Equals(LoginDatabase, StringComparison.OrdinalIgnoreCase) && TranCount == 0) Open(LoginDatabase, 4060);
    }

    static readonly bool trace = Environment.GetEnvironmentVariable("SQLSTANDIN_TRACE") == "1";

    void Run(string sql)
    {
        if (trace) Console.Error.WriteLine("sqlite> " + sql);
        using var c = conn.CreateCommand();
        c.CommandText = sql;
        c.ExecuteNonQuery();
    }

    // ------------------------------------------------------------------ entry points

    /// <summary>Runs a batch. On an error the rest of the batch is skipped, and a transaction the batch itself
    /// began is rolled back; the error is rethrown for the caller to report.</summary>
    public void Batch(string sql)
    {
        tranFromBatch = false;
        try
        {
            foreach (var s in TSql.Parse(sql)) Exec(s);
        }
        catch (ReturnSignal) { }
        catch (Exception)
        {
            // Any error ends the batch here, whereas in SQL Server many errors end only the
            // failing statement and the batch goes on unless XACT_ABORT is on.
            if (tranFromBatch && TranCount > 0) RollbackTran();
            throw;
        }
    }

    /// <summary>Runs a stored procedure made with CREATE PROCEDURE; returns its variables (the output values).</summary>
    public Dictionary<string, object> Call(string proc, List<(string Name, object Value)> args)
    {
        int i = 0;
        string name = TSql.ObjectName(TSql.Tokenize(proc), ref i);
        string ps, body;
        using (var c = conn.CreateCommand())
        {
            c.CommandText = "SELECT params, body FROM __procs WHERE name = @n";
            c.Parameters.AddWithValue("@n", name);
            using var r = c.ExecuteReader();
            if (!r.Read()) throw new SqlError(2812, $"Could not find stored procedure '{proc}'.");
            ps = r.GetString(0); body = r.GetString(1);
        }
        var saved = Vars;
        Vars = new(StringComparer.OrdinalIgnoreCase);
        try
        {
            var decl = TSql.SplitCommas(TSql.Tokenize(ps));
            for (int k = 0; k < decl.Count; k++)
            {
                var d = decl[k];
                string pn = d[0].T;
                int byName = args.FindIndex(a => string.Equals(a.Name, pn, StringComparison.OrdinalIgnoreCase));
                if (byName >= 0) Vars[pn] = args[byName].Value;
                else if (k < args.Count && string.IsNullOrEmpty(args[k].Name)) Vars[pn] = args[k].Value;
                else
                {
                    int eq = d.FindIndex(x => x.IsSym("="));
                    if (eq < 0) throw new SqlError(201, $"Procedure or function '{name}' expects parameter '{pn}', which was not supplied.");
                    Vars[pn] = Scalar(d.GetRange(eq + 1, d.Count - eq - 1).TakeWhile(x => !x.Is("OUTPUT") && !x.Is("OUT")).ToList());
                }
            }
            Batch(body);
            return Vars;
        }
        finally { Vars = saved; }
    }

    // ------------------------------------------------------------------ statements

    void Exec(Stmt s)
    {
        switch (s)
        {
            case BlockStmt b: foreach (var x in b.Body) Exec(x); break;
            case IfStmt f:
                if (Values.ToLong(Scalar(f.Cond, "CASE WHEN ({0}) THEN 1 ELSE 0 END")) != 0) Exec(f.Then);
                else if (f.Else != null) Exec(f.Else);
                break;
            case SimpleStmt x: Simple(x.T); break;
        }
    }

    void Simple(List<Tok> t)
    {
        string w0 = t[0].U, w1 = t.Count > 1 ? t[1].U : "";
        switch (w0)
        {
            case "SELECT":
                if (t.Count > 2 && t[1].K == TK.Var && !t[1].T.StartsWith("@@") && t[2].IsSym("=")) AssignSelect(t);
                else Query(t, CmdSelect);
                return;
            case "INSERT": Query(t, CmdInsert); return;
            case "UPDATE": Query(t, CmdUpdate); return;
            case "DELETE": Query(t, CmdDelete); return;
            case "BEGIN":
                tranFromBatch |= TranCount == 0;
                BeginTran();
                Out.Done(0, null);
                return;
            case "COMMIT": CommitTran(); Out.Done(0, null); return;
            case "ROLLBACK": RollbackTran(); Out.Done(0, null); return;
            // PRINT sends no message and SAVE TRANSACTION sets no savepoint, so a later ROLLBACK
            // naming a savepoint still rolls back the whole transaction through RollbackTran.
            case "SAVE": case "PRINT": Out.Done(0, null); return;
            case "USE": Use(t[1].T); return;
            case "SET": Set(t); return;
            case "DECLARE":
                foreach (var d in TSql.SplitCommas(t.GetRange(1, t.Count - 1)))
                {
                    int eq = d.FindIndex(x => x.IsSym("="));
                    Vars[d[0].T] = eq < 0 ? DBNull.Value : Scalar(d.GetRange(eq + 1, d.Count - eq - 1));
                }
                return;
            case "RETURN": throw new ReturnSignal();
            case "CREATE":
                switch (w1)
                {
                    case "DATABASE": cat.Create(t[2].T); Out.Done(0, null); return;
                    case "TABLE": Ddl(CreateTable(t)); return;
                    case "VIEW": Ddl(CreateView(t)); return;
                    case "PROC": case "PROCEDURE": CreateProc(t, false); return;
                }
                break;
            case "ALTER":
                switch (w1)
                {
                    case "DATABASE": // recovery model, multi user...: nothing to do on SQLite
                        // Only SINGLE_USER WITH ROLLBACK IMMEDIATE has an effect. The other
                        // sessions are cut off once, but no single-user state is kept, so new
                        // connections can still open the database, unlike SQL Server.
                        if (t.Any(x => x.Is("SINGLE_USER")) && t.Any(x => x.Is("IMMEDIATE"))) cat.KillUsers(t[2].T, this);
                        Out.Done(0, null);
                        return;
                    case "TABLE": AlterTable(t); Out.Done(0, null); return;
                    case "VIEW":
                        int i = 2;
                        Ddl("DROP VIEW " + Tok.Quote(TSql.ObjectName(t, ref i)) + "; " + CreateView(t));
                        return;
                    case "PROC": case "PROCEDURE": CreateProc(t, true); return;
                }
                break;
            case "DROP":
                switch (w1)
                {
                    case "DATABASE":
                        foreach (var n in TSql.SplitCommas(t.GetRange(2, t.Count - 2)))
                        {
                            if (n[0].T.Equals(Database, StringComparison.OrdinalIgnoreCase))
                                throw new SqlError(3702, $"Cannot drop database \"{n[0].T}\" because it is currently in use.");
                            cat.Drop(n[0].T, this);
                        }
                        Out.Done(0, null);
                        return;
                    case "TABLE": case "VIEW":
                        var names = new List<string>();
                        int j = 2;
                        bool ifExists = t.Count > 3 && t[2].Is("IF") && t[3].Is("EXISTS");
                        if (ifExists) j = 4;
                        while (j < t.Count) { names.Add(TSql.ObjectName(t, ref j)); if (j < t.Count && t[j].IsSym(",")) j++; else break; }
                        Ddl(string.Join("; ", names.Select(n => $"DROP {w1} {(ifExists ? "IF EXISTS " : "")}{Tok.Quote(n)}")));
                        return;
                    case "PROC": case "PROCEDURE":
                        int p = 2;
                        string pn = TSql.ObjectName(t, ref p);
                        if (Exec("DELETE FROM __procs WHERE name = @n", pn) == 0)
                            throw new SqlError(3701, $"Cannot drop the procedure '{pn}', because it does not exist or you do not have permission.");
                        Out.Done(0, null);
                        return;
                    case "FUNCTION":
                        int q = 2;
                        // No function is ever stored here, so DROP FUNCTION always fails with
                        // 3701.
                        throw new SqlError(3701, $"Cannot drop the function '{TSql.ObjectName(t, ref q)}', because it does not exist or you do not have permission.");
                }
                break;
            case "DBCC" when w1 == "SHRINKFILE": Shrink(t); return;
            case "BACKUP" when w1 == "DATABASE": cat.Backup(t[2].T, Disk(t)); Out.Done(0, null); return;
            case "RESTORE" when w1 == "FILELISTONLY": FileList(t); return;
            case "RESTORE" when w1 == "DATABASE":
                var moves = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                for (int k = 0; k + 3 < t.Count; k++)
                    if (t[k].Is("MOVE") && t[k + 1].K == TK.Str && t[k + 2].Is("TO") && t[k + 3].K == TK.Str) moves[t[k + 1].T] = t[k + 3].T;
                cat.Restore(t[2].T, Disk(t), moves);
                Out.Done(0, null);
                return;
            case "EXEC": case "EXECUTE": case "DBCC": case "BACKUP": case "RESTORE": case "TRUNCATE": case "WHILE":
                throw new SqlError(40000, $"The SQL Server stand-in does not run {w0} statements.");
        }
        Query(TSql.StripStorage(t), 0);
    }

    int Exec(string sql, string n)
    {
        using var c = conn.CreateCommand();
        c.CommandText = sql;
        c.Parameters.AddWithValue("@n", n);
        return c.ExecuteNonQuery();
    }

    static string Disk(List<Tok> t)
    {
        int i = t.FindIndex(x => x.Is("DISK"));
        return i > 0 && i + 2 < t.Count && t[i + 1].IsSym("=") && t[i + 2].K == TK.Str ? t[i + 2].T : throw new SqlError(102, "Incorrect syntax near 'DISK'.");
    }

    /// <summary>RESTORE FILELISTONLY FROM DISK: LogicalName, PhysicalName and Type (D data, L log) of the backup's files.</summary>
    void FileList(List<Tok> t)
    {
        var rs = new ResultSet();
        foreach (var (name, size) in new[] { ("LogicalName", 128), ("PhysicalName", 260), ("Type", 1) }) rs.Cols.Add(new Column { Name = name, Type = TdsType.NVarCharOf(size), Expression = true });
        foreach (var f in cat.FileList(Disk(t))) rs.Rows.Add(new object[] { f.Logical, f.Physical, f.Type });
        Out.Result(rs);
        Out.Done(CmdSelect, NoCount ? null : rs.Rows.Count);
    }

    /// <summary>DBCC SHRINKFILE (name, size) of one of the current database's files: compacts its SQLite file (VACUUM)
    /// and empties its write-ahead log.</summary>
    void Shrink(List<Tok> t)
    {
        string file = t.Count > 3 && t[2].IsSym("(") ? t[3].T : "";
        if (!cat.Files(Database).Any(f => f.Name.Equals(file, StringComparison.OrdinalIgnoreCase)))
            throw new SqlError(8985, $"Could not locate file '{file}' for database '{Database}' in sys.database_files. The file either does not exist, or was dropped.");
        // The target size in the statement is not read: the whole database is compacted and its
        // log truncated, whatever size SQL Server would have shrunk the file to.
        Run("VACUUM; PRAGMA wal_checkpoint(TRUNCATE)");
        Out.Done(0, null);
    }

    void Ddl(string sql)
    {
        if (!FmtOnly) Run(sql);
        Out.Done(0, null);
    }

    void Use(string name)
    {
        // SQL Server allows USE inside a transaction; here it is refused unless it names the
        // current database.
        if (TranCount > 0 && !name.Equals(Database, StringComparison.OrdinalIgnoreCase))
            throw new SqlError(40000, "The SQL Server stand-in does not switch databases inside a transaction.");
        string from = Database;
        Open(name, 911);
        Out.DatabaseChanged(from, Database);
        Out.Done(0, null);
    }

    void Set(List<Tok> t)
    {
        if (t.Count > 2 && t[1].K == TK.Var && t[2].IsSym("="))
        {
            Vars[t[1].T] = Scalar(t.GetRange(3, t.Count - 3));
            return;
        }
        bool on = t.Count > 2 && t[^1].Is("ON");
        switch (t.Count > 1 ? t[1].U : "")
        {
            case "FMTONLY": FmtOnly = on; break;
            case "NO_BROWSETABLE": Browse = on; break;
            case "NOCOUNT": NoCount = on; break;
        }
        Out.Done(0, null); // every other SET option is accepted and has no effect here
    }

    public void BeginTran()
    {
        if (TranCount == 0)
        {
            Run("BEGIN");
            TranId = (ulong)Interlocked.Increment(ref lastTranId);
            Out.Transaction(8, TranId);
        }
        TranCount++;
    }

    public void CommitTran()
    {
        if (TranCount == 0) throw new SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
        if (--TranCount == 0)
        {
            Run("COMMIT");
            Out.Transaction(9, TranId);
        }
    }

    public void RollbackTran()
    {
        if (TranCount == 0) throw new SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
        TranCount = 0;
        Run("ROLLBACK");
        Out.Transaction(10, TranId);
    }

    // ------------------------------------------------------------------ queries

    SqliteCommand Command(List<Tok> t, string wrap = null)
    {
        var rw = TSql.Rewrite(t, rowCount, TranCount);
        string sql = rw.Sql;
        foreach (var c in rw.Catalogs) sql = sql.Replace(Tok.Quote(c), Tok.Quote(Schema(c)));
        foreach (var v in rw.Views) Materialize(v);
        if (sql.Contains("object_id", StringComparison.OrdinalIgnoreCase) || sql.Contains("objectproperty", StringComparison.OrdinalIgnoreCase)) objects = Objects();
        var cmd = conn.CreateCommand();
        cmd.CommandText = wrap == null ? sql : "SELECT " + string.Format(wrap, sql);
        if (trace) Console.Error.WriteLine("sqlite> " + cmd.CommandText);
        foreach (var v in rw.Vars)
        {
            if (!Vars.TryGetValue(v, out var val)) throw new SqlError(137, $"Must declare the scalar variable \"{v}\".");
            cmd.Parameters.AddWithValue(v, Values.ToSqlite(val));
        }
        return cmd;
    }

    object Scalar(List<Tok> expr, string wrap = "{0}")
    {
        using var c = Command(expr, wrap);
        return c.ExecuteScalar() ?? DBNull.Value;
    }

    void Query(List<Tok> t, ushort curCmd)
    {
        // Under FMTONLY other statements are not run at all, but a SELECT is still run by SQLite
        // and its rows are discarded by Read, whereas SQL Server runs nothing and returns only
        // metadata.
        if (FmtOnly && curCmd != CmdSelect) { Out.Done(curCmd, null); return; }
        using var c = Command(t);
        using var r = c.ExecuteReader();
        if (r.FieldCount > 0)
        {
            var rs = Read(r, FmtOnly);
            Out.Result(rs);
            rowCount = rs.Rows.Count;
            Out.Done(CmdSelect, NoCount ? null : rowCount);
        }
        else
        {
            rowCount = Math.Max(0, r.RecordsAffected);
            Out.Done(curCmd, curCmd == 0 || NoCount ? null : rowCount);
        }
    }

    void AssignSelect(List<Tok> t)
    {
        int from = -1, depth = 0;
        for (int i = 1; i < t.Count && from < 0; i++)
        {
            if (t[i].IsSym("(")) depth++; else if (t[i].IsSym(")")) depth--;
            else if (depth == 0 && t[i].Is("FROM")) from = i;
        }
        var items = TSql.SplitCommas(t.GetRange(1, (from < 0 ? t.Count : from) - 1));
        var q = new List<Tok> { t[0] };
        foreach (var it in items) { if (q.Count > 1) q.Add(new Tok(TK.Sym, ",")); q.AddRange(it.Skip(2)); }
        if (from >= 0) q.AddRange(t.Skip(from));
        using var c = Command(q);
        using var r = c.ExecuteReader();
        while (r.Read())
            for (int i = 0; i < items.Count; i++) Vars[items[i][0].T] = r.GetValue(i);
        Out.Done(CmdSelect, null);
    }

    ResultSet Read(SqliteDataReader r, bool schemaOnly)
    {
        var rs = new ResultSet();
        var schema = r.GetSchemaTable();
        var tables = new Dictionary<string, Dictionary<string, (string Type, bool NotNull, bool Pk)>>(StringComparer.OrdinalIgnoreCase);
        for (int i = 0; i < r.FieldCount; i++)
        {
            var row = schema.Rows[i];
            var col = new Column { Name = r.GetName(i) };
            string bt = row["BaseTableName"] as string, bc = row["BaseColumnName"] as string, bs = row["BaseCatalogName"] as string ?? "main";
            if (!string.IsNullOrEmpty(bt) && !string.IsNullOrEmpty(bc))
            {
                if (!tables.TryGetValue(bs + "." + bt, out var info)) tables[bs + "." + bt] = info = TableInfo(bs, bt);
                if (info.TryGetValue(bc, out var ci))
                {
                    col.Type = TdsType.FromDecl(ci.Type);
                    col.Nullable = !ci.NotNull && !ci.Pk;
                    col.Key = ci.Pk;
                }
                col.Identity = row["IsAutoIncrement"] is true;
                col.BaseTable = bt.StartsWith("sys_") || bt.StartsWith("information_schema_") || bt == "sysobjects" ? null : bt;
                col.BaseColumn = bc;
            }
            else col.Expression = true;
            rs.Cols.Add(col);
        }
        if (!schemaOnly)
            while (r.Read())
            {
                var vals = new object[r.FieldCount];
                r.GetValues(vals);
                rs.Rows.Add(vals);
            }
        for (int i = 0; i < rs.Cols.Count; i++)
        {
            var c = rs.Cols[i];
            if (c.Type == null) c.Type = Infer(rs.Rows.Select(x => x[i]).Where(v => v is not DBNull).ToList());
            // Because nullability depends on the values actually returned, the same query can
            // report a column as nullable or not depending on its data, unlike SQL Server's fixed
            // column metadata.
            if (c.Expression || rs.Rows.Any(x => x[i] is DBNull)) c.Nullable = true; // outer joins, computed values
            if (!c.Nullable) c.Type = c.Type.NotNull();
        }
        return rs;
    }

    /// <summary>The type of a computed column, from the values it holds.</summary>
    static TdsType Infer(List<object> v)
    {
        // Expression column types are guessed from the returned values, so the same query can
        // report int, bigint, float or nvarchar depending on its data, and an empty result reports
        // int; SQL Server derives the type from the expression itself.
        if (v.Count == 0) return TdsType.Of(TdsType.Int, 4);
        if (v.All(x => x is long)) return TdsType.Of(TdsType.Int, v.All(x => (long)x is >= int.MinValue and <= int.MaxValue) ? 4 : 8);
        if (v.All(x => x is long or double)) return TdsType.Of(TdsType.Float, 8);
        if (v.All(x => x is byte[])) return TdsType.Of(TdsType.VarBinary, v.Max(x => ((byte[])x).Length) > 8000 ? 0xFFFF : 8000);
        if (v.All(x => x is string s && Values.LooksLikeDate(s))) return TdsType.Of(TdsType.DateTime, 8);
        return TdsType.NVarCharOf(v.Max(x => Values.ToText(x).Length) > 4000 ? -1 : 4000);
    }

    Dictionary<string, (string Type, bool NotNull, bool Pk)> TableInfo(string schema, string table)
    {
        var d = new Dictionary<string, (string, bool, bool)>(StringComparer.OrdinalIgnoreCase);
        using var c = conn.CreateCommand();
        c.CommandText = $"PRAGMA {Tok.Quote(schema)}.table_info({Tok.Quote(table)})";
        using var r = c.ExecuteReader();
        while (r.Read()) d[r.GetString(1)] = (r.GetString(2), r.GetInt64(3) != 0, r.GetInt64(5) != 0);
        return d;
    }

    string Schema(string catalog)
    {
        if (catalog.Equals(Database, StringComparison.OrdinalIgnoreCase)) return "main";
        if (attached.Contains(catalog)) return catalog;
        var f = cat.Find(catalog) ?? throw new SqlError(911, $"Database '{catalog}' does not exist. Make sure that the name is entered correctly.");
        // SQL Server allows cross-database references inside a transaction; here attaching a
        // database not yet attached is refused once a transaction is open.
        if (TranCount > 0) throw new SqlError(40000, "The SQL Server stand-in cannot open another database inside a transaction.");
        using var c = conn.CreateCommand();
        c.CommandText = $"ATTACH DATABASE @f AS {Tok.Quote(catalog)}";
        c.Parameters.AddWithValue("@f", f);
        c.ExecuteNonQuery();
        attached.Add(catalog);
        return catalog;
    }

    // ------------------------------------------------------------------ catalog views and object ids

    Dictionary<string, (long Id, string Type)> Objects()
    {
        var d = new Dictionary<string, (long, string)>(StringComparer.OrdinalIgnoreCase);
        using var c = conn.CreateCommand();
        c.CommandText = "SELECT rowid, name, type FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite!_%' ESCAPE '!' AND name NOT LIKE '!_!_%' ESCAPE '!' " +
                        "UNION ALL SELECT 1000000 + rowid, name, 'proc' FROM __procs";
        using var r = c.ExecuteReader();
        while (r.Read()) d[r.GetString(1)] = (r.GetInt64(0), r.GetString(2));
        return d;
    }

    long? ObjectId(string name)
    {
        if (name == null) return null;
        var t = TSql.Tokenize(name);
        int i = 0;
        try { name = TSql.ObjectName(t, ref i); } catch (SqlError) { return null; }
        return objects.TryGetValue(name, out var o) ? o.Id : null;
    }

    long? ObjectProperty(long? id, string prop)
    {
        var o = objects.Values.Where(x => x.Id == id).Select(x => x.Type).FirstOrDefault();
        if (o == null) return null;
        // Only IsView, IsTable or IsUserTable, and IsProcedure are known; every other property
        // gives NULL here, where SQL Server answers many more.
        return prop?.ToLowerInvariant() switch
        {
            "isview" => o == "view" ? 1 : 0,
            "isusertable" or "istable" => o == "table" ? 1 : 0,
            "isprocedure" => o == "proc" ? 1 : 0,
            _ => null
        };
    }

    static string XType(string type) => type switch { "view" => "V", "proc" => "P", _ => "U" };

    void Materialize(string view)
    {
        var (cols, rows) = view switch
        {
            "sys_databases" => ("name nvarchar(128) COLLATE NOCASE, database_id int", cat.List().Select(x => new object[] { x.Name, x.Id })),
            "sys_views" or "sys_tables" => ("name nvarchar(128) COLLATE NOCASE, object_id int, type nchar(2)",
                Objects().Where(o => o.Value.Type == (view == "sys_views" ? "view" : "table")).Select(o => new object[] { o.Key, o.Value.Id, XType(o.Value.Type) })),
            "sysobjects" => ("id int, name nvarchar(128) COLLATE NOCASE, xtype nchar(2), type nchar(2)",
                Objects().Select(o => new object[] { o.Value.Id, o.Key, XType(o.Value.Type), XType(o.Value.Type) })),
            "sys_master_files" => ("database_id int, file_id int, type tinyint, type_desc nvarchar(60), name nvarchar(128) COLLATE NOCASE, physical_name nvarchar(260)",
                cat.List().SelectMany(d => cat.Files(d.Name).Select(f => new object[] { d.Id, f.Id, f.Type, f.Type == 0 ? "ROWS" : "LOG", f.Name, f.Physical }))),
            "sys_database_files" => ("file_id int, type tinyint, type_desc nvarchar(60), name nvarchar(128) COLLATE NOCASE, physical_name nvarchar(260)",
                cat.Files(Database).Select(f => new object[] { f.Id, f.Type, f.Type == 0 ? "ROWS" : "LOG", f.Name, f.Physical })),
            "information_schema_tables" => ("TABLE_CATALOG nvarchar(128), TABLE_SCHEMA nvarchar(128), TABLE_NAME nvarchar(128) COLLATE NOCASE, TABLE_TYPE varchar(10)",
                Objects().Where(o => o.Value.Type != "proc").Select(o => new object[] { Database, "dbo", o.Key, o.Value.Type == "view" ? "VIEW" : "BASE TABLE" })),
            "information_schema_columns" => ("TABLE_CATALOG nvarchar(128), TABLE_SCHEMA nvarchar(128), TABLE_NAME nvarchar(128) COLLATE NOCASE, COLUMN_NAME nvarchar(128) COLLATE NOCASE, " +
                "ORDINAL_POSITION int, COLUMN_DEFAULT nvarchar(4000), IS_NULLABLE varchar(3), DATA_TYPE nvarchar(128), CHARACTER_MAXIMUM_LENGTH int, NUMERIC_PRECISION tinyint, NUMERIC_SCALE int",
                Objects().Where(o => o.Value.Type != "proc").SelectMany(o => Columns(o.Key))),
            _ => throw new SqlError(208, $"Invalid object name '{view}'.")
        };
        Run($"CREATE TEMP TABLE IF NOT EXISTS {view} ({cols}); DELETE FROM temp.{view};");
        int n = cols.Split(',').Length;
        using var c = conn.CreateCommand();
        c.CommandText = $"INSERT INTO temp.{view} VALUES ({string.Join(",", Enumerable.Range(0, n).Select(i => "@p" + i))})";
        foreach (var row in rows)
        {
            c.Parameters.Clear();
            for (int i = 0; i < n; i++) c.Parameters.AddWithValue("@p" + i, row[i] ?? DBNull.Value);
            c.ExecuteNonQuery();
        }
    }

    IEnumerable<object[]> Columns(string table)
    {
        var l = new List<object[]>();
        using var c = conn.CreateCommand();
        c.CommandText = $"PRAGMA table_info({Tok.Quote(table)})";
        using var r = c.ExecuteReader();
        while (r.Read())
        {
            string decl = r.GetString(2);
            var ty = TdsType.FromDecl(decl);
            var m = System.Text.RegularExpressions.Regex.Match(decl, @"^\s*(\w+)\s*(?:\(\s*(\w+)\s*(?:,\s*(\d+))?\s*\))?");
            string baseName = decl.Equals("INTEGER", StringComparison.OrdinalIgnoreCase) ? "int" : m.Groups[1].Value.ToLowerInvariant();
            object len = DBNull.Value, prec = DBNull.Value, scale = DBNull.Value;
            if (ty?.Id == TdsType.NVarChar) len = m.Groups[2].Value.Equals("max", StringComparison.OrdinalIgnoreCase) || baseName is "text" or "ntext" ? -1 : int.TryParse(m.Groups[2].Value, out var x) ? x : 1;
            if (ty?.Id == TdsType.VarBinary) len = ty.IsMax ? -1 : ty.Size;
            if (ty?.Id == TdsType.Decimal) { prec = (int)ty.Prec; scale = (int)ty.Scale; }
            if (ty?.Id == TdsType.Int) { prec = ty.Size switch { 8 => 19, 2 => 5, 1 => 3, _ => 10 }; scale = 0; }
            l.Add(new object[] { Database, "dbo", table, r.GetString(1), r.GetInt64(0) + 1, r.IsDBNull(4) ? DBNull.Value : r.GetString(4),
                                 r.GetInt64(3) != 0 || r.GetInt64(5) != 0 ? "NO" : "YES", baseName, len, prec, scale });
        }
        return l;
    }

    // ------------------------------------------------------------------ DDL

    /// <summary>CREATE TABLE in SQLite's words: IDENTITY(1,1) becomes INTEGER PRIMARY KEY AUTOINCREMENT, text columns
    /// compare case-insensitively (as the server's default collation does), storage clauses go.</summary>
    string CreateTable(List<Tok> t)
    {
        int i = 2;
        string name = TSql.ObjectName(t, ref i);
        if (i >= t.Count || !t[i].IsSym("(")) throw new SqlError(102, $"Incorrect syntax near '{name}'.");
        var defs = TSql.SplitCommas(t.GetRange(i + 1, TSql.Close(t, i) - i - 1));
        return $"CREATE TABLE {Tok.Quote(name)} ({string.Join(", ", TableDefs(defs))})";
    }

    static List<string> TableDefs(List<List<Tok>> defs)
    {
        string identity = defs.FirstOrDefault(d => d.Any(x => x.Is("IDENTITY")))?[0].T;
        var outDefs = new List<string>();
        foreach (var raw in defs)
        {
            var d = TSql.StripStorage(raw);
            bool constraint = d[0].Is("CONSTRAINT") || d[0].Is("PRIMARY") || d[0].Is("UNIQUE") || d[0].Is("FOREIGN") || d[0].Is("CHECK");
            if (constraint)
            {
                int pk = d.FindIndex(x => x.Is("PRIMARY"));
                if (pk >= 0 && identity != null && pk + 2 < d.Count && d[pk + 2].IsSym("("))
                {
                    var cols = TSql.SplitCommas(d.GetRange(pk + 3, TSql.Close(d, pk + 2) - pk - 3));
                    if (cols.Count == 1 && cols[0][0].T.Equals(identity, StringComparison.OrdinalIgnoreCase)) continue;
                }
                outDefs.Add(TSql.Rewrite(d).Sql);
                continue;
            }
            outDefs.Add(ColumnDef(d));
        }
        return outDefs;
    }

    static string ColumnDef(List<Tok> d)
    {
        var sb = new StringBuilder(Tok.Quote(d[0].T));
        int i = 1;
        var type = new StringBuilder();
        if (i < d.Count && d[i].IsIdent && !IsConstraintWord(d[i]))
        {
            type.Append(d[i++].T);
            if (i < d.Count && d[i].IsSym("(")) { int e = TSql.Close(d, i); type.Append('(').Append(string.Concat(d.GetRange(i + 1, e - i - 1).Select(x => x.T))).Append(')'); i = e + 1; }
        }
        var rest = d.GetRange(i, d.Count - i);
        int id = rest.FindIndex(x => x.Is("IDENTITY"));
        if (id >= 0)
        {
            // IDENTITY's seed and increment are dropped: every identity column counts from 1 by 1
            // as SQLite's AUTOINCREMENT key, and it becomes the table's primary key even where SQL
            // Server would put no key on it.
            int e = id + 1 < rest.Count && rest[id + 1].IsSym("(") ? TSql.Close(rest, id + 1) : id;
            rest.RemoveRange(id, e - id + 1);
            int pk = rest.FindIndex(x => x.Is("PRIMARY"));
            if (pk >= 0) rest.RemoveRange(pk, 2);
            sb.Append(" INTEGER PRIMARY KEY AUTOINCREMENT");
        }
        else if (type.Length > 0) sb.Append(' ').Append(type.ToString().Contains("(") ? $"\"{type}\"" : type.ToString()); // quoted so SQLite takes (max)
        var ty = TdsType.FromDecl(type.ToString());
        if (id < 0 && ty?.Id == TdsType.NVarChar && !rest.Any(x => x.Is("COLLATE"))) sb.Append(" COLLATE NOCASE");
        if (rest.Count > 0) sb.Append(' ').Append(TSql.Rewrite(rest).Sql);
        return sb.ToString();
    }

    static bool IsConstraintWord(Tok t) => t.K == TK.Word && t.U is "NOT" or "NULL" or "DEFAULT" or "CONSTRAINT" or "PRIMARY" or "UNIQUE" or "IDENTITY" or "COLLATE" or "CHECK" or "REFERENCES";

    string CreateView(List<Tok> t)
    {
        int i = 2;
        string name = TSql.ObjectName(t, ref i);
        int a = t.FindIndex(i, x => x.Is("AS"));
        if (a < 0) throw new SqlError(102, $"Incorrect syntax near '{name}'.");
        var body = t.GetRange(a + 1, t.Count - a - 1);
        if (body.Count > 1 && body[0].IsSym("(") && TSql.Close(body, 0) == body.Count - 1) body = body.GetRange(1, body.Count - 2);
        return $"CREATE VIEW {Tok.Quote(name)} AS {TSql.Rewrite(body).Sql}";
    }

    void CreateProc(List<Tok> t, bool alter)
    {
        int i = 2;
        string name = TSql.ObjectName(t, ref i);
        int a = i, depth = 0;
        for (; a < t.Count; a++) { if (t[a].IsSym("(")) depth++; else if (t[a].IsSym(")")) depth--; else if (depth == 0 && t[a].Is("AS")) break; }
        if (a >= t.Count) throw new SqlError(102, $"Incorrect syntax near '{name}'.");
        var ps = t.GetRange(i, a - i);
        if (ps.Count > 1 && ps[0].IsSym("(") && TSql.Close(ps, 0) == ps.Count - 1) ps = ps.GetRange(1, ps.Count - 2);
        if (!FmtOnly)
        {
            using var c = conn.CreateCommand();
            // ALTER PROCEDURE on a name not yet stored creates the procedure here, whereas SQL
            // Server reports that the object does not exist.
            c.CommandText = (alter ? "INSERT OR REPLACE" : "INSERT") + " INTO __procs (name, params, body) VALUES (@n, @p, @b)";
            c.Parameters.AddWithValue("@n", name);
            c.Parameters.AddWithValue("@p", TSql.Join(ps));
            c.Parameters.AddWithValue("@b", TSql.Join(t.Skip(a + 1)));
            try { c.ExecuteNonQuery(); }
            catch (SqliteException) { throw new SqlError(2714, $"There is already an object named '{name}' in the database."); }
        }
        Out.Done(0, null);
    }

    /// <summary>ALTER TABLE ADD / ALTER COLUMN / DROP COLUMN / ADD CONSTRAINT: plain ADD COLUMN where SQLite can,
    /// otherwise the table is rebuilt with the changed definitions and its rows copied.</summary>
    void AlterTable(List<Tok> t)
    {
        if (FmtOnly) return;
        int i = 2;
        string table = TSql.ObjectName(t, ref i);
        string sql;
        using (var c = conn.CreateCommand())
        {
            c.CommandText = "SELECT sql FROM sqlite_master WHERE type = 'table' AND name = @n COLLATE NOCASE";
            c.Parameters.AddWithValue("@n", table);
            sql = c.ExecuteScalar() as string ?? throw new SqlError(4902, $"Cannot find the object \"{table}\" because it does not exist or you do not have permissions.");
        }
        var ct = TSql.Tokenize(sql);
        int open = ct.FindIndex(x => x.IsSym("("));
        var defs = TSql.SplitCommas(ct.GetRange(open + 1, TSql.Close(ct, open) - open - 1));
        var cols = defs.Where(d => !(d[0].Is("CONSTRAINT") || d[0].Is("PRIMARY") || d[0].Is("UNIQUE") || d[0].Is("FOREIGN") || d[0].Is("CHECK"))).Select(d => d[0].T).ToList();
        int Find(string col) => defs.FindIndex(d => d[0].T.Equals(col, StringComparison.OrdinalIgnoreCase));
        // Of these actions, DROP CONSTRAINT returns with the table unchanged, so a dropped
        // default, key or check stays in force, unlike SQL Server.
        var act = t.GetRange(i, t.Count - i);
        var newDefs = defs.Select(d => TSql.Join(d)).ToList();
        if (act[0].Is("ADD") && !(act.Count > 1 && (act[1].Is("CONSTRAINT") || act[1].Is("PRIMARY"))))
        {
            var added = TSql.SplitCommas(act.GetRange(act.Count > 1 && act[1].Is("COLUMN") ? 2 : 1, act.Count - (act.Count > 1 && act[1].Is("COLUMN") ? 2 : 1)))
                            .Select(d => ColumnDef(TSql.StripStorage(d))).ToList();
            if (added.All(d => !(d.Contains(" NOT NULL", StringComparison.OrdinalIgnoreCase) && !d.Contains(" DEFAULT ", StringComparison.OrdinalIgnoreCase)) && !d.Contains("datetime('now'")))
            {
                Run(string.Join("; ", added.Select(d => $"ALTER TABLE {Tok.Quote(table)} ADD COLUMN {d}")));
                return;
            }
            newDefs.InsertRange(cols.Count, added);
        }
        else if (act[0].Is("ADD"))
        {
            var con = TSql.StripStorage(act.GetRange(1, act.Count - 1));
            int pk = con.FindIndex(x => x.Is("PRIMARY")), df = con.FindIndex(x => x.Is("DEFAULT")), fo = con.FindIndex(x => x.Is("FOR"));
            if (df >= 0 && fo > df)
            {
                int k = Find(con[fo + 1].T);
                if (k < 0) throw new SqlError(1752, $"Column '{con[fo + 1].T}' in table '{table}' is invalid for creating a default constraint.");
                newDefs[k] += " DEFAULT " + TSql.Rewrite(con.GetRange(df + 1, fo - df - 1)).Sql;
            }
            else if (pk >= 0)
            {
                var keyCols = TSql.SplitCommas(con.GetRange(pk + 3, TSql.Close(con, pk + 2) - pk - 3)).Select(x => x[0].T).ToList();
                var current = defs.Where(d => d.Any(x => x.Is("PRIMARY"))).ToList();
                if (current.Count == 1 && keyCols.Count == 1 && current[0][0].T.Equals(keyCols[0], StringComparison.OrdinalIgnoreCase)) return;
                if (current.Count > 0) throw new SqlError(1779, $"Table '{table}' already has a primary key defined on it.");
                newDefs.Add("PRIMARY KEY (" + string.Join(", ", keyCols.Select(Tok.Quote)) + ")");
            }
            else newDefs.Add(TSql.Rewrite(con).Sql);
        }
        else if (act[0].Is("ALTER") && act.Count > 2 && act[1].Is("COLUMN"))
        {
            int k = Find(act[2].T);
            if (k < 0) throw new SqlError(4924, $"ALTER TABLE ALTER COLUMN failed because column '{act[2].T}' does not exist in table '{table}'.");
            bool pkCol = defs[k].Any(x => x.Is("PRIMARY"));
            newDefs[k] = pkCol ? TSql.Join(defs[k]) : ColumnDef(act.GetRange(2, act.Count - 2));
        }
        else if (act[0].Is("DROP") && act.Count > 2 && act[1].Is("COLUMN"))
        {
            int k = Find(act[2].T);
            if (k < 0) throw new SqlError(4924, $"ALTER TABLE DROP COLUMN failed because column '{act[2].T}' does not exist in table '{table}'.");
            newDefs.RemoveAt(k);
            cols.RemoveAll(x => x.Equals(act[2].T, StringComparison.OrdinalIgnoreCase));
        }
        else if (act[0].Is("DROP") && act.Count > 1 && act[1].Is("CONSTRAINT")) return;
        else throw new SqlError(40000, "The SQL Server stand-in does not run this ALTER TABLE form.");
        string list = string.Join(", ", cols.Select(Tok.Quote)), q = Tok.Quote(table);
        Run("PRAGMA legacy_alter_table=ON");
        Run($"CREATE TABLE \"__rebuild\" ({string.Join(", ", newDefs)}); INSERT INTO \"__rebuild\" ({list}) SELECT {list} FROM {q}; " +
            $"DROP TABLE {q}; ALTER TABLE \"__rebuild\" RENAME TO {q};");
        Run("PRAGMA legacy_alter_table=OFF");
    }
}
