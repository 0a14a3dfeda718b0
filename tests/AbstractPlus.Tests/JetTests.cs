using System;
using System.Data;
using System.IO;
using System.Linq;
using Xunit;

namespace AbstractPlus.Tests
{
    /// <summary>The Jet stand-in (stubs/Jet) with statements copied from the parts.</summary>
    public class JetTests : IDisposable
    {
        readonly string dir = Path.Combine(Path.GetTempPath(), "JetTests" + Guid.NewGuid().ToString("N"));

        public JetTests() { Directory.CreateDirectory(dir); }

        public void Dispose() { Directory.Delete(dir, true); }

        /// <summary>An empty database (an empty file is an empty SQLite database), opened, with the given Jet DDL run.</summary>
        OleDbConnection Database(string name, params string[] sql)
        {
            File.WriteAllBytes(Path.Combine(dir, name), new byte[0]);
            var cn = new OleDbConnection(string.Format(@"Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Jet OLEDB:Database Password=pw;", Path.Combine(dir, name).Replace('/', '\\')));
            cn.Open();
            foreach (var s in sql) new OleDbCommand(s, cn).ExecuteNonQuery();
            return cn;
        }

        static object Scalar(OleDbConnection cn, string sql) => new OleDbCommand(sql, cn).ExecuteScalar();

        [Fact]
        public void AdapterAndCommandBuilderRoundTripWithJetTypes()
        {
            // DataManager.19.vb CreateAuditTable's DDL, DBManager.13.vb's adapter and builder.
            using (var cn = Database("AbsPlus.mdb",
                "CREATE TABLE [Abstracts] ([AbsRefID] Integer,[NameX] Text(50),[Completed] YesNo,[DateCreated] DateTime,[Seq] SmallInt,[Note] Memo,[Hidden] YesNo NOT NULL DEFAULT 0);",
                "CREATE INDEX PrimaryKey ON [Abstracts] ([AbsRefID]) WITH PRIMARY"))
            {
                var Abs = new OleDbDataAdapter("SELECT * FROM Abstracts WHERE 1=2", cn);
                var cbABS = new OleDbCommandBuilder(Abs);
                var dt = new DataTable();
                Abs.Fill(dt);
                Assert.Equal(new[] { typeof(int), typeof(string), typeof(bool), typeof(DateTime), typeof(short), typeof(string) },
                    new[] { 0, 1, 2, 3, 4, 5 }.Select(i => dt.Columns[i].DataType));
                dt.Rows.Add(7, "Smith", true, new DateTime(2020, 1, 16, 10, 0, 0), (short)2, null, null);   // a Null Yes/No is stored as No
                Abs.InsertCommand = cbABS.GetInsertCommand();
                Assert.Equal(1, Abs.Update(dt));

                var da = new OleDbDataAdapter("SELECT * FROM Abstracts WHERE AbsRefID = ?", cn);
                da.SelectCommand.Parameters.AddWithValue("@AbsRefID", 7);
                new OleDbCommandBuilder(da);
                var back = new DataTable();
                da.Fill(back);
                var row = back.Rows[0];
                Assert.True((bool)row["Completed"]);
                Assert.False((bool)row["Hidden"]);
                Assert.Equal(new DateTime(2020, 1, 16, 10, 0, 0), (DateTime)row["DateCreated"]);
                row["NameX"] = "Smythe";
                da.Update(back);
                Assert.Equal("Smythe", Scalar(cn, "SELECT NameX FROM Abstracts WHERE AbsRefID = 7"));
                back.Rows[0].Delete();
                da.Update(back);
                Assert.Equal(0, Scalar(cn, "SELECT COUNT(*) FROM Abstracts"));
            }
        }

        [Fact]
        public void RolledBackTransactionLeavesTheRows()
        {
            using (var cn = Database("AbsPlus.mdb", "CREATE TABLE Abstracts (AbsRefID Long)", "INSERT INTO Abstracts VALUES (1)"))
            {
                var tran = cn.BeginTransaction();
                new OleDbCommand("DELETE * FROM Abstracts", cn, tran).ExecuteNonQuery();   // DataManager.14.vb
                Assert.Equal(0, new OleDbCommand("SELECT COUNT(*) FROM Abstracts", cn, tran).ExecuteScalar());
                // As with Jet, a command on the connection must take part in its pending transaction.
                Assert.Throws<InvalidOperationException>(() => Scalar(cn, "SELECT COUNT(*) FROM Abstracts"));
                tran.Rollback();
                Assert.Equal(1, Scalar(cn, "SELECT COUNT(*) FROM Abstracts"));
            }
        }

