// Stands in for System.Data.OleDb.OleDbDataReader with the Jet provider: reads the SQLite result
// and gives each column the .NET type Jet gives its declared type (YESNO -> Boolean, DATETIME ->
// DateTime, LONG/INTEGER/COUNTER -> Int32, SMALLINT -> Int16, DOUBLE -> Double, CURRENCY ->
// Decimal, TEXT/MEMO -> String; see JetValue.TypeOf). Computed columns take the type of their
// values (integers as Int32 when they fit). The rows are read when the command runs, so a reader
// the code leaves open holds no lock on the file (Jet locks pages, SQLite the whole file).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;
using Mono.Data.Sqlite;

public sealed class OleDbDataReader : DbDataReader
{
    readonly string[] names;
    readonly Type[] types;
    readonly List<object[]> rows = new List<object[]>();
    readonly int recordsAffected;
    readonly OleDbConnection closeConnection;
    int current = -1;
    bool closed;

    internal OleDbDataReader(SqliteCommand command, SqliteDataReader reader, OleDbConnection closeConnection, CommandBehavior behavior)
    {
        this.closeConnection = closeConnection;
        try
        {
            int n = reader.FieldCount;
            names = new string[n];
            types = new Type[n];
            for (int i = 0; i < n; i++)
            {
                names[i] = reader.GetName(i);
                string declared = null;
                try { declared = reader.GetDataTypeName(i); } catch (Exception) { }
                types[i] = JetValue.TypeOf(declared);
            }
            if ((behavior & CommandBehavior.SchemaOnly) == 0)
                while (reader.Read())
                {
                    var row = new object[n];
                    for (int i = 0; i < n; i++)
                    {
                        object v = Raw(reader, i);
                        row[i] = types[i] == null ? v : JetValue.FromSqlite(v, types[i]);
                    }
                    rows.Add(row);
                    if ((behavior & CommandBehavior.SingleRow) != 0) break;
                }
            for (int i = 0; i < n; i++)
                if (types[i] == null) types[i] = Computed(i);
            recordsAffected = reader.RecordsAffected;
        }
        catch (SqliteException ex) { throw new OleDbException(ex.Message, -2147467259, ex); }
        finally
        {
            reader.Close();
            command.Dispose();
        }
    }

    /// <summary>What SQLite holds, with Mono.Data.Sqlite's own conversions undone where they fail.</summary>
    static object Raw(SqliteDataReader reader, int i)
    {
        if (reader.IsDBNull(i)) return DBNull.Value;
        try { return reader.GetValue(i); }
        catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException)
        {
            try { return reader.GetString(i); }
            catch (Exception) { return reader.GetDouble(i); }
        }
    }

    /// <summary>The type of a computed column, from its values: one type, a number, or text.</summary>
    Type Computed(int i)
    {
        var seen = rows.Select(r => r[i]).Where(v => !(v is DBNull)).Select(v => v.GetType()).Distinct().ToList();
        Type t;
        if (seen.Count == 0) t = typeof(string);
        else if (seen.Count == 1) t = seen[0];
        else if (seen.All(s => s == typeof(long) || s == typeof(double) || s == typeof(decimal))) t = seen.Contains(typeof(double)) ? typeof(double) : typeof(decimal);
        else t = typeof(string);
        if (t == typeof(long) && rows.All(r => r[i] is DBNull || ((long)r[i] >= int.MinValue && (long)r[i] <= int.MaxValue))) t = typeof(int);
        foreach (var r in rows) r[i] = JetValue.FromSqlite(r[i], t);
        return t;
    }

    public override int FieldCount => names.Length;
    public override int VisibleFieldCount => names.Length;
    public override bool HasRows => rows.Count > 0;
    public override bool IsClosed => closed;
    public override int RecordsAffected => recordsAffected;
    public override int Depth => 0;

    public override object this[int ordinal] => GetValue(ordinal);
    public override object this[string name] => GetValue(GetOrdinal(name));

    public override bool Read()
    {
        if (closed) throw new InvalidOperationException("Invalid attempt to call Read when reader is closed.");
        if (current < rows.Count) current++;
        return current < rows.Count;
    }

    public override bool NextResult()
    {
        current = rows.Count;
        return false;
    }

    public override void Close()
    {
        if (closed) return;
        closed = true;
        closeConnection?.Close();
    }

    protected override void Dispose(bool disposing)
    {
        if (disposing) Close();
        base.Dispose(disposing);
    }

    public override string GetName(int ordinal) => names[ordinal];

    public override int GetOrdinal(string name)
    {
        for (int i = 0; i < names.Length; i++)
            if (string.Equals(names[i], name, StringComparison.OrdinalIgnoreCase)) return i;
        throw new IndexOutOfRangeException(name);
    }

    public override Type GetFieldType(int ordinal) => types[ordinal];

    public override string GetDataTypeName(int ordinal)
    {
        var t = types[ordinal];
        if (t == typeof(bool)) return "DBTYPE_BOOL";
        if (t == typeof(DateTime)) return "DBTYPE_DATE";
        if (t == typeof(int)) return "DBTYPE_I4";
        if (t == typeof(short)) return "DBTYPE_I2";
        if (t == typeof(double)) return "DBTYPE_R8";
        if (t == typeof(decimal)) return "DBTYPE_CY";
        return "DBTYPE_WVARCHAR";
    }

    public override object GetValue(int ordinal)
    {
        if (closed) throw new InvalidOperationException("Invalid attempt to read when reader is closed.");
        if (current < 0 || current >= rows.Count) throw new InvalidOperationException("No data exists for the row/column.");
        return rows[current][ordinal];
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
        var table = new DataTable("SchemaTable");
        table.Columns.Add("ColumnName", typeof(string));
        table.Columns.Add("ColumnOrdinal", typeof(int));
        table.Columns.Add("ColumnSize", typeof(int));
        table.Columns.Add("DataType", typeof(Type));
        table.Columns.Add("AllowDBNull", typeof(bool));
        table.Columns.Add("IsKey", typeof(bool));
        table.Columns.Add("IsUnique", typeof(bool));
        table.Columns.Add("IsLong", typeof(bool));
        table.Columns.Add("IsReadOnly", typeof(bool));
        table.Columns.Add("IsAutoIncrement", typeof(bool));
        for (int i = 0; i < names.Length; i++)
            table.Rows.Add(names[i], i, -1, types[i], true, false, false, false, false, false);
        return table;
    }
}
