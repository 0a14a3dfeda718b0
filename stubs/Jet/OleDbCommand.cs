// Stands in for System.Data.OleDb.OleDbCommand, OleDbParameter(Collection) and OleDbType with the
// Jet provider: the Jet SQL is rewritten (JetSql) and run on the connection's SQLite file; the
// parameters bind by position, as in Jet.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.Linq;
using Mono.Data.Sqlite;

public sealed class OleDbCommand : DbCommand, ICloneable
{
    string commandText = "";
    OleDbConnection connection;
    OleDbTransaction transaction;
    readonly OleDbParameterCollection parameters = new OleDbParameterCollection();

    public OleDbCommand() { }
    public OleDbCommand(string cmdText) { CommandText = cmdText; }
    public OleDbCommand(string cmdText, OleDbConnection connection) { CommandText = cmdText; Connection = connection; }
    public OleDbCommand(string cmdText, OleDbConnection connection, OleDbTransaction transaction)
    {
        CommandText = cmdText;
        Connection = connection;
        Transaction = transaction;
    }

    public override string CommandText { get => commandText; set => commandText = value ?? ""; }
    public override int CommandTimeout { get; set; } = 30;
    public override CommandType CommandType { get; set; } = CommandType.Text;
    public override bool DesignTimeVisible { get; set; }
    public override UpdateRowSource UpdatedRowSource { get; set; } = UpdateRowSource.Both;

    public new OleDbConnection Connection { get => connection; set => connection = value; }
    protected override DbConnection DbConnection { get => connection; set => connection = (OleDbConnection)value; }

    public new OleDbTransaction Transaction { get => transaction; set => transaction = value; }
    protected override DbTransaction DbTransaction { get => transaction; set => transaction = (OleDbTransaction)value; }

    public new OleDbParameterCollection Parameters => parameters;
    protected override DbParameterCollection DbParameterCollection => parameters;

    public override void Cancel() { }
    public override void Prepare() { }

    public new OleDbParameter CreateParameter() => new OleDbParameter();
    protected override DbParameter CreateDbParameter() => CreateParameter();

    public object Clone()
    {
        var c = new OleDbCommand(commandText, connection, transaction) { CommandType = CommandType, CommandTimeout = CommandTimeout };
        foreach (OleDbParameter p in parameters) c.Parameters.Add((OleDbParameter)p.Clone());
        return c;
    }

    OleDbConnection OpenConnection(string method)
    {
        if (connection == null) throw new InvalidOperationException(method + ": Connection property has not been initialized.");
        if (connection.State != ConnectionState.Open)
            throw new InvalidOperationException(method + " requires an open and available Connection. The connection's current state is closed.");
        return connection;
    }

    /// <summary>The SQLite command for this Jet command (null: nothing to run).</summary>
    SqliteCommand Build(string method)
    {
        var cn = OpenConnection(method);
        if (cn.Transaction != null && transaction == null)
            throw new InvalidOperationException(method + " requires the command to have a transaction when the connection assigned to the command is in a pending local transaction.  The Transaction property of the command has not been initialized.");
        if (transaction != null && transaction != cn.Transaction)
            throw new InvalidOperationException("The transaction is either not associated with the current connection or has been completed.");
        string text = commandText;
        if (CommandType == CommandType.TableDirect) text = "SELECT * FROM [" + text + "]";
        else if (CommandType == CommandType.StoredProcedure) text = "SELECT * FROM [" + text + "]";
        JetSql jet;
        try
        {
            jet = JetSql.Rewrite(text, parameters.Cast<OleDbParameter>().Select(p => p.ParameterName).ToList(), cn.Attach, cn.Columns);
        }
        catch (SqliteException ex) { throw new OleDbException(ex.Message, -2147467259, ex); }
        catch (FormatException ex) { throw new OleDbException(ex.Message, -2147217913, ex); }
        if (jet.Sql == null) return null;
        var cmd = cn.Sqlite.CreateCommand();
        cmd.CommandText = jet.Sql;
        if (transaction != null) cmd.Transaction = transaction.Sqlite;
        foreach (int slot in jet.Slots)
        {
            if (slot >= parameters.Count) throw new OleDbException("No value given for one or more required parameters.", -2147217904);
            var p = parameters[slot];
            cmd.Parameters.Add(new SqliteParameter { Value = JetValue.ToSqlite(p.Value, p.OleDbType) });
        }
        return cmd;
    }

    static OleDbException Fail(SqliteException ex) => new OleDbException(ex.Message, -2147467259, ex);

    public override int ExecuteNonQuery()
    {
        using (var cmd = Build("ExecuteNonQuery"))
        {
            if (cmd == null) return 0;
            try { return cmd.ExecuteNonQuery(); }
            catch (SqliteException ex) { throw Fail(ex); }
            catch (FormatException ex) { throw new OleDbException(ex.Message, -2147217913, ex); }
        }
    }