        [Fact]
        public void JetFunctionsAndLiterals()
        {
            using (var cn = Database("Local.mdb",
                "CREATE TABLE DoctorQuery (DOCID Long, Lastname Text(30), Firstname Text(30), ADDRESSNAME Text(30), ADDRESS1 Text(30), ADDRESS2 Text(30), CITY Text(20), STATE Text(2), ZIPCODE Text(9), Specialty Text(10), NPICode Text(10))",
                "INSERT INTO DoctorQuery (DOCID, Lastname, Firstname, ADDRESS1, CITY, STATE) VALUES (1, 'Smith ', 'Ann', '1 Main St', 'Baton Rouge', 'LA')",
                "INSERT INTO DoctorQuery (DOCID, ADDRESSNAME) VALUES (2, 'Clinic')",
                "CREATE TABLE Abstracts (AbsRefID Long, NameX Text(30), DxDate Text(8), DateCreated DateTime, DateOffLoaded DateTime, Completed Text(1), Sex Text(1), CaseFound Long, CountAsNotReported Long)",
                "INSERT INTO Abstracts (AbsRefID, NameX, DxDate, DateCreated, Completed, Sex, CaseFound) VALUES (1, 'Smith', '20200115', #01/16/2020 10:00:00#, '1', '2', 1)",
                "INSERT INTO Abstracts (AbsRefID, CaseFound, CountAsNotReported) VALUES (2, 2, 1)",
                "CREATE TABLE MType_ChangeLog (GROUPID Long, DATERECORDED DateTime)",
                "CREATE TABLE Field_Value_Clear (NAACCRItemNumber Long, IsActive YesNo)",
                "INSERT INTO Field_Value_Clear VALUES (10, True)",
                "INSERT INTO Field_Value_Clear VALUES (20, False)",
                "CREATE TABLE Naaccrrecvertab ([Value] Text(3))",
                "INSERT INTO Naaccrrecvertab VALUES ('180')",
                "INSERT INTO Naaccrrecvertab VALUES ('210')"))
            {
                // IIF, one-argument ISNULL, Trim and + joining text (DataManager.15.vb:311).
                var names = new DataTable();
                new OleDbDataAdapter("SELECT DoctorQuery.DOCID, IIF(ISNULL(Trim([Lastname]) + ', ' + Trim([Firstname])), Trim(ADDRESSNAME), Trim([Lastname]) + ', ' + Trim([Firstname])) AS Name, IIF(ISNULL(Trim(ADDRESS1)), '', Trim(ADDRESS1)) + ', ' + IIF(ISNULL(Trim(ADDRESS2)), '', Trim(ADDRESS2)) + ' ' + IIF(ISNULL(Trim(CITY)), '', Trim(CITY)) + ', ' + IIF(ISNULL(Trim(STATE)), '', Trim(STATE)) +' ' + IIF(ISNULL(Trim(ZIPCODE)), '', Trim(ZIPCODE)) as Address, Specialty, NPICode FROM DoctorQuery ORDER BY DOCID", cn).Fill(names);
                Assert.Equal("Smith, Ann", names.Rows[0]["Name"]);
                Assert.Equal("1 Main St,  Baton Rouge, LA ", names.Rows[0]["Address"]);
                Assert.Equal("Clinic", names.Rows[1]["Name"]);

                // mid() and Format(date, "YYYY/MM/DD") (DBManager.vb:480); #date# literal in a criterion.
                using (var r = new OleDbCommand("SELECT mid(DxDate,1,4) + '/' + mid(DxDate,5,2) + '/' + mid(DxDate, 7,2) as DxDate, Format(DateCreated, \"YYYY/MM/DD\") as DateCreated FROM Abstracts WHERE DateCreated >= #1/16/2020 00:00:00# AND DateCreated <= #1/16/2020 23:59:58#", cn).ExecuteReader())
                {
                    Assert.True(r.Read());
                    Assert.Equal("2020/01/15", r.GetString(0));
                    Assert.Equal("2020/01/16", r.GetString(1));
                }
                // An alias used by a later item, / dividing as a fraction (DataManager.14.vb:371).
                var rate = new DataTable();
                new OleDbDataAdapter("SELECT COUNT(*) AS GrandTotal, (SELECT COUNT(AbsRefID) FROM Abstracts WHERE CaseFound = 1 ) AS Reported, (Reported/GrandTotal) As Percentage FROM Abstracts WHERE(CaseFound = 1 Or (CaseFound = 2 AND CountAsNotReported = 1))", cn).Fill(rate);
                Assert.Equal(0.5, rate.Rows[0]["Percentage"]);

                // isnull(x) = false (CompletionReport.vb), Switch (OpenFind.vb).
                Assert.Equal(0, Scalar(cn, "SELECT COUNT(*) FROM Abstracts WHERE completed = '1' AND isnull(dateoffloaded) = false"));
                Assert.Equal("Female", Scalar(cn, "SELECT Switch(Sex = '1','Male',Sex='2','Female',Sex='9','Not Stated/Unknown') FROM Abstracts"));
                var find = new OleDbCommand("SELECT COUNT(*) FROM Abstracts WHERE AbsRefID = 1 AND IIf(ISNULL(NameX), '', Trim$(NameX) = ?)", cn);   // OpenCaseFinding.vb:138
                find.Parameters.Add(new OleDbParameter("@MedRecNum", "SMITH"));
                Assert.Equal(1, find.ExecuteScalar());

                // IIF(ISNULL(MAX())) (DataManager.21.vb:56), then DATEADD/NOW (DataManager.21.vb:216).
                Assert.Equal(1, Scalar(cn, "SELECT  IIF(ISNULL(MAX(GROUPID)),1, MAX(GROUPID)+1 ) AS GID FROM MType_ChangeLog"));
                var old = new OleDbCommand("INSERT INTO MType_ChangeLog VALUES (1, ?)", cn);
                old.Parameters.AddWithValue("@DateRecorded", DateTime.Now.AddMonths(-7) + "");   // a date as text (DataManager.21.vb:277)
                old.ExecuteNonQuery();
                new OleDbCommand("INSERT INTO MType_ChangeLog VALUES (2, Now())", cn).ExecuteNonQuery();
                Assert.Equal(1, new OleDbCommand("DELETE FROM MTYPE_CHANGELOG WHERE DATERECORDED <= DATEADD (\"M\",-6, NOW())", cn).ExecuteNonQuery());

                // True (DataManager.21.vb:604), TOP n (DataManager.20.vb:269), ALTER DATABASE PASSWORD (004 DataManager.vb:417).
                Assert.Equal(10, Scalar(cn, "SELECT NAACCRItemNumber FROM Field_Value_Clear WHERE IsActive=True  ORDER BY NAACCRItemNumber"));
                Assert.Equal("210", Scalar(cn, "SELECT TOP 1 Value FROM Naaccrrecvertab ORDER BY VALUE DESC"));
                Assert.Equal(0, new OleDbCommand("ALTER DATABASE PASSWORD [new] NULL", cn).ExecuteNonQuery());
            }
        }

