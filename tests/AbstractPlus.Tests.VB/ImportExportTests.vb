Imports AbstractPlus
Imports AbstractPlus.Common

''' <summary>
''' Part 001's import and export jobs on databases made from the shipped scripts, after the
''' program's own start (splash, globals): NAACCR v21 flat, XML and previous-version imports with
''' their import log, the extract (flat and XML) with its export log, the extract definitions.
''' </summary>
Public Class ImportExportTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    Private ReadOnly captions As New List(Of String)
    Private ReadOnly folder As String
    Private ReadOnly dismiss As Timer

    ''' <summary>Starts the program on new databases, as its splash and Main do, with a user signed in.</summary>
    Public Sub New()
        dismiss = DismissMessageBoxes(captions)
        folder = TestDatabases.Create()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' A second MyConfig read in a process merges into the first: this start reads afresh.
        ClearMyConfig()
        MyConfig.Initialize(Path.Combine(folder, "MyConfig.cfg"))
        AppConfiguration.LoadAppConfig()
        ' The program makes its connection strings once a process, from MyConfig.
        GlobalVariables.dbConnection = Nothing
        Dim splash As New Splash()
        splash.Show()
        GetType(Splash).Assembly.GetType("AbstractPlus.Main").GetMethod("InitProgramGlobals", Flags).Invoke(Nothing, Nothing)
        splash.Close()
        GlobalVariables.g_UserInfo = New Entities.UserInformation With {.UserID = "TESTER", .Initials = "TRG"}
        captions.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        dismiss.Stop()
        ClearMyConfig()
    End Sub

    Private Shared Sub ClearMyConfig()
        CType(GetType(MyConfig).GetField("DSoptions", Flags).GetValue(Nothing), DataSet).Clear()
    End Sub

    ''' <summary>A file of tests/data/import.</summary>
    Private Shared Function DataFile(ByVal name As String) As String
        Return Path.Combine(TestDatabases.ScriptFolder, "..", "..", "..", "tests", "data", "import", name)
    End Function

    Private Function Table(ByVal sql As String) As DataTable
        Dim dt As New DataTable
        Using cn As OleDbConnection = GlobalVariables.dbConnection.AbsPlus
            cn.Open()
            Using da As New OleDbDataAdapter(sql, cn)
                da.Fill(dt)
            End Using
        End Using
        Return dt
    End Function

    ''' <summary>Calls a member of the program's General module (a Friend module) with the arguments given (optional ones left out take their defaults); ByRef ones come back in args.</summary>
    Private Shared Function General(ByVal name As String, ByVal args As Object()) As Object
        Dim method As MethodInfo = GetType(Splash).Assembly.GetType("AbstractPlus.General").GetMethod(name, Flags)
        Dim all As Object() = args.Concat(Enumerable.Repeat(Type.Missing, method.GetParameters().Length - args.Length)).ToArray()
        General = method.Invoke(Nothing, all)
        Array.Copy(all, args, args.Length)
    End Function

    ''' <summary>A control of a form (its WithEvents fields are Friend).</summary>
    Private Shared Function Ctl(ByVal form As Form, ByVal name As String) As Control
        Return CType(form.GetType().GetProperty(name, Flags).GetValue(form), Control)
    End Function

    Private Shared Function Names(ByVal dt As DataTable) As String()
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) r("NameX").ToString).ToArray()
    End Function

    ''' <summary>Calls a click handler of a form (or of the MDI).</summary>
    Private Shared Sub Click(ByVal form As Form, ByVal handler As String)
        form.GetType().GetMethod(handler, Flags).Invoke(form, {form, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Answers the file dialog (Mono's) that opens while the timer runs with the file (its name
    ''' box, then Open or Save); one that stays open after that is cancelled.
    ''' </summary>
    Private Shared Function AnswerFileDialog(ByVal file As String) As Timer
        Dim t As New Timer With {.Interval = 100}
        Dim bAnswered As Boolean
        AddHandler t.Tick, Sub()
                               Dim dlg As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm")
                               If dlg Is Nothing Then Return
                               Dim all As New List(Of Control) From {dlg}
                               For i As Integer = 0 To Integer.MaxValue
                                   If i = all.Count Then Exit For
                                   all.AddRange(all(i).Controls.Cast(Of Control))
                               Next
                               If bAnswered Then
                                   all.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick()
                                   Return
                               End If
                               bAnswered = True
                               all.OfType(Of ComboBox)()(1).Text = file
                               all.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>A code file imported through its Import screen, replacing the codes there.</summary>
    Private Sub ImportCodes(ByVal screen As Form, ByVal file As String)
        screen.Show()
        CType(Ctl(screen, "rbReplace"), RadioButton).Checked = True
        Using AnswerFileDialog(file)
            Click(screen, "btnSelect_Click")
        End Using
        Click(screen, "btnImport_Click")
        screen.Close()
    End Sub

    Private Shared Function Rows(ByVal dt As DataTable) As String()
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray()
    End Function

    <Fact>
    Public Sub FlatFileImportsThenExtractsToTheSameColumns()
        Dim file As String = DataFile("naaccr21.txt")
        Dim lblCrLf As New Label, lblImported As New Label, lblTotal As New Label, lblVersion As New Label, lblType As New Label, lblRead As New Label
        Dim args As Object() = {file, lblCrLf, lblImported, lblTotal, lblVersion, lblType, True}
        Assert.True(CBool(General("xValidateImportFile", args)))
        Assert.Equal({"210", "A", "Yes", "2"}, {lblVersion.Text, lblType.Text, lblCrLf.Text, lblTotal.Text})
        Assert.False(CBool(args(6)))

        General("ImportAbstracts", {False, file, lblRead, lblImported, lblTotal, 0, False})
        Assert.Equal({"SMITH, JANE", "JONES, ROBERT"}, Names(Table("SELECT NameX FROM Abstracts ORDER BY AbsRefID")))
        Dim log As DataRow = GlobalVariables.objDBManager.GetImportLog().Rows(0)
        Assert.Equal({"2", "2", "TRG"}, {log("AbsCount").ToString, log("AbsImported").ToString, log("AuthID").ToString})

        Dim extract As New ExportNAACCRFile()
        Dim unexported As String = CStr(GetType(ExportNAACCRFile).GetProperty("strWhere", Flags).GetValue(extract))
        Dim outFile As String = Path.Combine(folder, "extract.txt")
        Assert.Equal(2, ExportNAACCRFile.WriteRecords(outFile, unexported, "AccNumHosp"))
        Dim input As String() = IO.File.ReadAllLines(file)
        Dim output As String() = IO.File.ReadAllLines(outFile)
        Assert.Equal(2, output.Length)
        ' Ordered by accession number, the 2023 case (the file's second record) comes first. Each
        ' item keeps its v21 columns: record type and version, patient ID, diagnosis date, site,
        ' histology, behavior, facility, accession, names.
        For Each col As Integer() In {({1, 1}), ({17, 3}), ({42, 8}), ({544, 8}), ({554, 4}), ({564, 4}), ({568, 1}), ({736, 10}), ({746, 9}), ({4049, 40}), ({4089, 40})}
            Assert.Equal(input(1).Substring(col(0) - 1, col(1)), output(0).Substring(col(0) - 1, col(1)))
            Assert.Equal(input(0).Substring(col(0) - 1, col(1)), output(1).Substring(col(0) - 1, col(1)))
        Next

        ' Exported abstracts are marked: a second extract of those not yet exported finds none
        ' and leaves the file alone.
        Assert.Equal(0, ExportNAACCRFile.WriteRecords(outFile, unexported, "AccNumHosp"))
        Assert.Equal(output, IO.File.ReadAllLines(outFile))
        ' The export log row re-selects exactly the exported abstracts, as its screen and
        ' transmittal do.
        Dim export As DataRow = GlobalVariables.objDBManager.GetExportLog().Rows(0)
        Assert.Equal({"1", "2", outFile}, {export("Type").ToString, export("AbsCount").ToString, export("FileName").ToString})
        Dim exported As DataTable = GlobalVariables.objDBManager.GetAbstractsForExportPreview("", export("RegIDs").ToString, "AccNumHosp", False)
        Assert.Equal({"JONES, ROBERT", "SMITH, JANE"}, Names(exported))
        ' Without a filter or an order, the ID list alone still selects.
        Assert.Equal({"JONES, ROBERT"}, Names(GlobalVariables.objDBManager.GetAbstractsForExportPreview("", CStr(exported.Rows(0)("AbsRefID")), "", False)))
        Assert.Equal(1, GlobalVariables.objDBManager.GetExportLog(CStr(exported.Rows(0)("AbsRefID"))).Rows.Count)
    End Sub

    <Fact>
    Public Sub FlatFileEndingInABlankLineOrWithoutItsLastLineBreakImportsEachRecordOnce()
        Dim records As String = IO.File.ReadAllText(DataFile("naaccr21.txt"))
        Dim expected As New List(Of String)
        For Each text As String In {records & vbCrLf, records.Substring(0, records.Length - 2)}
            Dim file As String = Path.Combine(folder, "ending.txt")
            IO.File.WriteAllText(file, text)
            Dim lblCrLf As New Label, lblImported As New Label, lblTotal As New Label, lblVersion As New Label, lblType As New Label
            Assert.True(CBool(General("xValidateImportFile", {file, lblCrLf, lblImported, lblTotal, lblVersion, lblType, False})))
            General("ImportAbstracts", {False, file, New Label, lblImported, lblTotal, 0, False})
            expected.AddRange({"SMITH, JANE", "JONES, ROBERT"})
            Assert.Equal(expected.ToArray(), Names(Table("SELECT NameX FROM Abstracts ORDER BY AbsRefID")))
        Next
    End Sub

    <Fact>
    Public Sub XmlFileImportsThroughTheImportScreenAndExtractsBackAsXml()
        Dim screen As New ImportNAACCRFile()
        Assert.True(CBool(GetType(ImportNAACCRFile).GetMethod("CheckFile", Flags).Invoke(screen, {DataFile("naaccr21.xml")})))
        Ctl(screen, "txtImportFile").Text = DataFile("naaccr21.xml")
        GetType(ImportNAACCRFile).GetMethod("btnImport_Click", Flags).Invoke(screen, {screen, EventArgs.Empty})
        Assert.Empty(captions)
        Assert.Equal("2", Ctl(screen, "lblTotalImported").Text)
        Dim dt As DataTable = Table("SELECT NameX, AccNumHosp, PSite, Abstracts_2.NAACCRRecVer FROM Abstracts, Abstracts_2 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID ORDER BY Abstracts.AbsRefID")
        Assert.Equal({"SMITH, JANE|202400009|C504|210", "JONES, ROBERT|202300009|C619|210"},
                     dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray())

        Dim outFile As String = Path.Combine(folder, "extract.xml")
        Assert.Equal(2, ExportNAACCRFile.WriteRecords(outFile, "", "AccNumHosp", True))
        Dim v210 As New AbstractPlus.XMLAbstract.Version210("210", AbstractPlus.Common.NAACCRDictionary.LayoutName, AbstractPlus.Common.NAACCRDictionary.MetaFileName)
        Dim items As DataTable = v210.ImportAbstract(outFile)
        Dim sites As String() = items.Select("NAACCRItemNumber = 400", "RecordID").Select(Function(r) r("FieldValue").ToString).ToArray()
        Assert.Equal({"C619", "C504"}, sites)
        ' The import log names the XML file chosen; the Export Log shows the export as XML Abstracts.
        Assert.Equal(DataFile("naaccr21.xml"), GlobalVariables.objDBManager.GetImportLog().Rows(0)("FileName").ToString)
        Dim log As New ExportLog()
        log.Show()
        Click(log, "btnShowAll_Click")
        Dim types As DataGridView = CType(Ctl(log, "tblExportType"), DataGridView)
        Assert.Equal({"XML Abstracts"}, types.Rows.Cast(Of DataGridViewRow).Where(Function(r) CBool(r.Cells(0).Value)).Select(Function(r) r.Cells(1).Value.ToString).ToArray())
        log.Close()

        ' A bad value on a patient's first tumor is found, though the patient's last tumor is clean.
        Dim bad As String = Path.Combine(folder, "firsttumor.xml")
        IO.File.WriteAllText(bad, "<?xml version=""1.0""?><NaaccrData baseDictionaryUri=""http://naaccr.org/naaccrxml/naaccr-dictionary-210.xml"" recordType=""A"" xmlns=""http://naaccr.org/naaccrxml""><Patient>" &
                             "<Tumor><Item naaccrId=""primarySite"">C50499</Item></Tumor><Tumor><Item naaccrId=""primarySite"">C619</Item></Tumor></Patient></NaaccrData>")
        Assert.False(CBool(General("IsValidXMLAbstract", {bad, New AbstractPlus.Common.AbstractFile()})))
    End Sub

    <Fact>
    Public Sub HospitalAndDoctorCodesExportedImportBackAsTheyWere()
        Dim dm As DAL.DataManager = GlobalVariables.objDBManager
        ImportCodes(New ImportHospCode(), DataFile("hospcodes.txt"))
        ImportCodes(New ImportDQSCodes(), DataFile("doccodes.txt"))
        Dim hospitals As String() = Rows(dm.ReadHospitalRecords()), doctors As String() = Rows(dm.ReadDoctorsRecords())
        Assert.Equal({2, 2}, {hospitals.Length, doctors.Length})

        Dim mdi As New AbstractPlusMDI()
        ' Utilities > Hospital Codes > Export... and Doctor Codes > Export...
        For Each item As String In {"ExportHospitalCodes", "ExportDoctorCodes"}
            Using AnswerFileDialog(Path.Combine(folder, item & ".txt"))
                CType(mdi.GetType().GetProperty(item, Flags).GetValue(mdi), ToolStripMenuItem).PerformClick()
            End Using
        Next
        ImportCodes(New ImportHospCode(), Path.Combine(folder, "ExportHospitalCodes.txt"))
        ImportCodes(New ImportDQSCodes(), Path.Combine(folder, "ExportDoctorCodes.txt"))
        Assert.Equal(hospitals, Rows(dm.ReadHospitalRecords()))
        Assert.Equal(doctors, Rows(dm.ReadDoctorsRecords()))
        Assert.Empty(captions)

        ' Records without line breaks whose count divides by a longer layout too (115 of 103, 296 of 284) keep their length.
        Dim hospital As String = IO.File.ReadAllText(DataFile("hospcodes.txt")).Substring(10, 93), doctor As String = IO.File.ReadAllText(DataFile("doccodes.txt")).Substring(8, 276)
        IO.File.WriteAllText(Path.Combine(folder, "hosp103.txt"), String.Concat(Enumerable.Range(1, 115).Select(Function(i) i.ToString("D10") & hospital)))
        IO.File.WriteAllText(Path.Combine(folder, "doc284.txt"), String.Concat(Enumerable.Range(1, 296).Select(Function(i) i.ToString("D8") & doctor)))
        ImportCodes(New ImportHospCode(), Path.Combine(folder, "hosp103.txt"))
        ImportCodes(New ImportDQSCodes(), Path.Combine(folder, "doc284.txt"))
        Dim Read = Function(dt As DataTable) dt.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "|" & r(1).ToString.Trim).OrderBy(Function(r) r)
        Assert.Equal(Enumerable.Range(1, 115).Select(Function(i) i.ToString("D10") & "|SPRINGFIELD GENERAL HOSPITAL"), Read(dm.ReadHospitalRecords()))
        Assert.Equal(Enumerable.Range(1, 296).Select(Function(i) i.ToString("D8") & "|WELBY"), Read(dm.ReadDoctorsRecords()))
    End Sub

    <Fact>
    Public Sub DoctorIDChangedToAnotherDoctorsIsRefusedAndBothStay()
        ImportCodes(New ImportDQSCodes(), DataFile("doccodes.txt"))
        Dim mdi As New AbstractPlusMDI()
        Click(mdi, "MnuEditDoctorCodes_Click")
        Dim screen As Form = Application.OpenForms.Cast(Of Form)().First(Function(f) TypeOf f Is EditDocCodes)
        Dim grid As DataGridView = CType(Ctl(screen, "tblDoctors"), DataGridView)
        ' WELBY (00001234) takes KILDARE's ID: refused as a duplicate, and both stay as they were.
        grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("colLastName").Value) = "WELBY").Cells("colDocID").Value = "00005678"
        Click(screen, "btnSave_Click")
        Assert.Equal({"Save Doctor Codes"}, captions.ToArray())
        Assert.Equal({"00005678|KILDARE", "00001234|WELBY"}, GlobalVariables.objDBManager.ReadDoctorsRecords().Rows.Cast(Of DataRow).Select(Function(r) r("DOCID").ToString & "|" & r("LASTNAME").ToString).ToArray())
        screen.Close()
    End Sub

    <Fact>
    Public Sub HospitalCodesSaveThatFailsKeepsTheStoredCodes()
        ImportCodes(New ImportHospCode(), DataFile("hospcodes.txt"))
        Dim stored As String() = Rows(GlobalVariables.objDBManager.ReadHospitalRecords())
        ' Jet refuses a value longer than its column (Phone is TEXT(10)); the grid takes 13 characters.
        IO.File.WriteAllText(Path.Combine(folder, "size.sql"), "CREATE TRIGGER PhoneSize BEFORE INSERT ON HospCodes WHEN length(rtrim(NEW.Phone)) > 10 BEGIN SELECT RAISE(ABORT, 'The field is too small'); END;")
        TestDatabases.Make(Path.Combine(folder, "size.sql"), Path.Combine(folder, "Local.mdb"))
        Click(New AbstractPlusMDI(), "MnuEditHospitalCodes_Click")
        Dim screen As Form = Application.OpenForms.Cast(Of Form)().First(Function(f) TypeOf f Is EditHospCodes)
        CType(Ctl(screen, "tblHospitals"), DataGridView).Rows(1).Cells("colPhone").Value = "(309)5550199"
        Assert.Throws(Of TargetInvocationException)(Sub() Click(screen, "btnSave_Click"))
        screen.Close()
        Assert.Equal(stored, Rows(GlobalVariables.objDBManager.ReadHospitalRecords()))
        ' So does a replacing import that fails on the same phone.
        IO.File.WriteAllText(Path.Combine(folder, "phone.txt"), IO.File.ReadAllText(DataFile("hospcodes.txt")).Replace("3095550199   ", "(309)5550199 "))
        ImportCodes(New ImportHospCode(), Path.Combine(folder, "phone.txt"))
        Assert.Single(captions)
        Assert.Equal(stored, Rows(GlobalVariables.objDBManager.ReadHospitalRecords()))
    End Sub

    <Fact>
    Public Sub PreviousVersionFileTakesThePreviousVersionPathAndOthersAreRefused()
        Dim lblCrLf As New Label, lblImported As New Label, lblTotal As New Label, lblVersion As New Label, lblType As New Label, lblRead As New Label
        Dim file As String = DataFile("naaccr18.txt")
        Dim args As Object() = {file, lblCrLf, lblImported, lblTotal, lblVersion, lblType, False}
        Assert.True(CBool(General("xValidateImportFile", args)))
        Assert.True(CBool(args(6)))
        Assert.True(CBool(General("ImportPreviousNAACCRVersionRecords", {file, False, file, lblRead, lblImported, lblTotal, 0, False})))
        Assert.Equal({"JONES, ROBERT"}, Names(Table("SELECT NameX FROM Abstracts")))
        Assert.Equal("1", GlobalVariables.objDBManager.GetImportLog().Rows(0)("AbsImported").ToString)

        ' A record version neither current nor previous is refused with a message.
        Dim v17 As String = Path.Combine(folder, "naaccr17.txt")
        Dim record As String = IO.File.ReadAllText(file)
        IO.File.WriteAllText(v17, record.Substring(0, 16) & "170" & record.Substring(19))
        Assert.False(CBool(General("xValidateImportFile", {v17, lblCrLf, lblImported, lblTotal, lblVersion, lblType, False})))
        Assert.Single(captions)
    End Sub

    <Fact>
    Public Sub ExportCasesSelectsTheCasesFoundAndNotReportedAsCaseFindingMarksThem()
        General("ImportAbstracts", {False, DataFile("naaccr21.txt"), New Label, New Label, New Label With {.Text = "2"}, 0, False})
        Using cn As OleDbConnection = GlobalVariables.dbConnection.AbsPlus
            cn.Open()
            ' Case finding marks a found case that was not reported with CaseFound 2 and
            ' CountAsNotReported 1 (DataManager.SaveNewCaseFinding).
            Dim cmd As New OleDbCommand("UPDATE Abstracts SET CaseFound = 2, CountAsNotReported = ? WHERE NameX = 'JONES, ROBERT'", cn)
            cmd.Parameters.AddWithValue("@CountAsNotReported", 1)
            cmd.ExecuteNonQuery()
        End Using
        ' Export Cases selects them from the audit database picked, a second time too (closing the
        ' first window resets the audit connection to the audit folder).
        Dim audits As String = Path.Combine(folder, "Audit")
        Directory.CreateDirectory(audits)
        IO.File.Copy(Path.Combine(folder, "Audit.mdb"), Path.Combine(audits, "TEST_CASEFIND.mdb"))
        GlobalVariables.objAppConfig.AuditDatabasePath = audits
        For Each run As Integer In {1, 2}
            Dim export As New ExportCases()
            export.Show()
            CType(Ctl(export, "cboDBName"), ComboBox).SelectedIndex = 0
            GetType(ExportCases).GetMethod("btnSelect_Click", Flags).Invoke(export, {export, EventArgs.Empty})
            Assert.True(Ctl(export, "btnExport").Enabled)
            export.Close()
        Next
    End Sub

    <Fact>
    Public Sub ClosingExtractFieldsCopiesTheDefinitionsAndKeepsThem()
        Dim handler As DAL.DisplayHandler = GlobalVariables.objDisplayHandler
        handler.AddExtractFields(2, "10|20|400|", "Mine")
        GlobalVariables.objDBManager.CopyExtractFields(GlobalVariables.dbConnection.Custom, GlobalVariables.dbConnection.Master)
        Assert.Equal({"1|Standard", "2|Mine"}, handler.GetExtractDefinitions().Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "|" & r(1).ToString).ToArray())
        Assert.Equal({"10", "20", "400"}, handler.LoadExtractFields(2, "NCCRV210").Rows.Cast(Of DataRow).Select(Function(r) r("field").ToString).ToArray())
        Using cn As OleDbConnection = GlobalVariables.dbConnection.Master
            cn.Open()
            Assert.Equal(11, CInt(New OleDbCommand("SELECT COUNT(*) FROM ExtractFields", cn).ExecuteScalar()))
        End Using
    End Sub

End Class
