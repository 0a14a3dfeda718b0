// Stands in for the COM libraries ADODB (Connection), ADOX (Catalog, Tables, Table, Columns,
// Column, Indexes, Index) and JRO (JetEngine.CompactDatabase) over the Jet stand-in's SQLite
// files: only the members the parts call. The ADO/ADOX interop declarations the parts carried
// (Interop/) are the interfaces these classes implement.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using Mono.Data.Sqlite;

namespace ADODB
{
    /// <summary>The members of ADO's _ADO the classes share (none are called).</summary>
    public interface _ADO { }

    /// <summary>The states of an ADO object that the parts test (Connection.State).</summary>
    public enum ObjectStateEnum { adStateClosed = 0, adStateOpen = 1 }

    /// <summary>An ADO connection to a Jet database: an OleDbConnection underneath.</summary>
    public class Connection : _Connection
    {
        internal readonly OleDbConnection OleDb = new OleDbConnection();

        public string ConnectionString { get; set; } = "";

        public ConnectModeEnum Mode { get; set; }

        /// <summary>adStateClosed (0) or adStateOpen (1).</summary>
        public int State => OleDb.State == System.Data.ConnectionState.Open ? 1 : 0;

        /// <summary>
        /// UserID, Password and Options are ignored in this stub, while ADO's Connection.Open
        /// passes the user name and password on to the provider.
        /// </summary>
        public void Open(string ConnectionString = "", string UserID = "", string Password = "", int Options = -1)
        {
            if (!string.IsNullOrEmpty(ConnectionString)) this.ConnectionString = ConnectionString;
            OleDb.ConnectionString = this.ConnectionString;
            OleDb.Open();
        }

        public void Close()
        {
            if (OleDb.State != System.Data.ConnectionState.Open) throw new InvalidOperationException("Operation is not allowed when the object is closed.");
            OleDb.Close();
        }
    }
}

namespace ADOX
{
    /// <summary>The members of ADOX's _Collection the collections share.</summary>
    public interface _Collection
    {
        int Count { get; }
    }

    public enum DataTypeEnum
    {
        adEmpty = 0, adTinyInt = 16, adSmallInt = 2, adInteger = 3, adBigInt = 20, adUnsignedTinyInt = 17, adUnsignedSmallInt = 18,
        adUnsignedInt = 19, adUnsignedBigInt = 21, adSingle = 4, adDouble = 5, adCurrency = 6, adDecimal = 14, adNumeric = 131,
        adBoolean = 11, adError = 10, adUserDefined = 132, adVariant = 12, adIDispatch = 9, adIUnknown = 13, adGUID = 72,
        adDate = 7, adDBDate = 133, adDBTime = 134, adDBTimeStamp = 135, adBSTR = 8, adChar = 129, adVarChar = 200,
        adLongVarChar = 201, adWChar = 130, adVarWChar = 202, adLongVarWChar = 203, adBinary = 128, adVarBinary = 204,
        adLongVarBinary = 205, adChapter = 136, adFileTime = 64, adPropVariant = 138, adVarNumeric = 139,
    }

    [Flags]
    public enum ColumnAttributesEnum { adColFixed = 1, adColNullable = 2 }

    /// <summary>The tables of a Jet database.</summary>
    public class Catalog
    {
        object active;

        /// <summary>An open ADODB.Connection, or a connection string.</summary>
        public object ActiveConnection
        {
            get => active;
            // A connection string is stored as given and opened only when the Connection property
            // is first used, and the getter returns the string until then. ADOX opens the
            // connection when ActiveConnection is set, so a bad string fails there and the getter
            // returns a Connection object.
            set => active = value;
        }

        public Tables Tables => new Tables(this);

        internal OleDbConnection Connection
        {
            get
            {
                if (active is ADODB.Connection c) return c.OleDb;
                if (active is string s)
                {
                    var c2 = new ADODB.Connection();
                    c2.Open(s);
                    active = c2;
                    return c2.OleDb;
                }
                throw new InvalidOperationException("Operation is not allowed on an object referencing a closed or invalid connection.");
            }
        }