        [Fact]
        public void ParametersBindByPositionAndTextComparesWithoutCase()
        {
            using (var cn = Database("AbsPlus.mdb",
                "CREATE TABLE AutoupdateLog (ID Counter, IsCustomPackage YesNo, PackageVersion Text(20), CONSTRAINT PK PRIMARY KEY (ID))"))
            {
                // The named parameters of UpdatePackageDAO.cs bind in order; @@IDENTITY gives the counter.
                var ins = new OleDbCommand("INSERT INTO AutoupdateLog (IsCustomPackage, PackageVersion) VALUES (@IsCustomPackage, @PackageVersion)", cn);
                ins.Parameters.Add(new OleDbParameter("@IsCustomPackage", true));
                ins.Parameters.Add(new OleDbParameter("@PackageVersion", "21.1"));
                ins.ExecuteNonQuery();
                ins.Parameters[1].Value = "21.2";
                ins.ExecuteNonQuery();
                Assert.Equal(2, Scalar(cn, "SELECT @@IDENTITY"));
                var sel = new OleDbCommand("SELECT TOP 1 * FROM AutoupdateLog WHERE IsCustomPackage = @IsCustomPackage ORDER BY ID DESC", cn);
                sel.Parameters.Add(new OleDbParameter("@IsCustomPackage", true));
                using (var r = sel.ExecuteReader())
                {
                    Assert.True(r.Read());
                    Assert.Equal("21.2", r["PackageVersion"]);
                    Assert.False(r.Read());
                }
                var q = new OleDbCommand("SELECT COUNT(*) FROM AutoupdateLog WHERE PackageVersion = ? AND ID = ?", cn);
                q.Parameters.AddWithValue("@x", "21.1");
                q.Parameters.AddWithValue("@y", 1);
                Assert.Equal(1, q.ExecuteScalar());
            }
        }