    public override object ExecuteScalar()
    {
        using (var r = ExecuteReader(CommandBehavior.SingleRow))
            return r.Read() && r.FieldCount > 0 ? r.GetValue(0) : null;
    }

    public new OleDbDataReader ExecuteReader() => ExecuteReader(CommandBehavior.Default);

    public new OleDbDataReader ExecuteReader(CommandBehavior behavior)
    {
        var cmd = Build("ExecuteReader");
        if (cmd == null) cmd = connection.Sqlite.CreateCommand();   // a no-op statement: an empty result
        try { return new OleDbDataReader(cmd, cmd.ExecuteReader(), (behavior & CommandBehavior.CloseConnection) != 0 ? connection : null, behavior); }
        catch (SqliteException ex) { cmd.Dispose(); throw Fail(ex); }
        catch (FormatException ex) { cmd.Dispose(); throw new OleDbException(ex.Message, -2147217913, ex); }
    }

    protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) => ExecuteReader(behavior);
}

public sealed class OleDbParameter : DbParameter, ICloneable
{
    string name = "";
    object value;
    OleDbType type = OleDbType.VarWChar;
    bool typeSet;

    public OleDbParameter() { }
    public OleDbParameter(string name, object value) { ParameterName = name; Value = value; }
    public OleDbParameter(string name, OleDbType dataType) { ParameterName = name; OleDbType = dataType; }
    public OleDbParameter(string name, OleDbType dataType, int size) : this(name, dataType) { Size = size; }
    public OleDbParameter(string name, OleDbType dataType, int size, string srcColumn) : this(name, dataType, size) { SourceColumn = srcColumn; }

    public override string ParameterName { get => name; set => name = value ?? ""; }
    public override object Value { get => value; set => this.value = value; }
    public override ParameterDirection Direction { get; set; } = ParameterDirection.Input;
    public override bool IsNullable { get; set; }
    public override int Size { get; set; }
    public override string SourceColumn { get; set; } = "";
    public override bool SourceColumnNullMapping { get; set; }
    public override DataRowVersion SourceVersion { get; set; } = DataRowVersion.Current;
    public byte Precision { get; set; }
    public byte Scale { get; set; }

    public OleDbType OleDbType
    {
        get => typeSet || value == null || value is DBNull ? type : Infer(value);
        set { type = value; typeSet = true; }
    }

    public override DbType DbType
    {
        get
        {
            switch (OleDbType)
            {
                case OleDbType.Boolean: return DbType.Boolean;
                case OleDbType.Date: case OleDbType.DBDate: case OleDbType.DBTimeStamp: return DbType.DateTime;
                case OleDbType.Integer: return DbType.Int32;
                case OleDbType.SmallInt: return DbType.Int16;
                case OleDbType.BigInt: return DbType.Int64;
                case OleDbType.Double: return DbType.Double;
                case OleDbType.Single: return DbType.Single;
                case OleDbType.Currency: case OleDbType.Decimal: case OleDbType.Numeric: return DbType.Decimal;
                case OleDbType.UnsignedTinyInt: return DbType.Byte;
                case OleDbType.Guid: return DbType.Guid;
                case OleDbType.Binary: case OleDbType.VarBinary: case OleDbType.LongVarBinary: return DbType.Binary;
            }
            return DbType.String;
        }
        set
        {
            switch (value)
            {
                case DbType.Boolean: OleDbType = OleDbType.Boolean; break;
                case DbType.Date: case DbType.DateTime: case DbType.DateTime2: OleDbType = OleDbType.Date; break;
                case DbType.Int32: OleDbType = OleDbType.Integer; break;
                case DbType.Int16: OleDbType = OleDbType.SmallInt; break;
                case DbType.Int64: OleDbType = OleDbType.BigInt; break;
                case DbType.Double: OleDbType = OleDbType.Double; break;
                case DbType.Decimal: case DbType.Currency: OleDbType = OleDbType.Decimal; break;
                default: OleDbType = OleDbType.VarWChar; break;
            }
        }
    }

    static OleDbType Infer(object v)
    {
        switch (Type.GetTypeCode(v.GetType()))
        {
            case TypeCode.Boolean: return OleDbType.Boolean;
            case TypeCode.DateTime: return OleDbType.Date;
            case TypeCode.Int16: return OleDbType.SmallInt;
            case TypeCode.Int32: return OleDbType.Integer;
            case TypeCode.Int64: return OleDbType.BigInt;
            case TypeCode.Byte: return OleDbType.UnsignedTinyInt;
            case TypeCode.Double: return OleDbType.Double;
            case TypeCode.Single: return OleDbType.Single;
            case TypeCode.Decimal: return OleDbType.Decimal;
        }
        return v is byte[] ? OleDbType.VarBinary : v is Guid ? OleDbType.Guid : OleDbType.VarWChar;
    }