        /// <summary>Makes a new, empty database file and connects to it.</summary>
        public object Create(string ConnectString)
        {
            var probe = new OleDbConnection(ConnectString);
            string path = OleDbConnection.ResolvePath(probe.DataSource);
            if (File.Exists(path)) throw new OleDbException("Database already exists.", -2147217897);
            using (var c = new SqliteConnection("Data Source=" + path + ";Version=3"))
            {
                c.Open();
                using (var cmd = c.CreateCommand()) { cmd.CommandText = "PRAGMA user_version = 0; VACUUM"; cmd.ExecuteNonQuery(); }
            }
            var cn = new ADODB.Connection();
            cn.Open(ConnectString);
            active = cn;
            return cn;
        }
    }

    public class Tables : _Collection, IEnumerable
    {
        readonly Catalog catalog;

        internal Tables(Catalog catalog) { this.catalog = catalog; }

        /// <summary>
        /// This lists only user tables and skips SQLite's own. ADOX's Tables on a Jet database also
        /// contains the MSys system tables and saved queries.
        /// </summary>
        List<string> Names()
        {
            var l = new List<string>();
            using (var r = new OleDbCommand("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite!_%' ESCAPE '!' ORDER BY name", catalog.Connection).ExecuteReader())
                while (r.Read()) l.Add(r.GetString(0));
            return l;
        }

        public int Count => Names().Count;

        public Table this[object Item]
        {
            get
            {
                var names = Names();
                string name = Item is string s ? names.FirstOrDefault(n => string.Equals(n, s, StringComparison.OrdinalIgnoreCase)) : names[Convert.ToInt32(Item)];
                if (name == null) throw new IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.");
                return Table.Read(catalog, name);
            }
        }

        public IEnumerator GetEnumerator() => Names().Select(n => Table.Read(catalog, n)).GetEnumerator();

        /// <summary>Creates the table in the database, with its columns and indexes.</summary>
        public void Append(object Item)
        {
            var t = Item as Table ?? throw new ArgumentException("Arguments are of the wrong type, are out of acceptable range, or are in conflict with one another.");
            var cn = catalog.Connection;
            var defs = t.Columns.Items.Select(c => "[" + c.Name + "] " + Column.Declared(c) + ((c.Attributes & ColumnAttributesEnum.adColNullable) == 0 ? " NOT NULL" : "")).ToList();
            var primary = t.Indexes.Items.Where(i => i.PrimaryKey).ToList();
            if (primary.Count > 0)
                defs.Add(string.Format("PRIMARY KEY ({0})", string.Join(", ", primary.SelectMany(i => i.Columns.Items).Select(c => "[" + c.Name + "]").Distinct())));
            new OleDbCommand(string.Format("CREATE TABLE [{0}] ({1})", t.Name, string.Join(", ", defs)), cn).ExecuteNonQuery();
            foreach (var i in t.Indexes.Items.Where(i => !i.PrimaryKey))
                new OleDbCommand(string.Format("CREATE {0}INDEX [{1}] ON [{2}] ({3})", i.Unique ? "UNIQUE " : "", i.Name, t.Name,
                    string.Join(", ", i.Columns.Items.Select(c => "[" + c.Name + "]"))), cn).ExecuteNonQuery();
            t.ParentCatalog = catalog;
        }

        public void Delete(object Item) => new OleDbCommand("DROP TABLE [" + this[Item].Name + "]", catalog.Connection).ExecuteNonQuery();
    }

    public class Table
    {
        public string Name { get; set; } = "";
        public Catalog ParentCatalog { get; set; }
        /// <summary>
        /// The type is always "TABLE" in this stub. ADOX reports other values, such as "SYSTEM
        /// TABLE", "ACCESS TABLE" or "VIEW", for Jet's system tables and queries.
        /// </summary>
        public string Type => "TABLE";
        public ColumnList Columns { get; } = new ColumnList();
        public IndexList Indexes { get; } = new IndexList();