        [Fact]
        public void ExternalDatabasesByIn()
        {
            using (var audit = Database("Audit.mdb", "CREATE TABLE CaseSource (Code Text(2), [Label] Text(20))", "CREATE TABLE ExtractFields (ExtractID Long, Field Text(20))"))
            using (var abs = Database("AbsPlus.mdb", "CREATE TABLE CaseSource ([Label] Text(20), Code Text(2))", "CREATE TABLE ExtractFields (Field Text(20), ExtractID Long)",
                "INSERT INTO CaseSource VALUES ('Hospital', '1')", "INSERT INTO CaseSource VALUES ('Lab', '2')", "INSERT INTO ExtractFields VALUES ('NameX', 3)"))
            {
                string from = Path.Combine(dir, "absplus.MDB").Replace('/', '\\');
                // DataManager.19.vb:155 (the columns match by name, in another order).
                Assert.Equal(1, new OleDbCommand(string.Format("INSERT INTO [CaseSource] SELECT * FROM [CaseSource] IN '{0}' {1}", from, "WHERE Code = '2'"), audit).ExecuteNonQuery());
                Assert.Equal("Lab", Scalar(audit, "SELECT [Label] FROM CaseSource WHERE Code = '2'"));
                // DataManager.18.vb:413.
                new OleDbCommand(string.Format("INSERT INTO [ExtractFields] SELECT * FROM [ExtractFields] IN \"\"[MS Access;DATABASE={0};PWD={1};]", from, "pw"), audit).ExecuteNonQuery();
                Assert.Equal(3, Scalar(audit, "SELECT ExtractID FROM ExtractFields WHERE Field = 'NameX'"));
                // 002 AccessDatabase.cs CopyData.
                new OleDbCommand(string.Format("Insert into [{0}] SELECT * FROM [MS Access;DATABASE={1};].[{0}]", "CaseSource", from), audit).ExecuteNonQuery();
                Assert.Equal(3, Scalar(audit, "SELECT COUNT(*) FROM CaseSource"));
            }
        }

        [Fact]
        public void FailuresRaiseOleDbException()
        {
            using (var cn = Database("Custom.mdb"))
                Assert.Throws<OleDbException>(() => new OleDbCommand("SELECT * FROM NoSuchTable", cn).ExecuteReader());
            var missing = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.Combine(dir, "Missing.mdb"));
            Assert.Throws<OleDbException>(() => missing.Open());
            Assert.False(File.Exists(Path.Combine(dir, "Missing.mdb")));
        }

        [Fact]
        public void AdoxCopiesATableSchemaAndJroCompacts()
        {
            using (var src = Database("update.mdb",
                "CREATE TABLE Custom_Sections (SectionID Long NOT NULL, SectionName Text(40), Hidden YesNo, Added DateTime, CONSTRAINT PrimaryKey PRIMARY KEY (SectionID))",
                "INSERT INTO Custom_Sections VALUES (1, 'Patient', False, #1/2/2021#)"))
            using (var dst = Database("Custom.mdb")) { }
            string target = Path.Combine(dir, "Custom.mdb");
            using (var conn = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.Combine(dir, "update.mdb")))
            {
                conn.Open();   // 002 AccessDatabase: the tables of an update database, and one by name.
                Assert.Equal("Custom_Sections", conn.GetSchema("Tables", new string[] { null, null, null, "Table" }).Rows[0][2]);
                Assert.Empty(conn.GetSchema("TABLES", new string[3] { null, null, "Custom_Fields" }).Rows);
            }

