Imports AbstractPlus
Imports AbstractPlus.Common
Imports AbstractPlus.Entities

''' <summary>
''' Part 001's audit jobs on databases made from the shipped scripts, through the program's own
''' screens and data layer as its start-up joins them: case finding, the audit display type's
''' individual edits, discrepancy codes offered as case sources, a reabstract audit's abstract,
''' reported tumors, the case-finding report and the audit reports' facility caption.
''' </summary>
Public Class AuditTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    Private ReadOnly folder As String = TestDatabases.Create()
    Private ReadOnly captions As New List(Of String)
    Private ReadOnly dismiss As Timer
    Private ReadOnly splash As Splash

    ''' <summary>The program's start-up steps (splash, Main's globals), a signed-in user and two abstracts.</summary>
    Public Sub New()
        dismiss = DismissMessageBoxes(captions)
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        FreshStart()
        MyConfig.Initialize(Path.Combine(folder, "MyConfig.cfg"))
        GetType(NAACCRDictionary).GetField("dbConnection", Flags).SetValue(Nothing, New DBConnection())
        AppConfiguration.LoadAppConfig()
        Sql("AbsPlus", "INSERT INTO Abstracts (AbsRefID, LastName, FirstName, NameX, Sex, PSite, RepHosp, SocSec) VALUES " &
            "(1, 'SMITH', 'ANNA', 'SMITH, ANNA', '2', 'C509', '0000012345', '123456789'), (2, 'JONES', 'BOB', 'JONES, BOB', '1', 'C619', '0000012345', '987654321')")
        Sql("AbsPlus", "UPDATE AbsBaseID SET BaseID = 2")
        For Each t As String In {"Abstracts_2", "Abstracts_3", "Abstracts_4", "Abstracts_5", "Abstracts_6"}
            Sql("AbsPlus", "INSERT INTO " & t & " (AbsRefID) VALUES (1), (2)")
        Next
        Sql("AbsPlus", "UPDATE Abstracts_2 SET NAACCRRecVer = '210'")
        splash = New Splash()
        splash.Show()
        Dim main As Type = GetType(Splash).Assembly.GetType("AbstractPlus.Main")
        Assert.True(CBool(main.GetMethod("InitProgramGlobals", Flags).Invoke(Nothing, Nothing)))
        GlobalVariables.fieldCapitalizationInfo = GlobalVariables.objDatamanager.GetFieldCapitalization()
        GlobalVariables.g_UserInfo = New UserInformation With {.UserID = "AUDITOR1", .Name = "Audit Tester", .Initials = "AUD"}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        GlobalVariables.g_bAbstractChanged = False
        GlobalVariables.g_bAudit = False
        GlobalVariables.g_bCaseFind = False
        GlobalVariables.g_sAuditType = String.Empty
        GlobalVariables.g_lDisplayType = 1
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o IsNot splash AndAlso o.GetType().Assembly Is GetType(Splash).Assembly).ToList()
            f.Close()
        Next
        splash.Close()
        dismiss.Stop()
        FreshStart()
    End Sub

    Private Shared Sub FreshStart()
        CType(GetType(MyConfig).GetField("DSoptions", Flags).GetValue(Nothing), DataSet).Reset()
        GlobalVariables.dbConnection = Nothing
    End Sub

    ' Opens abstract 1 for a reabstract audit on the entry screen.
    Private Shared Sub OpenReabstractOfAbstract1()
        Run("General", "ResetFlags_Counters")
        GlobalVariables.g_sAuditType = "Reabstract"
        GlobalVariables.g_bAudit = True
        GlobalVariables.g_iSelectedAbstract = 1
        GlobalVariables.g_lDisplayType = 2
        Run("Abstract", "LoadAbstractPlusMain")
    End Sub

    Private Function Sql(ByVal database As String, ByVal text As String) As Object
        Using cn As New OleDbConnection(TestDatabases.ConnectionString(folder, database))
            cn.Open()
            Using cmd As New OleDbCommand(text, cn)
                Return If(text.StartsWith("SELECT"), cmd.ExecuteScalar(), cmd.ExecuteNonQuery())
            End Using
        End Using
    End Function

    Private Shared Function Member(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetProperty(name, Flags).GetValue(target)
    End Function

    ''' <summary>The text of the report preview last opened.</summary>
    Private Shared Function Preview() As String
        Return Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType().Name = "StiPreviewForm").Controls.OfType(Of TextBox)().First().Text
    End Function

    Private Shared Sub Click(ByVal target As Object, ByVal handler As String)
        target.GetType().GetMethod(handler, Flags).Invoke(target, New Object() {target, EventArgs.Empty})
    End Sub

    Private Shared Function Run(ByVal moduleName As String, ByVal name As String, ParamArray args As Object()) As Object
        Return GetType(Splash).Assembly.GetType("AbstractPlus." & moduleName).GetMethod(name, Flags).Invoke(Nothing, args)
    End Function

    <Fact>
    Public Sub CaseFindingListsTheRegistryAbstractsAndRatesCompletenessByWhatWasFound()
        ' An abstract the program saved is listed beside the others; a case the auditor found
        ' missing is added as a new case-finding abstract and counted.
        Run("General", "ResetFlags_Counters")
        GlobalVariables.g_iSelectedAbstract = 0
        GlobalVariables.g_bNew = True
        Run("Abstract", "LoadAbstractPlusMain")
        GlobalVariables.g_pnlMain.Controls.Find("2230", True)(0).Text = "GREEN"
        GlobalVariables.g_pnlMain.Controls.Find("2240", True)(0).Text = "HELEN"
        Assert.True(CBool(Run("Abstract", "SaveAbstracts", False)))
        Sql("AbsPlus", "INSERT INTO Abstracts (AbsRefID, NameX, CaseFound, CountAsNotReported) VALUES (9, 'BROWN, CAL', 2, 1)")
        Sql("AbsPlus", "INSERT INTO Abstracts_4 (AbsRefID) VALUES (9)")

        Dim finding As New OpenCaseFinding()
        finding.Show()
        Click(finding, "btnQuery_Click")
        Dim found As DataGridView = CType(Member(finding, "tblResults"), DataGridView)
        Dim added As DataGridView = CType(Member(finding, "tblResultsNew"), DataGridView)
        Assert.Equal({"GREEN, HELEN", "JONES, BOB", "SMITH, ANNA"}, found.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("fldName").Value)).OrderBy(Function(n) n).ToArray())
        Assert.Equal(1, added.RowCount)

        ' Ticking a Found box: the grid raises the content click before it commits the box (the
        ' picker opens, the source picked goes into the row), then commits the box.
        Dim picker As New Timer With {.Interval = 100}
        AddHandler picker.Tick, Sub()
                                    Dim sources As SelectCaseSources = Application.OpenForms.OfType(Of SelectCaseSources)().FirstOrDefault(Function(f) f.Visible)
                                    If sources Is Nothing Then Exit Sub
                                    Dim list As ListBox = CType(Member(sources, "lstCaseSources"), ListBox)
                                    list.SelectedIndex = list.Items.Cast(Of ListItem).ToList().FindIndex(Function(i) i.Text = "Pathology reports")
                                    Click(sources, "btnOK_Click")
                                End Sub
        picker.Start()
        Dim row As DataGridViewRow = found.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("fldName").Value) = "SMITH, ANNA")
        found.CurrentCell = row.Cells("fldFound")
        found.GetType().GetMethod("OnCellContentClick", Flags).Invoke(found, {New DataGridViewCellEventArgs(row.Cells("fldFound").ColumnIndex, row.Index)})
        row.Cells("fldFound").Value = "1"
        picker.Stop()
        Assert.Equal(1, CInt(Sql("AbsPlus", "SELECT CaseFound FROM Abstracts WHERE AbsRefID = 1")))
        Assert.Equal("Pathology reports", CStr(Sql("AbsPlus", "SELECT CaseSource FROM Abstracts WHERE AbsRefID = 1")))
        ' One registry abstract found in a source: 1 reported of the 2 cases counted.
        Assert.Equal(0.5, CDbl(GlobalVariables.objDBManager.GetCaseFindingRate().Rows(0)("Percentage")), 6)
        ' A new case not counted as unreported leaves the registry complete.
        GlobalVariables.objDBManager.SaveCaseFinding(9, 2, "Disease index", String.Empty, String.Empty, 0)
        Assert.Equal(1.0, CDbl(GlobalVariables.objDBManager.GetCaseFindingRate().Rows(0)("Percentage")), 6)

        ' Reported tumors lists the abstracts found reported.
        Dim reported As New ReportedTumors()
        reported.Show()
        Dim rows As DataTable = CType(CType(Member(reported, "dgTumors"), DataGridView).DataSource, DataTable)
        Assert.Equal({"SMITH, ANNA"}, rows.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("NameX"))).ToArray())
    End Sub

    <Fact>
    Public Sub AuditDisplayTypeListsItsEditSetsEditsAndSavesAnEditsOwnOption()
        GlobalVariables.g_bAdminPass = True
        Dim display As New ManageAuditDisplayTypes()
        display.Show()
        ' The left button with no display field selected does nothing; a copy with no abstract display picked asks for one.
        Click(display, "btnLeftDF_Click")
        CType(Member(display, "txtDisplayTypeName"), TextBox).Text = "Audit copy"
        Click(display, "btnRightDT_Click")
        Assert.Contains("Display Type Name", captions)
        CType(Member(display, "txtDisplayTypeName"), TextBox).Text = String.Empty
        Dim edits As DataGridView = CType(Member(display, "tblIndividualEDITS"), DataGridView)
        Assert.Equal(5, edits.RowCount)
        Assert.Equal("Hospital Reporting (5 Edits)", CType(Member(display, "lblEditSetIE"), Label).Text)

        Dim row As DataGridViewRow = edits.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "Primary Site (NAACCR)")
        row.Cells(2).Value = True
        ' The editset's own skip-on-fail option is stored as the display's SkipFail.
        CType(Member(display, "chkFailed"), CheckBox).Checked = True
        Click(display, "btnSave_Click")
        Assert.NotEqual(0, CInt(Sql("Custom", "SELECT Suppress FROM EditConfigExceptions WHERE DisplayID = 2 AND EditName = 'Primary Site (NAACCR)'")))
        Assert.NotEqual(0, CInt(Sql("Custom", "SELECT SkipFail FROM Preferences WHERE DisplayID = 2")))
        ' The edits left alone keep the edit set's options: no exception marks them skip-if-empty.
        Assert.Equal(0, CInt(Sql("Custom", "SELECT COUNT(*) FROM EditConfigExceptions WHERE DisplayID = 2 AND SkipEmpty <> 0")))
    End Sub

    <Fact>
    Public Sub DiscrepancyCodesSavedAreTheCaseSourcesTheAuditorPicksFrom()
        Dim codes As DataTable = CType(Run("General", "BuildValueTable"), DataTable)
        For Each label As String In {"Tumor board", "Pathology reports"}
            Dim code As DataRow = codes.NewRow()
            code("Label") = label
            codes.Rows.Add(code)
        Next
        GlobalVariables.objDisplayHandler.DeleteAuditDiscrepancyTableValues("CaseSource")
        GlobalVariables.objDisplayHandler.SaveAuditDiscrepancyTableValues(codes, "CaseSource")

        Dim picker As New SelectCaseSources With {.strTumor = "1-SMITH, ANNA", .strCasesource = "Tumor board"}
        picker.Show()
        Dim list As ListBox = CType(Member(picker, "lstCaseSources"), ListBox)
        Assert.Equal({"Pathology reports", "Tumor board"}, list.Items.Cast(Of ListItem).Select(Function(i) i.Text).ToArray())
        Assert.Equal("Tumor board", CType(list.SelectedItem, ListItem).Text)
    End Sub

    <Fact>
    Public Sub ReabstractOpensTheAbstractWithAnAuditFieldBesideEachAuditedItem()
        OpenReabstractOfAbstract1()

        Assert.NotNull(GlobalVariables.objAuditbuffer)
        Assert.Equal("C509", CStr(GlobalVariables.objbuffer.Select("FieldName = 'PSite'")(0)("FieldValue")).Trim)
        ' Audited items get their agreement box and discrepancy lists: the primary site its own
        ' discrepancies, sex the general ones.
        Dim Items = Function(name As String) CType(GlobalVariables.g_pnlMain.Controls.Find(name, True)(0), ComboBox).Items.Cast(Of ListItem).Select(Function(i) i.Text).ToList()
        Assert.Contains("Subsite", Items("dis400"))
        Assert.Contains("Coding error", Items("dis220"))
        Assert.Contains("Coding", Items("typ400"))
        Assert.NotEmpty(GlobalVariables.g_pnlMain.Controls.Find("chk400", True))

        ' The reabstracted value is saved as the abstract's audit record, counted as an error.
        Dim Audited = Function(name As String) GlobalVariables.g_pnlMain.Controls.Find(name, True)(0)
        Audited("txt2230").Text = "SMYTH"
        CType(Audited("chk2230"), CheckBox).Checked = True
        Assert.True(CBool(Run("Abstract", "SaveAbstracts", False)))
        Assert.Equal("SMYTH", CStr(Sql("AbsPlus", "SELECT LastName FROM Audit WHERE AbsRefID = 1")))

        ' Saved again with the items its edits need, the audit is complete; opened again, it
        ' shows what was saved.
        For Each item As String() In {({"txt390", "20240310"}), ({"txt400", "C509"}), ({"txt522", "8500"}), ({"txt540", "0000012345"}), ({"txt570", "AUD"})}
            Audited(item(0)).Text = item(1)
        Next
        For Each item As String() In {({"cbo220", "2 "}), ({"cbo410", "1 "}), ({"cbo523", "3 "})}
            Dim list As ComboBox = CType(Audited(item(0)), ComboBox)
            list.SelectedIndex = Enumerable.Range(0, list.Items.Count).First(Function(i) list.GetItemText(list.Items(i)).StartsWith(item(1)))
        Next
        Assert.True(CBool(Run("Abstract", "SaveAbstracts", False)))
        Assert.Equal(0, CInt(Run("Abstract", "RunEdit", False)))
        Assert.Equal("1", CStr(Sql("AbsPlus", "SELECT Completed FROM Audit WHERE AbsRefID = 1")))
        Run("Abstract", "LoadAbstractPlusMain")
        Assert.Equal("SMYTH", Audited("txt2230").Text)
        Assert.Equal("C509", Audited("txt400").Text)
        ' Its error boxes come back ticked, so reconciled (a comment typed, saved) it keeps its
        ' count: the six items the completing edit run found differing from the abstract.
        Assert.True(CType(Audited("chk2230"), CheckBox).Checked)
        ' An error box cleared and ticked again marks the audit changed.
        CType(Audited("chk2230"), CheckBox).Checked = False
        CType(Audited("chk2230"), CheckBox).Checked = True
        Assert.True(GlobalVariables.g_bAbstractChanged)
        ' Saved with no text box changed since the start, it is saved without a message.
        GlobalVariables.g_TBChangedName = Nothing
        Assert.True(CBool(Run("Abstract", "SaveAbstracts", False)))
        Audited("rec2230").Text = "Name checked"
        Assert.True(CBool(Run("Abstract", "SaveAbstracts", False)))
        Assert.Equal(6, CInt(Sql("AbsPlus", "SELECT AuditErrorCount FROM Audit WHERE AbsRefID = 1")))

        ' The reports and the export of completed audits list the audited items.
        Run("PrintAuditReports", "CreateAuditByPatientReport", "By Patient", String.Empty, False)
        Assert.Contains("SMYTH", Preview())
        ' The sex row shows the abstract's sex beside the audited one.
        Assert.Matches("Sex .*\(Female\).*\(Female\)", Preview())
        Run("PrintAuditReports", "CreateAuditDataQualityReport", "Results", String.Empty, False)
        Assert.Contains("HistTypeICDO3", Preview())
        Dim audits As String = Path.Combine(folder, "Audit")
        Directory.CreateDirectory(audits)
        IO.File.Copy(Path.Combine(folder, "Audit.mdb"), Path.Combine(audits, "TEST_REABSTRACT.mdb"))
        GlobalVariables.objAppConfig.AuditDatabasePath = audits
        GlobalVariables.g_sAuditType = "REABSTRACT"
        Dim export As New ExportAudit()
        export.Show()
        CType(Member(export, "cboDBName"), ComboBox).SelectedIndex = 0
        Click(export, "btnSelect_Click")
        Assert.True(CType(Member(export, "btnExport"), Button).Enabled)
        Assert.Equal("SMYTH", CStr(CType(GetType(ExportAudit).GetField("objAudits", Flags).GetValue(export), DataTable).Rows(0)("LastName")))
    End Sub

    <Fact>
    Public Sub AnAuditWithAnErrorLackingItsClassificationIsNotSavedAndStaysChanged()
        OpenReabstractOfAbstract1()
        Dim Audited = Function(name As String) GlobalVariables.g_pnlMain.Controls.Find(name, True)(0)
        Audited("txt2230").Text = "SMYTH"
        Assert.True(CBool(Run("Abstract", "SaveAbstracts", False)))
        Sql("AbsPlus", "UPDATE Audit SET Completed = 1 WHERE AbsRefID = 1")

        ' On a completed audit, an error ticked with no classification is refused, and the
        ' change is still marked unsaved.
        Audited("txt2230").Text = "SMYTHE"
        CType(Audited("chk2230"), CheckBox).Checked = True
        CType(Audited("cls2230"), ComboBox).SelectedIndex = -1
        Assert.True(GlobalVariables.g_bAbstractChanged)
        Assert.False(CBool(Run("Abstract", "SaveAbstracts", True)))
        Assert.True(GlobalVariables.g_bAbstractChanged)
        Assert.Equal("SMYTH", CStr(Sql("AbsPlus", "SELECT LastName FROM Audit WHERE AbsRefID = 1")))
    End Sub

    <Fact>
    Public Sub ACaseTheAuditorFindsKeepsItsTypedValuesAndIsDetailedInTheTumorReport()
        GlobalVariables.g_iSelectedAbstract = 0
        Dim finding As New OpenCaseFinding()
        finding.Show()
        Click(finding, "btnNewAbs_Click")
        Dim Typed = Function(item As String) GlobalVariables.g_pnlMain.Controls.Find(item, True)(0)
        Typed("2230").Text = "WHITE"
        Typed("400").Text = "C341"
        Assert.True(CBool(Run("Abstract", "SaveAbstracts", False)))
        Run("Abstract", "RunEdit", False)
        Assert.Equal("WHITE", CStr(Sql("AbsPlus", "SELECT LastName FROM Abstracts WHERE CaseFound = 2")))
        Assert.Equal("C341", CStr(Sql("AbsPlus", "SELECT PSite FROM Abstracts WHERE CaseFound = 2")))

        ' With no source or comment given yet, the tumor detail lists its items.
        Run("PrintAuditReports", "CreateTumorsByPatientReport", "Tumors by Patient (before reconciliation)")
        Assert.Contains("C341", Preview())
    End Sub

    <Fact>
    Public Sub CaseFindingReportCountsTheCasesFoundBySource()
        GlobalVariables.objDBManager.SaveCaseFinding(1, 1, "Pathology reports", String.Empty, String.Empty, 0)
        Run("PrintAuditReports", "CreateCasefindingReport", "Case Finding", String.Empty, False)
        Assert.Contains("Pathology reports", Preview())
    End Sub

    <Fact>
    Public Sub AuditReportCaptionNamesTheAbstractsFacility()
        Sql("Audit", "INSERT INTO HospCodes ([Value], [Label]) VALUES ('0000012345', 'General Hospital')")
        Assert.Equal("0000012345 - General Hospital", GlobalVariables.objDBManager.GetFacilityForAuditPrinting(GlobalVariables.dbConnection.Audit))
    End Sub

End Class