        internal static Table Read(Catalog catalog, string name)
        {
            var t = new Table { Name = name, ParentCatalog = catalog };
            var cn = catalog.Connection.Sqlite;
            var pk = new List<string>();
            using (var cmd = cn.CreateCommand())
            {
                cmd.CommandText = "PRAGMA table_info([" + name + "])";
                using (var r = cmd.ExecuteReader())
                    while (r.Read())
                    {
                        var c = Column.FromDeclared(Convert.ToString(r["name"]), Convert.ToString(r["type"]), Convert.ToInt32(r["notnull"]) != 0);
                        c.ParentCatalog = catalog;
                        t.Columns.Items.Add(c);
                        if (Convert.ToInt32(r["pk"]) > 0) pk.Add(c.Name);
                    }
            }
            bool pkIndexed = false;
            var indexes = new List<Tuple<string, bool, string>>();
            using (var cmd = cn.CreateCommand())
            {
                cmd.CommandText = "PRAGMA index_list([" + name + "])";
                using (var r = cmd.ExecuteReader())
                    while (r.Read()) indexes.Add(Tuple.Create(Convert.ToString(r["name"]), Convert.ToInt32(r["unique"]) != 0, Convert.ToString(r["origin"])));
            }
            foreach (var x in indexes)
            {
                var i = new Index { Unique = x.Item2 };
                string prefix = name + "_";
                i.Name = x.Item3 == "pk" ? "PrimaryKey" : x.Item1.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) ? x.Item1.Substring(prefix.Length) : x.Item1;
                i.PrimaryKey = x.Item3 == "pk" || (pk.Count == 0 && x.Item2 && string.Equals(i.Name, "PrimaryKey", StringComparison.OrdinalIgnoreCase));
                pkIndexed |= x.Item3 == "pk";
                using (var cmd = cn.CreateCommand())
                {
                    cmd.CommandText = "PRAGMA index_info([" + x.Item1 + "])";
                    using (var r = cmd.ExecuteReader())
                        while (r.Read()) i.Columns.Append(Convert.ToString(r["name"]));
                }
                t.Indexes.Items.Add(i);
            }
            if (pk.Count > 0 && !pkIndexed)
            {
                // An INTEGER PRIMARY KEY has no index of its own in SQLite.
                var i = new Index { Name = "PrimaryKey", PrimaryKey = true, Unique = true };
                foreach (var c in pk) i.Columns.Append(c);
                t.Indexes.Items.Insert(0, i);
            }
            return t;
        }
    }

    public class Column
    {
        public string Name { get; set; } = "";
        public DataTypeEnum Type { get; set; } = DataTypeEnum.adVarWChar;
        public int DefinedSize { get; set; }
        public int Precision { get; set; }
        public byte NumericScale { get; set; }
        public ColumnAttributesEnum Attributes { get; set; }
        public Catalog ParentCatalog { get; set; }

        internal static Column FromDeclared(string name, string declared, bool notNull)
        {
            var c = new Column { Name = name, Attributes = notNull ? 0 : ColumnAttributesEnum.adColNullable };
            string d = declared.ToUpperInvariant();
            int open = d.IndexOf('(');
            int size = 0;
            if (open > 0)
            {
                int.TryParse(new string(d.Substring(open + 1).TakeWhile(char.IsDigit).ToArray()), out size);
                d = d.Substring(0, open);
            }
            d = d.Trim().Split(' ')[0];
            switch (d)
            {
                case "TEXT": case "VARCHAR": case "NVARCHAR": case "CHAR": case "NCHAR": case "STRING": case "ALPHANUMERIC":
                    c.Type = DataTypeEnum.adVarWChar; c.DefinedSize = size > 0 ? size : 255; break;
                case "MEMO": case "LONGTEXT": case "LONGCHAR": case "NOTE": case "NTEXT": case "":
                    c.Type = DataTypeEnum.adLongVarWChar; break;
                case "BIT": case "YESNO": case "BOOLEAN": case "BOOL": case "LOGICAL":
                    c.Type = DataTypeEnum.adBoolean; c.Attributes |= ColumnAttributesEnum.adColFixed; break;
                case "BYTE": case "TINYINT":
                    c.Type = DataTypeEnum.adUnsignedTinyInt; c.Attributes |= ColumnAttributesEnum.adColFixed; break;
                case "SMALLINT": case "SHORT": case "INT2":
                    c.Type = DataTypeEnum.adSmallInt; c.Attributes |= ColumnAttributesEnum.adColFixed; break;
                case "SINGLE": case "REAL": case "FLOAT4":
                    c.Type = DataTypeEnum.adSingle; c.Attributes |= ColumnAttributesEnum.adColFixed; break;
                case "DOUBLE": case "FLOAT": case "FLOAT8": case "NUMBER":
                    c.Type = DataTypeEnum.adDouble; c.Attributes |= ColumnAttributesEnum.adColFixed; break;
                case "CURRENCY": case "MONEY":
                    c.Type = DataTypeEnum.adCurrency; c.Attributes |= ColumnAttributesEnum.adColFixed; break;
                case "DECIMAL": case "NUMERIC": case "DEC":
                    c.Type = DataTypeEnum.adNumeric; c.Precision = size > 0 ? size : 18; c.Attributes |= ColumnAttributesEnum.adColFixed; break;
                case "DATETIME": case "DATE": case "TIME": case "TIMESTAMP":
                    c.Type = DataTypeEnum.adDate; c.Attributes |= ColumnAttributesEnum.adColFixed; break;
                case "GUID": case "UNIQUEIDENTIFIER":
                    c.Type = DataTypeEnum.adGUID; c.Attributes |= ColumnAttributesEnum.adColFixed; break;
                case "BLOB": case "OLEOBJECT": case "LONGBINARY": case "IMAGE": case "GENERAL":
                    c.Type = DataTypeEnum.adLongVarBinary; break;
                case "BINARY": case "VARBINARY":
                    c.Type = DataTypeEnum.adVarBinary; c.DefinedSize = size > 0 ? size : 510; break;
                case "BIGINT": case "INT8":
                    c.Type = DataTypeEnum.adBigInt; c.Attributes |= ColumnAttributesEnum.adColFixed; break;
                default:   // INTEGER, INT, LONG, COUNTER ...
                    c.Type = DataTypeEnum.adInteger; c.Attributes |= ColumnAttributesEnum.adColFixed; break;
            }
            return c;
        }

        /// <summary>The Jet type name declared in SQLite for an ADOX column.</summary>
        internal static string Declared(Column c)
        {
            switch (c.Type)
            {
                case DataTypeEnum.adVarWChar: case DataTypeEnum.adWChar: case DataTypeEnum.adVarChar: case DataTypeEnum.adChar: case DataTypeEnum.adBSTR:
                    return string.Format("TEXT({0}) COLLATE NOCASE", c.DefinedSize > 0 ? c.DefinedSize : 255);
                case DataTypeEnum.adLongVarWChar: case DataTypeEnum.adLongVarChar: return "MEMO COLLATE NOCASE";
                case DataTypeEnum.adBoolean: return "YESNO";
                case DataTypeEnum.adUnsignedTinyInt: case DataTypeEnum.adTinyInt: return "BYTE";
                case DataTypeEnum.adSmallInt: return "SMALLINT";
                case DataTypeEnum.adBigInt: return "BIGINT";
                case DataTypeEnum.adSingle: return "SINGLE";
                case DataTypeEnum.adDouble: return "DOUBLE";
                case DataTypeEnum.adCurrency: return "CURRENCY";
                case DataTypeEnum.adNumeric: case DataTypeEnum.adDecimal: return string.Format("DECIMAL({0},{1})", c.Precision > 0 ? c.Precision : 18, c.NumericScale);
                case DataTypeEnum.adDate: case DataTypeEnum.adDBDate: case DataTypeEnum.adDBTimeStamp: case DataTypeEnum.adDBTime: return "DATETIME";
                case DataTypeEnum.adGUID: return "GUID";
                case DataTypeEnum.adLongVarBinary: return "LONGBINARY";
                case DataTypeEnum.adVarBinary: case DataTypeEnum.adBinary: return "BINARY";
            }
            return "LONG";
        }
    }

    public class Index
    {
        public string Name { get; set; } = "";
        public bool PrimaryKey { get; set; }
        public bool Unique { get; set; }
        public ColumnList Columns { get; } = new ColumnList();
    }

    /// <summary>The columns of a table or an index.</summary>
    public class ColumnList : Columns
    {
        internal readonly List<Column> Items = new List<Column>();

        public int Count => Items.Count;

        public Column this[object Item] =>
            Item is string s ? Items.FirstOrDefault(c => string.Equals(c.Name, s, StringComparison.OrdinalIgnoreCase)) ?? throw new IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
            : Items[Convert.ToInt32(Item)];

        public IEnumerator GetEnumerator() => Items.GetEnumerator();

        /// <summary>A Column (its own type wins), or a name with a type and size.</summary>
        public void Append(object Item, DataTypeEnum Type = DataTypeEnum.adVarWChar, int DefinedSize = 0)
        {
            Items.Add(Item as Column ?? new Column { Name = Convert.ToString(Item), Type = Type, DefinedSize = DefinedSize, Attributes = ColumnAttributesEnum.adColNullable });
        }
    }

    /// <summary>The indexes of a table.</summary>
    public class IndexList : Indexes
    {
        internal readonly List<Index> Items = new List<Index>();

        public int Count => Items.Count;

        public Index this[object Item] =>
            Item is string s ? Items.FirstOrDefault(i => string.Equals(i.Name, s, StringComparison.OrdinalIgnoreCase)) ?? throw new IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
            : Items[Convert.ToInt32(Item)];

        public IEnumerator GetEnumerator() => Items.GetEnumerator();

        /// <summary>An Index, or a name with its column name(s).</summary>
        public void Append(object Item, object Columns = null)
        {
            var i = Item as Index;
            if (i == null)
            {
                i = new Index { Name = Convert.ToString(Item) };
                var cols = Columns is string one ? new[] { one } : (Columns as IEnumerable)?.Cast<object>().Select(Convert.ToString) ?? Enumerable.Empty<string>();
                foreach (var c in cols) i.Columns.Append(c);
            }
            Items.Add(i);
        }
    }
}

