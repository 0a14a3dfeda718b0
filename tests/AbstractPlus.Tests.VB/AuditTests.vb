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
        Sql("AbsPlus", "INSERT INTO Abstracts (AbsRefID, LastName, FirstName, NameX, Sex, PSite, RepHosp, CaseFound) VALUES " &
            "(1, 'SMITH', 'ANNA', 'SMITH, ANNA', '2', 'C509', '0000012345', 0), (2, 'JONES', 'BOB', 'JONES, BOB', '1', 'C619', '0000012345', 0)")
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

    Private Shared Sub Click(ByVal target As Object, ByVal handler As String)
        target.GetType().GetMethod(handler, Flags).Invoke(target, New Object() {target, EventArgs.Empty})
    End Sub

    Private Shared Function Run(ByVal moduleName As String, ByVal name As String, ParamArray args As Object()) As Object
        Return GetType(Splash).Assembly.GetType("AbstractPlus." & moduleName).GetMethod(name, Flags).Invoke(Nothing, args)
    End Function

    <Fact>
    Public Sub CaseFindingListsTheRegistryAbstractsAndRatesCompletenessByWhatWasFound()
        ' A case the auditor found missing, added as a new case-finding abstract and counted.
        Sql("AbsPlus", "INSERT INTO Abstracts (AbsRefID, NameX, CaseFound, CountAsNotReported) VALUES (3, 'BROWN, CAL', 2, 1)")
        Sql("AbsPlus", "INSERT INTO Abstracts_4 (AbsRefID) VALUES (3)")

        Dim finding As New OpenCaseFinding()
        finding.Show()
        Click(finding, "btnQuery_Click")
        Dim found As DataGridView = CType(Member(finding, "tblResults"), DataGridView)
        Dim added As DataGridView = CType(Member(finding, "tblResultsNew"), DataGridView)
        Assert.Equal({"JONES, BOB", "SMITH, ANNA"}, found.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("fldName").Value)).ToArray())
        Assert.Equal(1, added.RowCount)

        ' One registry abstract found in a source: 1 reported of the 2 cases counted.
        GlobalVariables.objDBManager.SaveCaseFinding(1, 1, "Pathology reports", String.Empty, String.Empty, 0)
        Assert.Equal(0.5, CDbl(GlobalVariables.objDBManager.GetCaseFindingRate().Rows(0)("Percentage")), 6)
        ' A new case not counted as unreported leaves the registry complete.
        GlobalVariables.objDBManager.SaveCaseFinding(3, 2, "Disease index", String.Empty, String.Empty, 0)
        Assert.Equal(1.0, CDbl(GlobalVariables.objDBManager.GetCaseFindingRate().Rows(0)("Percentage")), 6)
        Assert.Equal("Pathology reports", CStr(Sql("AbsPlus", "SELECT CaseSource FROM Abstracts WHERE AbsRefID = 1")))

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
        Dim edits As DataGridView = CType(Member(display, "tblIndividualEDITS"), DataGridView)
        Assert.Equal(5, edits.RowCount)
        Assert.Equal("Hospital Reporting (5 Edits)", CType(Member(display, "lblEditSetIE"), Label).Text)

        Dim row As DataGridViewRow = edits.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "Primary Site (NAACCR)")
        row.Cells(2).Value = True
        Click(display, "btnSave_Click")
        Assert.NotEqual(0, CInt(Sql("Custom", "SELECT Suppress FROM EditConfigExceptions WHERE DisplayID = 2 AND EditName = 'Primary Site (NAACCR)'")))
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
        Run("General", "ResetFlags_Counters")
        GlobalVariables.g_sAuditType = "Reabstract"
        GlobalVariables.g_bAudit = True
        GlobalVariables.g_iSelectedAbstract = 1
        GlobalVariables.g_lDisplayType = 2
        Run("Abstract", "LoadAbstractPlusMain")

        Assert.NotNull(GlobalVariables.objAuditbuffer)
        Assert.Equal("C509", CStr(GlobalVariables.objbuffer.Select("FieldName = 'PSite'")(0)("FieldValue")).Trim)
        ' Audited items get their agreement box and discrepancy lists: the primary site its own
        ' discrepancies, sex the general ones.
        Dim Items = Function(name As String) CType(GlobalVariables.g_pnlMain.Controls.Find(name, True)(0), ComboBox).Items.Cast(Of ListItem).Select(Function(i) i.Text).ToList()
        Assert.Contains("Subsite", Items("dis400"))
        Assert.Contains("Coding error", Items("dis220"))
        Assert.Contains("Coding", Items("typ400"))
        Assert.NotEmpty(GlobalVariables.g_pnlMain.Controls.Find("chk400", True))

        ' The reabstracted value is saved as the abstract's audit record.
        GlobalVariables.g_pnlMain.Controls.Find("txt2230", True)(0).Text = "SMYTH"
        Run("Abstract", "SaveAbstracts", False)
        Assert.Equal("SMYTH", CStr(Sql("AbsPlus", "SELECT LastName FROM Audit WHERE AbsRefID = 1")))
    End Sub

    <Fact>
    Public Sub CaseFindingReportCountsTheCasesFoundBySource()
        GlobalVariables.objDBManager.SaveCaseFinding(1, 1, "Pathology reports", String.Empty, String.Empty, 0)
        Run("PrintAuditReports", "CreateCasefindingReport", "Case Finding", String.Empty, False)
        Dim preview As Form = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType().Name = "StiPreviewForm")
        Assert.Contains("Pathology reports", preview.Controls.OfType(Of TextBox)().First().Text)
    End Sub

    <Fact>
    Public Sub AuditReportCaptionNamesTheAbstractsFacility()
        Sql("Audit", "INSERT INTO HospCodes ([Value], [Label]) VALUES ('0000012345', 'General Hospital')")
        Assert.Equal("0000012345 - General Hospital", GlobalVariables.objDBManager.GetFacilityForAuditPrinting(GlobalVariables.dbConnection.Audit))
    End Sub

End Class
