// Stands in for System.Data.OleDb.OleDbConnection with the Jet 4.0 provider (Windows only): the
// .mdb named by Data Source is an SQLite file, opened through Mono.Data.Sqlite. Declared in the
// global namespace so that code importing System.Data.OleDb binds to it.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Linq;
using Mono.Data.Sqlite;

public sealed class OleDbConnection : DbConnection, ICloneable
{
    string connectionString = "";
    SqliteConnection sqlite;
    readonly Dictionary<string, string> attached = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
    internal OleDbTransaction Transaction;

    static OleDbConnection() { JetFunctions.Register(); }

    public OleDbConnection() { }

    public OleDbConnection(string connectionString) { ConnectionString = connectionString; }

    public override string ConnectionString
    {
        get => connectionString;
        set
        {
            if (State != ConnectionState.Closed) throw new InvalidOperationException("Not allowed to change the 'ConnectionString' property. The connection's current state is open.");
            connectionString = value ?? "";
        }
    }

    public override string Database => "";

    /// <summary>The file named by Data Source, as given.</summary>
    public override string DataSource => Keyword("Data Source") ?? "";

    public string Provider => Keyword("Provider") ?? "";

    public override string ServerVersion => "04.00.0000";

    public override ConnectionState State => sqlite != null ? ConnectionState.Open : ConnectionState.Closed;

    internal SqliteConnection Sqlite => sqlite ?? throw new InvalidOperationException("ExecuteReader requires an open and available Connection. The connection's current state is closed.");

    string Keyword(string name)
    {
        foreach (var part in connectionString.Split(';'))
        {
            int eq = part.IndexOf('=');
            if (eq > 0 && string.Equals(part.Substring(0, eq).Trim(), name, StringComparison.OrdinalIgnoreCase))
                return part.Substring(eq + 1).Trim().Trim('"', '\'');
        }
        return null;
    }