namespace JRO
{
    /// <summary>Jet's compact: a fresh copy of the source file, written by SQLite's VACUUM INTO.</summary>
    public class JetEngine
    {
        /// <summary>
        /// Only the Data Source of each connection string is used. JRO's CompactDatabase also
        /// applies destination settings such as Jet OLEDB:Engine Type or a new database password,
        /// which this stub ignores.
        /// </summary>
        public void CompactDatabase(string SourceConnection, string Destconnection)
        {
            string source = OleDbConnection.ResolvePath(new OleDbConnection(SourceConnection).DataSource);
            string dest = OleDbConnection.ResolvePath(new OleDbConnection(Destconnection).DataSource);
            if (!File.Exists(source)) throw new OleDbException(string.Format("Could not find file '{0}'.", source), -2147467259);
            if (File.Exists(dest)) throw new OleDbException("Database already exists.", -2147217897);
            using (var c = new SqliteConnection("Data Source=" + source + ";Version=3;FailIfMissing=True"))
            {
                c.Open();
                using (var cmd = c.CreateCommand())
                {
                    cmd.CommandText = "VACUUM INTO ?";
                    cmd.Parameters.Add(new SqliteParameter { Value = dest });
                    cmd.ExecuteNonQuery();
                }
            }
        }
    }
}
