// Stands in for System.Data.OleDb.OleDbDataAdapter and OleDbCommandBuilder with the Jet provider.
// Fill reads through OleDbDataReader (so the columns get Jet's types); Update runs the row
// commands, which the command builder makes for a single-table SELECT, keyed by the table's
// primary key (or its first unique index).
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;

public sealed class OleDbDataAdapter : DbDataAdapter
{
    internal OleDbCommandBuilder Builder;

    public OleDbDataAdapter() { }
    public OleDbDataAdapter(OleDbCommand selectCommand) { SelectCommand = selectCommand; }
    public OleDbDataAdapter(string selectCommandText, OleDbConnection selectConnection) { SelectCommand = new OleDbCommand(selectCommandText, selectConnection); }
    public OleDbDataAdapter(string selectCommandText, string selectConnectionString) { SelectCommand = new OleDbCommand(selectCommandText, new OleDbConnection(selectConnectionString)); }

    public new OleDbCommand SelectCommand { get => (OleDbCommand)base.SelectCommand; set => base.SelectCommand = value; }
    public new OleDbCommand InsertCommand { get => (OleDbCommand)base.InsertCommand; set => base.InsertCommand = value; }
    public new OleDbCommand UpdateCommand { get => (OleDbCommand)base.UpdateCommand; set => base.UpdateCommand = value; }
    public new OleDbCommand DeleteCommand { get => (OleDbCommand)base.DeleteCommand; set => base.DeleteCommand = value; }

    /// <summary>Runs the insert, update or delete command of each changed row, in order.</summary>
    protected override int Update(DataRow[] dataRows, DataTableMapping tableMapping)
    {
        int count = 0;
        foreach (var row in dataRows)
        {
            StatementType kind;
            OleDbCommand cmd;
            switch (row.RowState)
            {
                case DataRowState.Added: kind = StatementType.Insert; cmd = InsertCommand ?? Builder?.GetInsertCommand(); break;
                case DataRowState.Modified: kind = StatementType.Update; cmd = UpdateCommand ?? Builder?.GetUpdateCommand(); break;
                case DataRowState.Deleted: kind = StatementType.Delete; cmd = DeleteCommand ?? Builder?.GetDeleteCommand(); break;
                default: continue;
            }
            if (cmd == null)
                throw new InvalidOperationException(string.Format("Update requires a valid {0}Command when passed DataRow collection with {1} rows.", kind, row.RowState == DataRowState.Added ? "new" : row.RowState.ToString().ToLowerInvariant()));
            foreach (OleDbParameter p in cmd.Parameters)
            {
                if (string.IsNullOrEmpty(p.SourceColumn)) continue;
                string column = tableMapping?.ColumnMappings.Contains(p.SourceColumn) == true
                    ? tableMapping.ColumnMappings[p.SourceColumn].DataSetColumn : p.SourceColumn;
                var version = row.RowState == DataRowState.Deleted ? DataRowVersion.Original : p.SourceVersion;
                p.Value = row[column, version];
            }
            bool closed = cmd.Connection != null && cmd.Connection.State == ConnectionState.Closed;
            if (closed) cmd.Connection.Open();
            int n;
            try { n = cmd.ExecuteNonQuery(); }
            finally { if (closed) cmd.Connection.Close(); }
            if (n == 0 && kind != StatementType.Insert)
                throw new DBConcurrencyException(string.Format("Concurrency violation: the {0}Command affected 0 of the expected 1 records.", kind), null, new[] { row });
            count++;
            if (AcceptChangesDuringUpdate) row.AcceptChanges();
        }
        return count;
    }
}

public sealed class OleDbCommandBuilder : DbCommandBuilder
{
    OleDbCommand insert, update, delete;

    public OleDbCommandBuilder() { QuotePrefix = "["; QuoteSuffix = "]"; }

    public OleDbCommandBuilder(OleDbDataAdapter adapter) : this() { DataAdapter = adapter; }

    public new OleDbDataAdapter DataAdapter
    {
        get => (OleDbDataAdapter)base.DataAdapter;
        set => base.DataAdapter = value;
    }

    protected override void SetRowUpdatingHandler(DbDataAdapter adapter)
    {
        var a = (OleDbDataAdapter)adapter;
        a.Builder = a.Builder == this ? null : this;
    }

    protected override void ApplyParameterInfo(DbParameter parameter, DataRow row, StatementType statementType, bool whereClause) { }
    protected override string GetParameterName(int parameterOrdinal) => "?";
    protected override string GetParameterName(string parameterName) => "?";
    protected override string GetParameterPlaceholder(int parameterOrdinal) => "?";
    public override string QuoteIdentifier(string unquotedIdentifier) => "[" + unquotedIdentifier + "]";
    public string QuoteIdentifier(string unquotedIdentifier, OleDbConnection connection) => QuoteIdentifier(unquotedIdentifier);
    public override string UnquoteIdentifier(string quotedIdentifier) => quotedIdentifier.StartsWith("[") && quotedIdentifier.EndsWith("]") ? quotedIdentifier.Substring(1, quotedIdentifier.Length - 2) : quotedIdentifier;
    public string UnquoteIdentifier(string quotedIdentifier, OleDbConnection connection) => UnquoteIdentifier(quotedIdentifier);