    /// <summary>A Windows path (backslashes, any case of the names) as the file that is there.</summary>
    internal static string ResolvePath(string path)
    {
        path = path.Trim().Replace('\\', '/');
        if (path.Length > 2 && path[1] == ':' && path[2] == '/' && char.IsLetter(path[0])) path = path.Substring(2);   // a drive letter, as MONO_IOMAP drops it
        if (File.Exists(path) || path.Length == 0) return path;
        string full = Path.GetFullPath(path);
        string root = Path.GetPathRoot(full);
        string current = root;
        foreach (var name in full.Substring(root.Length).Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries))
        {
            string exact = Path.Combine(current, name);
            if (File.Exists(exact) || Directory.Exists(exact)) { current = exact; continue; }
            if (!Directory.Exists(current)) return full;
            string match = Directory.EnumerateFileSystemEntries(current)
                .FirstOrDefault(e => string.Equals(Path.GetFileName(e), name, StringComparison.OrdinalIgnoreCase));
            current = match ?? exact;
        }
        return current;
    }

    public override void Open()
    {
        if (sqlite != null) throw new InvalidOperationException("The connection was not closed. The connection's current state is open.");
        string file = DataSource;
        if (file.Length == 0) throw new OleDbException("Could not find installable ISAM.", -2147467259);
        string path = ResolvePath(file);
        if (!File.Exists(path)) throw new OleDbException(string.Format("Could not find file '{0}'.", file), -2147467259);
        var c = new SqliteConnection("Data Source=" + path + ";Version=3;FailIfMissing=True;Default Timeout=10");
        try { c.Open(); }
        catch (SqliteException ex) { c.Dispose(); throw new OleDbException(ex.Message, -2147467259, ex); }
        sqlite = c;
        attached.Clear();
        OnStateChange(new StateChangeEventArgs(ConnectionState.Closed, ConnectionState.Open));
    }

    public override void Close()
    {
        if (sqlite == null) return;
        Transaction?.Rollback();
        sqlite.Dispose();
        sqlite = null;
        attached.Clear();
        OnStateChange(new StateChangeEventArgs(ConnectionState.Open, ConnectionState.Closed));
    }

    protected override void Dispose(bool disposing)
    {
        if (disposing) Close();
        base.Dispose(disposing);
    }

    public override void ChangeDatabase(string databaseName) { throw new NotSupportedException(); }

    public new OleDbTransaction BeginTransaction() => (OleDbTransaction)BeginDbTransaction(IsolationLevel.ReadCommitted);

    public new OleDbTransaction BeginTransaction(IsolationLevel isolationLevel) => (OleDbTransaction)BeginDbTransaction(isolationLevel);

    protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
    {
        if (Transaction != null) throw new InvalidOperationException("OleDbConnection does not support parallel transactions.");
        Transaction = new OleDbTransaction(this, Sqlite.BeginTransaction(IsolationLevel.ReadCommitted), isolationLevel);   // BEGIN DEFERRED: the file is locked at the first write
        return Transaction;
    }

    public new OleDbCommand CreateCommand() => new OleDbCommand { Connection = this };

    protected override DbCommand CreateDbCommand() => CreateCommand();

    public object Clone() => new OleDbConnection(connectionString);

    public override DataTable GetSchema(string collectionName) => GetSchema(collectionName, null);

    /// <summary>The OLE DB schema "Tables" (restrictions: catalog, schema, table name, table type).</summary>
    public override DataTable GetSchema(string collectionName, string[] restrictionValues)
    {
        if (!string.Equals(collectionName, "Tables", StringComparison.OrdinalIgnoreCase))
            throw new ArgumentException("The requested collection (" + collectionName + ") is not defined.");
        var table = new DataTable("Tables");
        foreach (var c in new[] { "TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE", "TABLE_GUID", "DESCRIPTION" }) table.Columns.Add(c, typeof(string));
        table.Columns.Add("TABLE_PROPID", typeof(long));
        table.Columns.Add("DATE_CREATED", typeof(DateTime));
        table.Columns.Add("DATE_MODIFIED", typeof(DateTime));
        string name = restrictionValues != null && restrictionValues.Length > 2 ? restrictionValues[2] : null;
        string type = restrictionValues != null && restrictionValues.Length > 3 ? restrictionValues[3] : null;
        var rows = new List<Tuple<string, string>>();
        using (var cmd = Sqlite.CreateCommand())
        {
            cmd.CommandText = "SELECT name, type FROM sqlite_master WHERE type IN ('table', 'view')";
            using (var r = cmd.ExecuteReader())
                while (r.Read())
                {
                    string n = r.GetString(0);
                    string t = r.GetString(1) == "view" ? "VIEW" : n.StartsWith("sqlite_", StringComparison.OrdinalIgnoreCase) ? "SYSTEM TABLE" : "TABLE";
                    if ((name == null || string.Equals(n, name, StringComparison.OrdinalIgnoreCase)) && (type == null || string.Equals(t, type, StringComparison.OrdinalIgnoreCase)))
                        rows.Add(Tuple.Create(n, t));
                }
        }
        foreach (var x in rows.OrderBy(x => x.Item2).ThenBy(x => x.Item1, StringComparer.OrdinalIgnoreCase))
            table.Rows.Add(null, null, x.Item1, x.Item2, null, null, null, DBNull.Value, DBNull.Value);
        return table;
    }

    /// <summary>The schema alias of an external database (Jet's IN '<file>'), attached on first use.</summary>
    internal string Attach(string file)
    {
        string path = ResolvePath(file);
        if (attached.TryGetValue(path, out var alias)) return alias;
        if (!File.Exists(path)) throw new OleDbException(string.Format("Could not find file '{0}'.", file), -2147467259);
        alias = "jet_db" + (attached.Count + 1);
        using (var cmd = Sqlite.CreateCommand())
        {
            cmd.CommandText = "ATTACH DATABASE ? AS " + alias;
            cmd.Parameters.Add(new SqliteParameter { Value = path });
            cmd.ExecuteNonQuery();
        }
        attached[path] = alias;
        return alias;
    }

    /// <summary>The column names of a table (schema null: the main database).</summary>
    internal List<string> Columns(string schema, string table)
    {
        var l = new List<string>();
        using (var cmd = Sqlite.CreateCommand())
        {
            cmd.CommandText = string.Format("PRAGMA {0}table_info([{1}])", schema == null ? "" : "[" + schema + "].", table);
            using (var r = cmd.ExecuteReader())
                while (r.Read()) l.Add(Convert.ToString(r["name"]));
        }
        return l;
    }
}

public sealed class OleDbTransaction : DbTransaction
{
    readonly OleDbConnection connection;
    SqliteTransaction sqlite;
    readonly IsolationLevel isolationLevel;

    internal OleDbTransaction(OleDbConnection connection, SqliteTransaction sqlite, IsolationLevel isolationLevel)
    {
        this.connection = connection;
        this.sqlite = sqlite;
        this.isolationLevel = isolationLevel;
    }

    public new OleDbConnection Connection => sqlite == null ? null : connection;

    protected override DbConnection DbConnection => Connection;

    public override IsolationLevel IsolationLevel => isolationLevel;

    internal SqliteTransaction Sqlite => sqlite;

    public override void Commit()
    {
        if (sqlite == null) throw new InvalidOperationException("This OleDbTransaction has completed; it is no longer usable.");
        try { sqlite.Commit(); }
        catch (SqliteException ex) { throw new OleDbException(ex.Message, -2147467259, ex); }
        finally { End(); }
    }

    public override void Rollback()
    {
        if (sqlite == null) throw new InvalidOperationException("This OleDbTransaction has completed; it is no longer usable.");
        try { sqlite.Rollback(); }
        finally { End(); }
    }

    void End()
    {
        sqlite.Dispose();
        sqlite = null;
        if (connection.Transaction == this) connection.Transaction = null;
    }

    protected override void Dispose(bool disposing)
    {
        if (disposing && sqlite != null) Rollback();
        base.Dispose(disposing);
    }
}

[Serializable]
public sealed class OleDbException : DbException
{
    public OleDbException(string message, int errorCode) : base(message, errorCode) { }

    public OleDbException(string message, int errorCode, Exception inner) : base(message, inner) { HResult = errorCode; }
}
