Imports AbstractPlus.BLL
Imports AbstractPlus.DAL
Imports AbstractPlus.Entities

''' <summary>
''' The data layer (005) and its proxy (015) over databases made from the shipped scripts.
''' </summary>
Public Class DalTests
    Implements IDisposable

    Private ReadOnly folder As String = TestDatabases.Create()
    Private ReadOnly connections As New List(Of OleDbConnection)

    Private Function Connect(name As String) As OleDbConnection
        Dim cn As New OleDbConnection(TestDatabases.ConnectionString(folder, name))
        connections.Add(cn)
        Return cn
    End Function

    ''' <summary>A data manager as the program sets it up: new, closed connections.</summary>
    Private Function NewDataManager() As DataManager
        Return New DataManager() With {.conAbsPlus = Connect("AbsPlus"), .conCustom = Connect("Custom"),
                                       .conMaster = Connect("Master"), .conLocal = Connect("Local")}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each cn As OleDbConnection In connections
            cn.Dispose()
        Next
        Try
            Directory.Delete(folder, True)
        Catch
        End Try
    End Sub

    <Fact>
    Public Sub SavedAbstractLoadsBack()
        Dim dm As DataManager = NewDataManager()
        Dim layout As DataTable = dm.GetDictionary("NCCRV210", "")
        Dim values As New Dictionary(Of String, String) From {{"PSITE", "C509"}, {"SEX", "2"}, {"DATELASTCONTACT", "20240115"}}
        For Each row As DataRow In layout.Rows
            Dim name As String = row("FieldName").ToString.ToUpper
            row("FieldValue") = If(values.ContainsKey(name), values(name), String.Empty)
        Next

        Dim id As Long = dm.SaveNewAbstract(0, layout, "ABC", 0, "210")
        Assert.True(id > 0)
        For Each row As DataRow In layout.Rows
            row("FieldValue") = String.Empty
        Next
        Assert.True(dm.LoadAbstract(id, layout))

        For Each pair In values
            Assert.Equal(pair.Value, layout.Select("FieldName = '" & pair.Key & "'")(0)("FieldValue").ToString.Trim)
        Next
        Assert.Equal(0, dm.GetAbstractStatus(id))
        ' Completed while audited before its audit record is saved: the audit has no row to
        ' mark, and the abstract is marked all the same.
        dm.SaveAuditAbstractStatus(id, 1)
        dm.SaveAbstractStatus(id, 1)
        Assert.Equal(1, dm.GetAbstractStatus(id))
        Assert.Equal(id + 1, dm.SaveNewAbstract(0, layout, "ABC", 1, "210"))
    End Sub

    <Fact>
    Public Sub AbstractWithoutANameSavesAndLoadsBack()
        Dim captions As New List(Of String)
        Dim dismiss As Timer = DismissMessageBoxes(captions)
        Try
            Dim dm As DataManager = NewDataManager()
            Dim layout As DataTable = dm.GetDictionary("NCCRV210", "")
            For Each row As DataRow In layout.Rows
                row("FieldValue") = If(row("FieldName").ToString.ToUpper = "PSITE", "C509", String.Empty)
            Next
            For Each row As DataRow In layout.Select("FieldName IN ('FirstName', 'LastName')")
                row("FieldValue") = DBNull.Value
            Next

            Dim id As Long = dm.SaveNewAbstract(0, layout, "ABC", 0, "210")
            Assert.Empty(captions)
            Assert.True(id > 0)
            ' An audit import of the same record saves too.
            Assert.True(dm.SaveImportedAuditAbstract(layout, 0))
            ' So does a save over it, in either DAL.
            layout.Select("FieldName = 'AbsRefID'")(0)("FieldValue") = id
            Assert.Equal(id, dm.SaveAbstract(id, layout, 0))
            Assert.Equal(id, New DBManager(dm.conAbsPlus, dm.conCustom, dm.conMaster).SaveAbstract(id, layout, 0))
            Assert.Empty(captions)
            Assert.True(dm.LoadAbstract(id, layout))
            Assert.Equal("C509", layout.Select("FieldName = 'PSITE'")(0)("FieldValue").ToString.Trim)
        Finally
            dismiss.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub SavesOverAMissingTableFailAndLeaveNoTransactionOpen()
        Dim captions As New List(Of String)
        Dim dismiss As Timer = DismissMessageBoxes(captions)
        Try
            Dim dm As DataManager = NewDataManager()
            Dim layout As DataTable = dm.GetDictionary("NCCRV210", "")
            Dim db As New DBManager(dm.conAbsPlus, dm.conCustom, dm.conMaster)
            Dim id As Long = dm.SaveNewAbstract(0, layout, "ABC", 0, "210")
            Using cmd As New OleDbCommand("DROP TABLE Abstracts_5", dm.conAbsPlus)
                cmd.ExecuteNonQuery()
            End Using

            Assert.ThrowsAny(Of Exception)(Function() dm.SaveAbstract(id, layout, 0))
            Assert.Equal(0, dm.GetAbstractStatus(id))
            Assert.ThrowsAny(Of Exception)(Function() db.SaveAbstract(id, layout, 0))
            Assert.Equal(0, dm.GetAbstractStatus(id))
            ' A new abstract that fails to save gets no number.
            Assert.Equal(0L, dm.SaveNewAbstract(0, layout, "ABC", 0, "210"))
            Assert.Equal(0L, db.SaveNewAbstract(0, layout, "ABC", 0, "210"))
        Finally
            dismiss.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub AuditSavesOverAMissingTableFailAndLeaveNoTransactionOpen()
        Dim captions As New List(Of String)
        Dim dismiss As Timer = DismissMessageBoxes(captions)
        Try
            Dim dm As DataManager = NewDataManager()
            Dim db As New DBManager(dm.conAbsPlus, dm.conCustom, dm.conMaster) With {.App = dm.App}
            Dim layout As DataTable = dm.GetDictionary("NCCRV210", "")
            For Each row As DataRow In layout.Rows
                row("FieldValue") = If(row("FieldName").ToString.ToUpper = "ABSREFID", "2", String.Empty)
            Next
            Using cmd As New OleDbCommand("DROP TABLE AuditErrors_5", dm.conAbsPlus)
                cmd.ExecuteNonQuery()
                ' A first save that fails is not taken as saved.
                Dim Save = Function(saver As Object) saver.SaveNewAuditAbstract(2, New DataTable, New DataTable, New DataTable, New DataTable, New DataTable, New DataTable, layout, "ABC", 0, "210", 0)
                Assert.ThrowsAny(Of Exception)(Function() Save(dm))
                Assert.ThrowsAny(Of Exception)(Function() Save(db))

                cmd.CommandText = "INSERT INTO Audit (AbsRefID) VALUES (1)"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "DROP TABLE Audit_5"
                cmd.ExecuteNonQuery()

                Assert.ThrowsAny(Of Exception)(Function() dm.SaveAuditAbstract(1, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "ABC", 0, 0))
                cmd.CommandText = "SELECT COUNT(*) FROM Audit"
                Assert.Equal(1, CInt(cmd.ExecuteScalar()))
                Assert.ThrowsAny(Of Exception)(Function() db.SaveAuditAbstract(1, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "ABC", 0, 0))
                Assert.Equal(1, CInt(cmd.ExecuteScalar()))
            End Using
        Finally
            dismiss.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub AuditCopyOfAPlainTableCopiesItsRows()
        Dim dm As DataManager = NewDataManager()
        Dim audit As OleDbConnection = Connect("Audit")
        audit.Open()
        Using cmd As New OleDbCommand("DELETE FROM CaseSource", audit)
            cmd.ExecuteNonQuery()
            dm.CopySQLTablestoAccess(dm.conMaster, audit, "SELECT * FROM [CaseSource]")
            cmd.CommandText = "SELECT COUNT(*) FROM CaseSource"
            Assert.Equal(3, CInt(cmd.ExecuteScalar()))
            cmd.CommandText = "DELETE FROM CaseSource"
            cmd.ExecuteNonQuery()
            Call New DBManager(dm.conAbsPlus, dm.conCustom, dm.conMaster).CopySQLTablestoAccess(dm.conMaster, audit, "SELECT * FROM [CaseSource]")
            cmd.CommandText = "SELECT COUNT(*) FROM CaseSource"
            Assert.Equal(3, CInt(cmd.ExecuteScalar()))
        End Using
    End Sub

    <Fact>
    Public Sub GridLookupOfALongTableSortsByLabel()
        Dim lookups As New LookupsHandler With {.conAbsPlus = Connect("AbsPlus"), .conCustom = Connect("Custom"),
                                                .conMaster = Connect("Master"), .conLocal = Connect("Local")}
        ' Place_BirthTab has no sort setting; ten more places make it longer than 13 rows.
        Using cmd As New OleDbCommand("INSERT INTO Place_BirthTab ([value], [Label]) VALUES (?, ?)", lookups.conMaster)
            For i As Integer = 1 To 10
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@value", "A" & i.ToString("00"))
                cmd.Parameters.AddWithValue("@Label", "Zone " & i.ToString("00"))
                cmd.ExecuteNonQuery()
            Next
        End Using

        Dim codes As String() = lookups.GetGridLookup("Place_BirthTab", "", False).Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r("CODE").ToString).ToArray()
        Assert.Equal(14, codes.Length)
        Assert.Equal({"CAN", "MEX", "USA", "ZZU", "A01"}, codes.Take(5).ToArray())
    End Sub

    <Fact>
    Public Sub LookupLabelsACodeWithoutAConnection()
        Dim lookups As New LookupsHandler With {.conAbsPlus = Connect("AbsPlus"), .conCustom = Connect("Custom"),
                                                .conMaster = Connect("Master"), .conLocal = Connect("Local")}
        Assert.Equal(" (Female)", lookups.GetSex("2"))
        Assert.Equal("", lookups.GetSex(""))
        Assert.True(lookups.ValidateHistology3Record("8140"))
        Assert.False(lookups.ValidateHistology3Record("0000"))
    End Sub

    <Fact>
    Public Sub AuditTableIsCreatedWithItsKey()
        Dim dm As DataManager = NewDataManager()
        Dim tbl As New DataTable("AuditNotes")
        Dim colID As DataColumn = tbl.Columns.Add("NoteID", GetType(Integer))
        colID.AutoIncrement = True
        tbl.Columns.Add("Note", GetType(String)).MaxLength = 50
        tbl.PrimaryKey = {colID}

        dm.CreateAuditTable(tbl, "AuditNotes")

        Using cmd As New OleDbCommand("INSERT INTO AuditNotes (Note) VALUES ('first')", dm.conAbsPlus)
            cmd.ExecuteNonQuery()
            cmd.CommandText = "SELECT NoteID, Note FROM AuditNotes"
            Using rdr As OleDbDataReader = cmd.ExecuteReader()
                Assert.True(rdr.Read())
                Assert.Equal(1, CInt(rdr("NoteID")))
                Assert.Equal("first", rdr("Note").ToString)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ApplicationOptionsComeFromTheSeedRows()
        Dim dm As DataManager = NewDataManager()
        Dim proxy As New DBProxy(dm.conAbsPlus, dm.conCustom, dm.conMaster) With {.pDBManager = dm}
        Dim app As New ApplicationSetting

        proxy.GetApplicationOptions(app, dm.conAbsPlus, dm.conCustom, dm.conMaster)

        Assert.Equal("NCCRV210", app.DictionaryTable)
        Assert.Equal("210", app.RecordVersion)
        Assert.Equal("NCCRV180", app.PrevDictionaryTable)
        Assert.Equal("180", app.PrevNAACCRVersion)
        Assert.Equal("21D", app.EDITSVersion)
        Assert.True(app.AutoFillAbstractor)
        Assert.Equal("A", app.DefaultExportFormat)
    End Sub

    <Fact>
    Public Sub DisplayFieldsSavedInSectionsLoadBackInOrder()
        Dim dm As DataManager = NewDataManager()
        Dim display As New DisplayHandler("Standard", dm.conAbsPlus, dm.conCustom, dm.conMaster)

        display.AddDisplayFields(1, "%s=Patient|%n=220%p=False%i=False%v=%l= Sex|%s=Tumor|%n=400%p=True%i=True%v=C509%l= Site|")

        Dim fields As DataTable = display.LoadDisplayFields("Standard", 1, "NCCRV210")
        ' The display's two fields replace the seed ones; the key fields follow them.
        Assert.Equal(2, fields.Select("SectionName IN ('Patient', 'Tumor')").Length)
        Assert.Empty(fields.Select("NAACCR_Item_No = '390'"))
        Assert.Equal("220", fields.Rows(0)("NAACCR_Item_No").ToString)
        Assert.Equal("Patient", fields.Rows(0)("SectionName").ToString)
        Assert.Equal("Tumor", fields.Rows(1)("SectionName").ToString)
        Assert.Equal("C509", fields.Rows(1)("DefaultVal").ToString)
        Assert.True(CBool(fields.Rows(1)("Invisible")))
        Assert.True(CBool(fields.Rows(1)("AuditField")))
    End Sub

    <Fact>
    Public Sub CodeTablesRefuseADuplicateOnImportAndReplaceOnEdit()
        Dim dm As DataManager = NewDataManager()
        Assert.True(dm.SaveDQSRecord(New Doctors With {.DocID = "D100", .LastName = "O''Hara", .FirstName = "Kim"}, False))
        Assert.False(dm.SaveDQSRecord(New Doctors With {.DocID = "D100", .LastName = "Other"}, False))
        Assert.True(dm.SaveDQSRecord(New Doctors With {.DocID = "D100", .LastName = "O''Hara", .FirstName = "Lee"}, True))
        Dim doctors As DataTable = dm.ReadDoctorsRecords()
        Assert.Equal(1, doctors.Rows.Count)
        Assert.Equal("O'Hara", doctors.Rows(0)("LASTNAME").ToString)
        Assert.Equal("Lee", doctors.Rows(0)("FIRSTNAME").ToString)

        dm.DeleteHospitalRecords()
        Assert.True(dm.SaveFacilityRecord(New Hospitals With {.Code = "0006100001", .HospitalName = "General"}))
        Assert.False(dm.SaveFacilityRecord(New Hospitals With {.Code = "0006100001", .HospitalName = "Again"}))
        Assert.Equal(1, dm.ReadHospitalRecords().Rows.Count)
    End Sub

    <Fact>
    Public Sub AnsweredChallengeQuestionStaysUnlessItsAnswersGo()
        Dim dm As DataManager = NewDataManager()
        dm.AddChallengeQuestion("What was your first car?")
        Dim id As Integer = CInt(dm.GetChallengeQuestions().Select("Question = 'What was your first car?'")(0)("ID"))
        dm.SaveChallengeAnswers("ANNABS", id, "hash")

        Assert.False(dm.RemoveChallengeQuestion(id, False))
        Assert.Equal(1, dm.GetUsersChallengeQuestions("ANNABS").Rows.Count)
        Assert.True(dm.RemoveChallengeQuestion(id, True))
        Assert.Equal(0, dm.GetUsersChallengeQuestions("ANNABS").Rows.Count)
        Assert.Empty(dm.GetChallengeQuestions().Select("ID = " & id))
    End Sub

    <Fact>
    Public Sub ImportLogSelectsTheWholeLastDay()
        Dim dm As DataManager = NewDataManager()
        dm.AddImportLog(10, 9, "ANN", "cases.txt")
        Dim today As Date = Date.Today

        Assert.Equal(1, dm.GetImportLog(today.ToString("M/d/yyyy"), today.ToString("M/d/yyyy")).Rows.Count)
        Assert.Equal(0, dm.GetImportLog(today.AddDays(-9).ToString("M/d/yyyy"), today.AddDays(-1).ToString("M/d/yyyy")).Rows.Count)
        Assert.Equal("9", dm.GetImportLog().Rows(0)("AbsImported").ToString)
    End Sub

End Class