    public new OleDbCommand GetInsertCommand() => insert ?? (insert = Build(StatementType.Insert));
    public new OleDbCommand GetInsertCommand(bool useColumnsForParameterNames) => GetInsertCommand();
    public new OleDbCommand GetUpdateCommand() => update ?? (update = Build(StatementType.Update));
    public new OleDbCommand GetUpdateCommand(bool useColumnsForParameterNames) => GetUpdateCommand();
    public new OleDbCommand GetDeleteCommand() => delete ?? (delete = Build(StatementType.Delete));
    public new OleDbCommand GetDeleteCommand(bool useColumnsForParameterNames) => GetDeleteCommand();

    public override void RefreshSchema() { insert = update = delete = null; }

    OleDbCommand Build(StatementType kind)
    {
        var select = DataAdapter?.SelectCommand;
        if (select == null) throw new InvalidOperationException("The DataAdapter.SelectCommand property needs to be initialized.");
        var cn = select.Connection;
        if (cn == null) throw new InvalidOperationException("The DataAdapter.SelectCommand.Connection property needs to be initialized.");
        string table = JetSql.SelectTable(select.CommandText);
        if (table == null) throw new InvalidOperationException("Dynamic SQL generation is not supported against multiple base tables.");
        bool closed = cn.State == ConnectionState.Closed;
        if (closed) cn.Open();
        List<string> columns, keys;
        var yesNo = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        try
        {
            // The columns the SELECT returns that are columns of the table.
            var all = cn.Columns(null, table);
            using (var info = cn.Sqlite.CreateCommand())
            {
                info.CommandText = "PRAGMA table_info([" + table + "])";
                using (var r = info.ExecuteReader())
                    while (r.Read())
                        if (JetValue.TypeOf(Convert.ToString(r["type"])) == typeof(bool)) yesNo.Add(Convert.ToString(r["name"]));
            }
            var returned = new List<string>();
            using (var r = select.ExecuteReader(CommandBehavior.SchemaOnly))
                for (int i = 0; i < r.FieldCount; i++) returned.Add(r.GetName(i));
            columns = returned.Where(c => all.Contains(c, StringComparer.OrdinalIgnoreCase)).ToList();
            keys = Key(cn, table).Where(k => columns.Contains(k, StringComparer.OrdinalIgnoreCase)).ToList();
        }
        finally { if (closed) cn.Close(); }
        if (kind != StatementType.Insert && keys.Count == 0)
            throw new InvalidOperationException(string.Format("Dynamic SQL generation for the {0}Command is not supported against a SelectCommand that does not return any key column information.", kind));
        var cmd = new OleDbCommand { Connection = cn, Transaction = select.Transaction };
        string Q(string c) => "[" + c + "]";
        OleDbParameter P(string c, DataRowVersion v)
        {
            var p = new OleDbParameter { ParameterName = "?", SourceColumn = c, SourceVersion = v };
            if (yesNo.Contains(c)) p.OleDbType = OleDbType.Boolean;
            return p;
        }
        switch (kind)
        {
            case StatementType.Insert:
                cmd.CommandText = string.Format("INSERT INTO {0} ({1}) VALUES ({2})", Q(table), string.Join(", ", columns.Select(Q)), string.Join(", ", columns.Select(c => "?")));
                foreach (var c in columns) cmd.Parameters.Add(P(c, DataRowVersion.Current));
                break;
            case StatementType.Update:
                cmd.CommandText = string.Format("UPDATE {0} SET {1} WHERE {2}", Q(table), string.Join(", ", columns.Select(c => Q(c) + " = ?")), string.Join(" AND ", keys.Select(k => Q(k) + " = ?")));
                foreach (var c in columns) cmd.Parameters.Add(P(c, DataRowVersion.Current));
                foreach (var k in keys) cmd.Parameters.Add(P(k, DataRowVersion.Original));
                break;
            default:
                cmd.CommandText = string.Format("DELETE FROM {0} WHERE {1}", Q(table), string.Join(" AND ", keys.Select(k => Q(k) + " = ?")));
                foreach (var k in keys) cmd.Parameters.Add(P(k, DataRowVersion.Original));
                break;
        }
        return cmd;
    }

    /// <summary>The primary key columns of a table, else those of its first unique index.</summary>
    static List<string> Key(OleDbConnection cn, string table)
    {
        var keys = new List<KeyValuePair<int, string>>();
        using (var cmd = cn.Sqlite.CreateCommand())
        {
            cmd.CommandText = "PRAGMA table_info([" + table + "])";
            using (var r = cmd.ExecuteReader())
                while (r.Read())
                    if (Convert.ToInt32(r["pk"]) > 0) keys.Add(new KeyValuePair<int, string>(Convert.ToInt32(r["pk"]), Convert.ToString(r["name"])));
        }
        if (keys.Count > 0) return keys.OrderBy(k => k.Key).Select(k => k.Value).ToList();
        var unique = new List<string>();
        using (var cmd = cn.Sqlite.CreateCommand())
        {
            cmd.CommandText = "PRAGMA index_list([" + table + "])";
            using (var r = cmd.ExecuteReader())
                while (r.Read())
                    if (Convert.ToInt32(r["unique"]) != 0) unique.Add(Convert.ToString(r["name"]));
        }
        // Jet's PrimaryKey index first.
        var first = unique.OrderBy(n => n.EndsWith("_PrimaryKey", StringComparison.OrdinalIgnoreCase) ? 0 : 1).FirstOrDefault();
        if (first == null) return new List<string>();
        var cols = new List<string>();
        using (var cmd = cn.Sqlite.CreateCommand())
        {
            cmd.CommandText = "PRAGMA index_info([" + first + "])";
            using (var r = cmd.ExecuteReader())
                while (r.Read()) cols.Add(Convert.ToString(r["name"]));
        }
        return cols;
    }
}