            // The ADODB/ADOX calls of 002 AccessDatabase.CopyTableSchema.
            ADODB.Connection cnSource = new ADODB.Connection();
            ADODB.Connection cnTarget = new ADODB.Connection();
            ADOX.Catalog catSource = new ADOX.Catalog();
            ADOX.Catalog catTarget = new ADOX.Catalog();
            cnSource.ConnectionString = string.Format("Provider=Microsoft.Jet.OLEDB.4.0; Data Source={0}; Jet OLEDB:Database Password={1}; OLE DB Services = -4;", Path.Combine(dir, "update.mdb"), "pw");
            cnSource.Mode = ADODB.ConnectModeEnum.adModeRead;
            cnSource.Open();
            cnTarget.ConnectionString = string.Format("Provider=Microsoft.Jet.OLEDB.4.0; Data Source={0}; Jet OLEDB:Database Password={1}; OLE DB Services = -4;", target, "pw");
            cnTarget.Mode = ADODB.ConnectModeEnum.adModeShareDenyNone;
            cnTarget.Open();
            catSource.ActiveConnection = cnSource;
            catTarget.ActiveConnection = cnTarget;
            ADOX.Table tblSource = catSource.Tables["Custom_Sections"];
            ADOX.Table tblTarget = new ADOX.Table();
            tblTarget.ParentCatalog = catTarget;
            tblTarget.Name = catSource.Tables["Custom_Sections"].Name.Replace(Path.GetFileName(target).Replace(".mdb", "_"), string.Empty);
            var keys = new System.Collections.Generic.List<string>();
            foreach (ADOX.Index i in catSource.Tables["Custom_Sections"].Indexes)
                if (i.PrimaryKey) keys.Add(i.Columns[0].Name);
            foreach (ADOX.Column curCol in tblSource.Columns)
            {
                var col = new ADOX.Column();
                col.Type = curCol.Type;
                col.DefinedSize = curCol.DefinedSize;
                col.ParentCatalog = catTarget;
                col.Precision = curCol.Precision;
                col.Attributes = curCol.Attributes;
                col.Name = curCol.Name;
                col.NumericScale = curCol.NumericScale;
                tblTarget.Columns.Append(col, ADOX.DataTypeEnum.adVarWChar, 0);
                if (keys.Contains(curCol.Name))
                {
                    var idx = new ADOX.Index();
                    idx.Name = "idx_" + curCol.Name;
                    idx.PrimaryKey = true;
                    idx.Columns.Append(curCol.Name, ADOX.DataTypeEnum.adVarWChar, 0);
                    tblTarget.Indexes.Append(idx, System.Type.Missing);
                }
            }
            catTarget.Tables.Append(tblTarget);
            cnSource.Close();
            cnTarget.Close();
            Assert.Equal(0, cnTarget.State);

            var copy = new ADOX.Catalog { ActiveConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + target }.Tables["Sections"];
            Assert.Equal(new[] { "SectionID", "SectionName", "Hidden", "Added" }, copy.Columns.Cast<ADOX.Column>().Select(c => c.Name));
            Assert.Equal("adInteger adVarWChar adBoolean adDate", string.Join(" ", copy.Columns.Cast<ADOX.Column>().Select(c => c.Type)));
            Assert.Equal(40, copy.Columns["SectionName"].DefinedSize);
            Assert.Equal("SectionID", copy.Indexes.Cast<ADOX.Index>().Single(i => i.PrimaryKey).Columns[0].Name);

            // 006 RestoreDatabase.CompactAndRepair: compact into a new file, which then holds the rows.
            string compacted = Path.Combine(dir, "ab12cd34.e5f.mdb");
            new JRO.JetEngine().CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.Combine(dir, "update.mdb") + " ;Jet OLEDB:Database Password='pw'",
                "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + compacted + "; Jet OLEDB:Database  Password='pw'");
            using (var cn = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + compacted))
            {
                cn.Open();
                Assert.Equal("Patient", Scalar(cn, "SELECT SectionName FROM Custom_Sections WHERE SectionID = 1"));
            }
        }

        [Fact]
        public void ShippedDatabasesReadWithJetTypes()
        {
            string folder = TestDatabases.Create();
            using (var conCustom = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.Combine(folder, "custom.mdb").Replace('/', '\\') + ";Jet OLEDB:Database Password=pw"))
            {
                // DBManager.ReadDBOptions (005): the adapter opens and closes the connection itself.
                var dt = new DataTable();
                var cmd = new OleDbCommand("SELECT * FROM DBOption", conCustom);
                new OleDbDataAdapter(cmd).Fill(dt);
                Assert.Single(dt.Rows);
                Assert.Equal(typeof(bool), dt.Columns["CopyDx"].DataType);
                Assert.Equal(typeof(int), dt.Columns["PasswordExpires"].DataType);
                Assert.Equal(ConnectionState.Closed, conCustom.State);
                conCustom.Open();
                Assert.Equal(1, new OleDbCommand("SELECT DisplayID FROM PREFERENCES WHERE APDEFAULT=-1", conCustom).ExecuteScalar());   // DataManager.21.vb:416
            }
            Directory.Delete(folder, true);
        }
    }
}
