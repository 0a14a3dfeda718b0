// Stands in for System.Data.OleDb.OleDbDataReader with the Jet provider: reads the SQLite result
// and gives each column the .NET type Jet gives its declared type (YESNO -> Boolean, DATETIME ->
// DateTime, LONG/INTEGER/COUNTER -> Int32, SMALLINT -> Int16, DOUBLE -> Double, CURRENCY ->
// Decimal, TEXT/MEMO -> String; see JetValue.TypeOf). Computed columns take the type of their first
// value (integers as Int32 when they fit).
using System;
using System.Collections;
using System.Data;
using System.Data.Common;
using Mono.Data.Sqlite;

public sealed class OleDbDataReader : DbDataReader
{
    readonly SqliteCommand command;
    readonly SqliteDataReader reader;
    readonly OleDbConnection closeConnection;
    Type[] types;
    bool closed;

    internal OleDbDataReader(SqliteCommand command, SqliteDataReader reader, OleDbConnection closeConnection)
    {
        this.command = command;
        this.reader = reader;
        this.closeConnection = closeConnection;
        Types();
    }

    void Types()
    {
        types = new Type[reader.FieldCount];
        for (int i = 0; i < types.Length; i++)
        {
            string declared = null;
            try { declared = reader.GetDataTypeName(i); } catch (Exception) { }
            types[i] = JetValue.TypeOf(declared);
        }
    }

    /// <summary>The type of a computed column, from the value SQLite has for the current row.</summary>
    Type Computed(int i)
    {
        Type t;
        try { t = reader.GetFieldType(i); } catch (Exception) { t = typeof(string); }
        if (t == typeof(long)) return typeof(int);
        if (t == typeof(object) || t == typeof(DBNull) || t == null) return typeof(string);
        return t;
    }

    public override int FieldCount => reader.FieldCount;
    public override int VisibleFieldCount => reader.FieldCount;
    public override bool HasRows => reader.HasRows;
    public override bool IsClosed => closed;
    public override int RecordsAffected => reader.RecordsAffected;
    public override int Depth => 0;

    public override object this[int ordinal] => GetValue(ordinal);
    public override object this[string name] => GetValue(GetOrdinal(name));

    public override bool Read()
    {
        try { return reader.Read(); }
        catch (SqliteException ex) { throw new OleDbException(ex.Message, -2147467259, ex); }
    }

    public override bool NextResult()
    {
        bool more = reader.NextResult();
        if (more) Types();
        return more;
    }

    public override void Close()
    {
        if (closed) return;
        closed = true;
        reader.Close();
        command.Dispose();
        closeConnection?.Close();
    }

    protected override void Dispose(bool disposing)
    {
        if (disposing) Close();
        base.Dispose(disposing);
    }

    public override string GetName(int ordinal) => reader.GetName(ordinal);

    public override int GetOrdinal(string name)
    {
        for (int i = 0; i < reader.FieldCount; i++)
            if (string.Equals(reader.GetName(i), name, StringComparison.OrdinalIgnoreCase)) return i;
        throw new IndexOutOfRangeException(name);
    }

    public override Type GetFieldType(int ordinal) => types[ordinal] ?? Computed(ordinal);

    public override string GetDataTypeName(int ordinal)
    {
        var t = GetFieldType(ordinal);
        if (t == typeof(bool)) return "DBTYPE_BOOL";
        if (t == typeof(DateTime)) return "DBTYPE_DATE";
        if (t == typeof(int)) return "DBTYPE_I4";
        if (t == typeof(short)) return "DBTYPE_I2";
        if (t == typeof(double)) return "DBTYPE_R8";
        if (t == typeof(decimal)) return "DBTYPE_CY";
        return "DBTYPE_WVARCHAR";
    }

    /// <summary>What SQLite holds, with Mono.Data.Sqlite's own conversions undone where they fail.</summary>
    object Raw(int i)
    {
        if (reader.IsDBNull(i)) return DBNull.Value;
        try { return reader.GetValue(i); }
        catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException)
        {
            try { return reader.GetString(i); }
            catch (Exception) { return reader.GetDouble(i); }
        }
    }

    public override object GetValue(int ordinal)
    {
        object v = Raw(ordinal);
        if (v is DBNull) return v;
        var t = types[ordinal];
        if (t == null)
        {
            if (v is long l && l >= int.MinValue && l <= int.MaxValue) return (int)l;
            return v;
        }
        return JetValue.FromSqlite(v, t);
    }

    public override int GetValues(object[] values)
    {
        int n = Math.Min(values.Length, FieldCount);
        for (int i = 0; i < n; i++) values[i] = GetValue(i);
        return n;
    }

    public override bool IsDBNull(int ordinal) => GetValue(ordinal) is DBNull;

    T Get<T>(int i)
    {
        object v = GetValue(i);
        if (v is T t) return t;
        if (v is DBNull) throw new InvalidCastException("Specified cast is not valid.");
        return (T)Convert.ChangeType(v, typeof(T), System.Globalization.CultureInfo.InvariantCulture);
    }

    public override bool GetBoolean(int ordinal) => Get<bool>(ordinal);
    public override byte GetByte(int ordinal) => Get<byte>(ordinal);
    public override char GetChar(int ordinal) => Get<string>(ordinal)[0];
    public override DateTime GetDateTime(int ordinal) => Get<DateTime>(ordinal);
    public override decimal GetDecimal(int ordinal) => Get<decimal>(ordinal);
    public override double GetDouble(int ordinal) => Get<double>(ordinal);
    public override float GetFloat(int ordinal) => Get<float>(ordinal);
    public override Guid GetGuid(int ordinal) => new Guid(Get<string>(ordinal));
    public override short GetInt16(int ordinal) => Get<short>(ordinal);
    public override int GetInt32(int ordinal) => Get<int>(ordinal);
    public override long GetInt64(int ordinal) => Get<long>(ordinal);

    public override string GetString(int ordinal)
    {
        object v = GetValue(ordinal);
        if (v is string s) return s;
        throw new InvalidCastException("Specified cast is not valid.");
    }

    public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length)
    {
        var b = Get<byte[]>(ordinal);
        if (buffer == null) return b.Length;
        int n = (int)Math.Max(0, Math.Min(length, b.Length - dataOffset));
        Array.Copy(b, dataOffset, buffer, bufferOffset, n);
        return n;
    }

    public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length)
    {
        var s = GetString(ordinal);
        if (buffer == null) return s.Length;
        int n = (int)Math.Max(0, Math.Min(length, s.Length - dataOffset));
        s.CopyTo((int)dataOffset, buffer, bufferOffset, n);
        return n;
    }

    public override IEnumerator GetEnumerator() => new DbEnumerator(this);

    public override DataTable GetSchemaTable()
    {
        var table = reader.GetSchemaTable();
        if (table == null) return null;
        table.Columns["DataType"].ReadOnly = false;
        for (int i = 0; i < table.Rows.Count && i < FieldCount; i++) table.Rows[i]["DataType"] = GetFieldType(i);
        return table;
    }
}