    public override void ResetDbType() { typeSet = false; type = OleDbType.VarWChar; }

    public object Clone() => new OleDbParameter
    {
        name = name, value = value, type = type, typeSet = typeSet, Direction = Direction, IsNullable = IsNullable, Size = Size,
        SourceColumn = SourceColumn, SourceColumnNullMapping = SourceColumnNullMapping, SourceVersion = SourceVersion,
    };

    public override string ToString() => name;
}

[ListBindable(false)]
public sealed class OleDbParameterCollection : DbParameterCollection
{
    readonly List<OleDbParameter> items = new List<OleDbParameter>();

    public override int Count => items.Count;
    public override object SyncRoot => ((ICollection)items).SyncRoot;
    public override bool IsFixedSize => false;
    public override bool IsReadOnly => false;
    public override bool IsSynchronized => false;

    public new OleDbParameter this[int index] { get => items[index]; set => items[index] = value; }
    public new OleDbParameter this[string parameterName]
    {
        get
        {
            int i = IndexOf(parameterName);
            if (i < 0) throw new IndexOutOfRangeException("An OleDbParameter with ParameterName '" + parameterName + "' is not contained by this OleDbParameterCollection.");
            return items[i];
        }
        set => items[IndexOf(parameterName)] = value;
    }

    public OleDbParameter Add(OleDbParameter value) { items.Add(value); return value; }
    public override int Add(object value) { items.Add((OleDbParameter)value); return items.Count - 1; }
    public OleDbParameter Add(string parameterName, object value) => Add(new OleDbParameter(parameterName, value));
    public OleDbParameter Add(string parameterName, OleDbType oleDbType) => Add(new OleDbParameter(parameterName, oleDbType));
    public OleDbParameter Add(string parameterName, OleDbType oleDbType, int size) => Add(new OleDbParameter(parameterName, oleDbType, size));
    public OleDbParameter Add(string parameterName, OleDbType oleDbType, int size, string sourceColumn) => Add(new OleDbParameter(parameterName, oleDbType, size, sourceColumn));
    public OleDbParameter AddWithValue(string parameterName, object value) => Add(new OleDbParameter(parameterName, value));
    public override void AddRange(Array values) { foreach (object v in values) Add(v); }
    public void AddRange(OleDbParameter[] values) { items.AddRange(values); }

    public override void Clear() => items.Clear();
    public override bool Contains(object value) => items.Contains(value as OleDbParameter);
    public override bool Contains(string value) => IndexOf(value) >= 0;
    public override void CopyTo(Array array, int index) => ((ICollection)items).CopyTo(array, index);
    public override IEnumerator GetEnumerator() => items.GetEnumerator();
    public override int IndexOf(object value) => items.IndexOf(value as OleDbParameter);
    public override int IndexOf(string parameterName) => items.FindIndex(p => string.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase));
    public override void Insert(int index, object value) => items.Insert(index, (OleDbParameter)value);
    public override void Remove(object value) => items.Remove(value as OleDbParameter);
    public override void RemoveAt(int index) => items.RemoveAt(index);
    public override void RemoveAt(string parameterName) => items.RemoveAt(IndexOf(parameterName));
    protected override DbParameter GetParameter(int index) => items[index];
    protected override DbParameter GetParameter(string parameterName) => this[parameterName];
    protected override void SetParameter(int index, DbParameter value) => items[index] = (OleDbParameter)value;
    protected override void SetParameter(string parameterName, DbParameter value) => items[IndexOf(parameterName)] = (OleDbParameter)value;
}

public enum OleDbType
{
    Empty = 0, SmallInt = 2, Integer = 3, Single = 4, Double = 5, Currency = 6, Date = 7, BSTR = 8, IDispatch = 9, Error = 10,
    Boolean = 11, Variant = 12, IUnknown = 13, Decimal = 14, TinyInt = 16, UnsignedTinyInt = 17, UnsignedSmallInt = 18,
    UnsignedInt = 19, BigInt = 20, UnsignedBigInt = 21, Filetime = 64, Guid = 72, Binary = 128, Char = 129, WChar = 130,
    Numeric = 131, DBDate = 133, DBTime = 134, DBTimeStamp = 135, PropVariant = 138, VarNumeric = 139, VarChar = 200,
    LongVarChar = 201, VarWChar = 202, LongVarWChar = 203, VarBinary = 204, LongVarBinary = 205,
}
