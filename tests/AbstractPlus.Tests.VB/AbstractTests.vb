Imports AbstractPlus
Imports AbstractPlus.Common
Imports AbstractPlus.DAL
Imports AbstractPlus.Entities

''' <summary>
''' Part 001's abstracts on databases made from the shipped scripts, through the program's own
''' classes as its start-up joins them: a new abstract's entry screen, its save and close, Open
''' Abstract, the lookups the layout names, and the M-type record change rule.
''' </summary>
Public Class AbstractTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    Private ReadOnly folder As String = TestDatabases.Create()
    Private ReadOnly captions As New List(Of String)
    Private ReadOnly dismiss As Timer
    Private ReadOnly splash As Splash

    ''' <summary>The program's start-up steps (splash, Main's globals) and a signed-in user.</summary>
    Public Sub New()
        dismiss = DismissMessageBoxes(captions)
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' A program starts once: its configuration and connections are made afresh for each
        ' test's databases.
        FreshStart()
        MyConfig.Initialize(Path.Combine(folder, "MyConfig.cfg"))
        GetType(NAACCRDictionary).GetField("dbConnection", Flags).SetValue(Nothing, New DBConnection()) ' the layout's own
        AppConfiguration.LoadAppConfig()
        splash = New Splash()
        splash.Show()
        Dim main As Type = GetType(Splash).Assembly.GetType("AbstractPlus.Main")
        Assert.True(CBool(main.GetMethod("InitProgramGlobals", Flags).Invoke(Nothing, Nothing)))
        ' What the login sets: the field capitalization (LoginForm_Load) and the signed-in user.
        GlobalVariables.fieldCapitalizationInfo = GlobalVariables.objDatamanager.GetFieldCapitalization()
        GlobalVariables.g_UserInfo = New UserInformation With {.UserID = "TESTER", .Name = "Test Registrar", .Initials = "TRG"}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        GlobalVariables.g_bAbstractChanged = False
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name = "AbstractPlusMain").ToList()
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

    ''' <summary>Calls a member of one of 001's modules (Friend to the program).</summary>
    Private Shared Function Run(ByVal moduleName As String, ByVal name As String, ParamArray args As Object()) As Object
        Return GetType(Splash).Assembly.GetType("AbstractPlus." & moduleName).GetMethod(name, Flags).Invoke(Nothing, args)
    End Function

    Private Shared Function ModuleField(ByVal moduleName As String, ByVal name As String) As FieldInfo
        Return GetType(Splash).Assembly.GetType("AbstractPlus." & moduleName).GetField(name, Flags)
    End Function

    ''' <summary>A new abstract as File > New opens it.</summary>
    Private Sub NewAbstract()
        Run("General", "ResetFlags_Counters")
        GlobalVariables.g_iSelectedAbstract = 0
        GlobalVariables.g_bNew = True
        GlobalVariables.g_lDisplayType = 1
        Run("Abstract", "LoadAbstractPlusMain")
    End Sub

    Private Shared Function Field(ByVal item As Integer) As Control
        Return GlobalVariables.g_pnlMain.Controls.Find(CStr(item), True)(0)
    End Function

    ''' <summary>A text field of the entry screen's text pane.</summary>
    Private Shared Function TextField(ByVal item As Integer) As Control
        Return GlobalVariables.g_pnlAlternate.Controls.Find(CStr(item), True)(0)
    End Function

    ''' <summary>The program's entry screen (My.Forms); its MDI window holds the menus.</summary>
    Private Shared Function EntryScreen() As Form
        Dim forms As Object = GetType(Splash).Assembly.GetType("AbstractPlus.My.MyProject").GetProperty("Forms", Flags).GetValue(Nothing)
        Return CType(forms.GetType().GetProperty("AbstractPlusMain", Flags).GetValue(forms), Form)
    End Function

    Private Shared Sub ClickMenu(ByVal mdi As Form, ByVal item As String)
        CType(mdi.GetType().GetProperty(item, Flags).GetValue(mdi), ToolStripMenuItem).PerformClick()
    End Sub

    <Fact>
    Public Sub NewAbstractShowsTheDisplaySectionsAndSavesWithItsSiteRecode()
        NewAbstract()

        ' Each section of the display is a panel of the entry screen, headed by a label tagged
        ' with its SectionID, in section order; the section list leaves out the text fields.
        Dim panels As List(Of Panel) = GlobalVariables.g_pnlMain.Controls.OfType(Of Panel)().ToList()
        Assert.Equal({"Demographics", "Cancer Identification", "Stage", "SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD", "Treatment", "Follow-up", "Administration", "Text Fields"},
                     panels.Select(Function(p) p.Name).ToArray())
        Assert.Equal(2, CInt(panels(1).Controls.OfType(Of Label)().First().Tag))
        Assert.Equal(7, GlobalVariables.g_cboSections.Items.Count)
        Assert.True(GlobalVariables.g_pnlMain.Width > 0)
        Assert.True(CBool(ModuleField("Abstract", "enable2018StagingLibrary").GetValue(Nothing)))

        Field(2230).Text = "SMITH"
        Field(390).Text = "20240310"
        Field(400).Text = "C504"
        Field(522).Text = "8500"
        ' The remarks are typed in the text pane.
        TextField(2680).Text = "Left breast mass found on screening"
        Assert.True(CBool(Run("Abstract", "SaveAbstracts", False)))

        Dim id As Integer = GlobalVariables.g_iSelectedAbstract
        Assert.True(id > 0)
        ' Read back as the program reads it, through its data manager's connection.
        Using cmd As New OleDbCommand("SELECT LastName, PSite, HistTypeICDO3, grpSite1, TxRemarks FROM Abstracts, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_5.AbsRefID AND Abstracts.AbsRefID = ?", GlobalVariables.objDBManager.conAbsPlus)
            cmd.Parameters.AddWithValue("@AbsRefID", id)
            Using r As OleDbDataReader = cmd.ExecuteReader()
                Assert.True(r.Read())
                Assert.Equal("SMITH", r("LastName").ToString.Trim)
                Assert.Equal("Left breast mass found on screening", r("TxRemarks").ToString)
                Assert.Equal("C504", r("PSite").ToString.Trim)
                Assert.Equal("8500", r("HistTypeICDO3").ToString.Trim)
                ' The SEER site recode of a breast site is computed on save.
                Assert.Equal("26000", r("grpSite1").ToString.Trim)
            End Using
        End Using
        ' No message but the start's EDITS version check (the test runs beside the runner, not the program).
        Dim versionCheck As String = New Resources.ResourceManager("AbstractPlus.Resources", GetType(Splash).Assembly).GetString("VerCheckVersionDLLTitle")
        Assert.All(captions, Sub(c) Assert.Equal(versionCheck, c))
    End Sub

    <Fact>
    Public Sub AChangeAfterASaveOrACancelledCloseIsAskedAboutOnClose()
        ' The save question is answered Cancel, then No.
        Dim asked As New List(Of String)
        Dim answers As New Queue(Of String)({"btnCancel", "btnNo"})
        Dim answer As New Timer With {.Interval = 100}
        AddHandler answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name = "SaveAbstract" AndAlso o.Visible).ToList()
                                        asked.Add(f.Controls(0).Text)
                                        CType(f.GetType().GetProperty(answers.Dequeue(), Flags).GetValue(f), Button).PerformClick()
                                    Next
                                End Sub
        answer.Start()
        ' Typed in full, a new abstract passes its edits, so its save completes it.
        Dim main As Form = Nothing
        Dim mdi As Form = Nothing
        Dim SaveInFull = Sub()
                             NewAbstract()
                             main = EntryScreen()
                             mdi = main.MdiParent
                             For Each item In {Tuple.Create(2230, "SMITH"), Tuple.Create(390, "20240310"), Tuple.Create(400, "C509"), Tuple.Create(522, "8500"), Tuple.Create(540, "0000012345"), Tuple.Create(570, "AUD")}
                                 Field(item.Item1).Text = item.Item2
                             Next
                             For Each item In {Tuple.Create(220, "2 "), Tuple.Create(410, "1 "), Tuple.Create(523, "3 ")}
                                 Dim list As ComboBox = CType(Field(item.Item1), ComboBox)
                                 list.SelectedIndex = Enumerable.Range(0, list.Items.Count).First(Function(i) list.GetItemText(list.Items(i)).StartsWith(item.Item2))
                             Next
                             ClickMenu(mdi, "MnuSaveAbstracts")
                         End Sub

        ' The Date Case Completed the save's edit run writes is no change: Close asks nothing.
        SaveInFull()
        Assert.NotEmpty(Field(2090).Text.Trim())
        ClickMenu(mdi, "MnuCloseAbstract")
        Assert.Empty(asked)
        Assert.True(main.IsDisposed)

        SaveInFull()
        Field(2240).Text = "ANN"
        ClickMenu(mdi, "MnuCloseAbstract")
        ' Cancelled: the abstract stays open with the typed value, and the next Close asks again.
        Assert.Equal(1, asked.Count)
        Assert.False(main.IsDisposed)
        Assert.Equal("ANN", Field(2240).Text)
        ClickMenu(mdi, "MnuCloseAbstract")
        answer.Stop()
        Assert.Equal({"The abstract has changed. Save the changes?", "The abstract has changed. Save the changes?"}, asked)
        Assert.True(main.IsDisposed)
    End Sub

    <Fact>
    Public Sub OpenAbstractFindsAnAbstractByItsMedicalRecordNumber()
        NewAbstract()
        Dim mdi As Form = EntryScreen().MdiParent
        Field(2230).Text = "SMITH"
        Field(2300).Text = "MR10002"
        TextField(2680).Text = "Seen at the breast clinic"
        ClickMenu(mdi, "MnuSaveAbstracts")
        Dim id As Integer = GlobalVariables.g_iSelectedAbstract
        ClickMenu(mdi, "MnuCloseAbstract")

        ' File > Open Abstract: the number as typed finds the abstract, which opens with its text.
        ClickMenu(mdi, "MnuOpenAbstract")
        Dim find As Form = Application.OpenForms.Cast(Of Form)().First(Function(o) o.GetType().Name = "OpenFind" AndAlso o.Visible)
        find.Controls.Find("txtMedRec", True)(0).Text = "MR10002"
        CType(find.Controls.Find("btnQuery", True)(0), Button).PerformClick()
        Dim results As DataGridView = CType(find.Controls.Find("tblResults", True)(0), DataGridView)
        Assert.Equal(1, results.RowCount)
        Assert.Equal(CStr(id), CStr(results.Rows(0).Cells("fldAbstractID").Value))
        ' A date of birth is checked as the box is left: 29 February of 2000 is a date, of 1900 not.
        captions.Clear()
        For Each dob As String In {"20000229", "19000229"}
            find.Controls.Find("txtDOB", True)(0).Text = dob
            find.GetType().GetMethod("txtDOB_Leave", Flags).Invoke(find, {find, EventArgs.Empty})
        Next
        Assert.Single(captions)
        find.Controls.Find("txtDOB", True)(0).Text = ""
        CType(find.Controls.Find("btnSelect", True)(0), Button).PerformClick()
        Assert.Equal("MR10002", Field(2300).Text.Trim())
        Assert.Equal("Seen at the breast clinic", TextField(2680).Text)
    End Sub

    <Fact>
    Public Sub AnAbstractLockedByAnotherUserIsNotOverwrittenBySave()
        NewAbstract()
        Field(2230).Text = "SMITH"
        Assert.True(CBool(Run("Abstract", "SaveAbstracts", False)))
        Dim id As Integer = GlobalVariables.g_iSelectedAbstract

        ' Another registrar opens the abstract and holds its lock.
        For Each text As String In {"INSERT INTO Users (Name, UserID, Initials, PasswordReset) VALUES ('Other Registrar', 'OTHER', 'ORG', ?)",
                                    "INSERT INTO AbstractLock (UserID, DateTimeStamp, AbsRefID) VALUES ('OTHER', ?, ?)"}
            Using cmd As New OleDbCommand(text, GlobalVariables.objDBManager.conAbsPlus)
                cmd.Parameters.AddWithValue("@Date", Date.Today)
                If text.Contains("AbstractLock") Then cmd.Parameters.AddWithValue("@AbsRefID", id)
                cmd.ExecuteNonQuery()
            End Using
        Next

        ' The change is refused and kept on screen, unsaved; the stored abstract is the one saved before.
        Field(2230).Text = "SMYTH"
        Assert.False(CBool(Run("Abstract", "SaveAbstracts", False)))
        Assert.True(GlobalVariables.g_bAbstractChanged)
        Using cmd As New OleDbCommand("SELECT LastName FROM Abstracts WHERE AbsRefID = ?", GlobalVariables.objDBManager.conAbsPlus)
            cmd.Parameters.AddWithValue("@AbsRefID", id)
            Assert.Equal("SMITH", cmd.ExecuteScalar().ToString.Trim)
        End Using
    End Sub

    <Fact>
    Public Sub EditErrorsAndMissingCriticalFieldsMarkTheLabelsOfTheirFields()
        NewAbstract()
        GlobalVariables.colErrors.Add(New EDITS50Wrapper.EditError With {.EditName = "Name--Last (NAACCR)", .Message = "Name--Last is blank",
                                      .ErrorFields = New List(Of EDITS50Wrapper.ErrorField) From {New EDITS50Wrapper.ErrorField With {.FieldNumber = 2230}}})
        ' As CheckCriticalFields lists a missing critical field: its description, from slot 1.
        GlobalVariables.g_sMissingCritical = {Nothing, GlobalVariables.objbuffer.Select("FieldNumber = 400")(0)("FieldDescription").ToString}
        Run("Abstract", "SetErrorMessages")
        Dim mark = Function(item As Integer) GlobalVariables.g_ErrorProvider.GetError(GlobalVariables.g_pnlMain.Controls.Find("lbl" & item, True)(0))
        Assert.Contains("Error: Name--Last is blank", mark(2230))
        Assert.NotEmpty(mark(400))
        Assert.Empty(mark(522))
    End Sub

    <Fact>
    Public Sub LookupFieldsNameTheLookupTheProgramHasForThem()
        NewAbstract()
        For Each pair In {Tuple.Create(90, "County", "CountyTab"), Tuple.Create(400, "PrimarySite", "RPSites"),
                          Tuple.Create(420, "Histology2", "Histology2"), Tuple.Create(522, "Histology3", "Histology3"),
                          Tuple.Create(1290, "SITESPECIFIC", "SurgeryLookup"), Tuple.Create(1634, "SITESPECIFIC", "NeoadjuvantLookup")}
            Dim args As Object() = {CStr(pair.Item1), String.Empty, String.Empty}
            Run("General", "GetFunction_and_Table", args)
            Assert.Equal(pair.Item2, args(1))
            Assert.Equal(pair.Item3, args(2))
        Next

        ' The surgery and neoadjuvant lookups of a breast tumor have their codes and titles.
        Assert.Equal(11, GlobalVariables.objDBManager.GetSurgeryLookup("Surgery_BREAST").Rows.Count)
        Assert.NotEmpty(GlobalVariables.objDBManager.GetSurgeryTitle("Surgery_BREAST"))
        Assert.Equal("neoadjuvTherapyRxEffect_Breast", New Neoadjuvant.NeoadjuvantLookup().getLookupTable("C504", "8500", 2017))
        Assert.Equal(8, GlobalVariables.objDBManager.GetNeoadjuvantLookup("neoadjuvTherapyRxEffect_Breast").Rows.Count)
        Assert.NotEmpty(GlobalVariables.objDBManager.GetNeoadjuvantTitle("neoadjuvTherapyRxEffect_Breast"))

        ' The county grid lists the counties of the diagnosis state.
        Field(80).Text = "NY"
        GlobalVariables.g_strFieldName = "90"
        Dim grid As New GridLookup With {.sFunctionName = "County", .sTableName = "CountyTab", .ItemNumber = 90}
        Assert.True(grid.GetGridLookupValues())
        Dim counties As DataTable = CType(CType(grid.Controls.Find("tblItems", True)(0), DataGridView).DataSource, DataTable)
        Assert.Equal({"001", "005", "047", "061"}, counties.Rows.Cast(Of DataRow).Select(Function(r) r("CODE").ToString).OrderBy(Function(c) c).ToArray())
        grid.Dispose()
    End Sub

    <Fact>
    Public Sub AnAuditCommentIsEditedInItsPopUpAndWrittenBackToItsBox()
        NewAbstract()
        Field(2230).Text = "SMITH"
        Assert.True(CBool(Run("Abstract", "SaveAbstracts", False)))
        Dim id As Integer = GlobalVariables.g_iSelectedAbstract
        GlobalVariables.g_bAbstractChanged = False
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name = "AbstractPlusMain").ToList()
            f.Close()
        Next

        ' Reabstracting the abstract: an audited item has its comment box (adt + item number).
        Run("General", "ResetFlags_Counters")
        GlobalVariables.g_sAuditType = "Reabstract"
        GlobalVariables.g_bAudit = True
        GlobalVariables.g_iSelectedAbstract = id
        GlobalVariables.g_lDisplayType = 2
        Try
            Run("Abstract", "LoadAbstractPlusMain")
            Dim box As TextBox = CType(GlobalVariables.g_pnlMain.Controls.Find("adt2230", True)(0), TextBox)
            box.Text = "Name"
            ' A key typed in the box opens the comment in its pop-up beside it.
            Run("Abstract", "ShowAuditCommentEnter", box, New KeyEventArgs(Keys.A))
            Dim popUp As CommentPopUp = GlobalVariables.g_MyComment
            Assert.True(popUp.Visible)
            Dim text As TextBox = popUp.Controls.OfType(Of TextBox)().First()
            Assert.Equal("Name", text.Text)
            text.Text = "Name spelled as on the pathology report"
            popUp.GetType().GetMethod("btnOK_Click", Flags).Invoke(popUp, New Object() {popUp, EventArgs.Empty})
            Assert.Equal("Name spelled as on the pathology report", box.Text)
        Finally
            GlobalVariables.g_bAudit = False
            GlobalVariables.g_sAuditType = String.Empty
            GlobalVariables.g_lDisplayType = 1
        End Try
    End Sub

    <Fact>
    Public Sub SectionsOfADisplayComeWithTheirIdsInSectionOrder()
        Dim handler As New LookupsHandler With {.conCustom = New OleDbConnection(TestDatabases.ConnectionString(folder, "Custom"))}
        Dim dt As DataTable = handler.GetDistinctSections(1).Tables(0)
        Assert.Equal(8, dt.Rows.Count)
        Assert.Equal("Demographics", dt.Rows(0)("SectionName").ToString)
        Assert.Equal(1, CInt(dt.Rows(0)("SectionID")))
        Assert.Equal({1, 2, 3, 4, 5, 6, 7, 8}, dt.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("SectionID"))).ToArray())
        Assert.Empty(handler.GetDistinctSections(99).Tables(0).Rows)
    End Sub

    <Fact>
    Public Sub MTypeChangesAreThoseOfTrackedFieldsOfAnExportedAbstract()
        NewAbstract()
        Field(400).Text = "C504"
        Field(522).Text = "8500"
        Assert.True(CBool(Run("Abstract", "SaveAbstracts", False)))
        Dim id As Integer = GlobalVariables.g_iSelectedAbstract
        Dim dm As DataManager = GlobalVariables.objDBManager
        Dim before As DataTable = GlobalVariables.objbuffer.Copy()
        Dim after As DataTable = GlobalVariables.objbuffer.Copy()
        after.Select("FieldNumber = 400")(0)("FieldValue") = "C509"
        after.Select("FieldNumber = 522")(0)("FieldValue") = "8520"
        Dim changes As DataTable = Nothing

        ' Not exported yet: no M-type record, whatever changed.
        dm.AddMTypeRecordField("x%f=PSite%n=400|", False)
        ModuleField("Abstract", "MTypeRecordFields").SetValue(Nothing, dm.GetMTypeRecordField())
        Dim args As Object() = {id, before, after, changes}
        Assert.False(CBool(Run("Abstract", "IsMTypeRecord", args)))

        Using cmd As New OleDbCommand("UPDATE Abstracts SET DateOffLoaded = '20261201' WHERE AbsRefID = ?", dm.conAbsPlus)
            cmd.Parameters.AddWithValue("@AbsRefID", id)
            Assert.Equal(1, cmd.ExecuteNonQuery())
        End Using
        ' Exported: only the tracked field's change is an M-type change, with both values.
        Assert.True(CBool(Run("Abstract", "IsMTypeRecord", args)))
        changes = CType(args(3), DataTable)
        Assert.Equal(1, changes.Rows.Count)
        Assert.Equal("400", changes.Rows(0)("FieldNumber").ToString)
        Assert.Equal("C504", changes.Rows(0)("PreviousValue").ToString.Trim)
        Assert.Equal("C509", changes.Rows(0)("NewValue").ToString.Trim)

        ' Nothing logged yet: its change detail is an empty table.
        Assert.Empty(dm.GetChangeLogDetail(id, False).Rows)

        ' Logged on save, the change is listed in the change log.
        GlobalVariables.g_iSelectedAbstract = id
        Assert.True(CBool(Run("Abstract", "LogMTypeRecordValue", changes)))
        Assert.Equal(CStr(id), dm.GetChangeLog().Rows(0)("AbsRefID").ToString)
        Assert.Equal("400", dm.GetChangeLogDetail(id, False).Rows(0)("FieldNumber").ToString)

        ' A tracked field with no previous row is compared with no value, not with the value of
        ' the tracked field before it.
        dm.AddMTypeRecordField("x%f=PSite%n=400|x%f=HistTypeICDO3%n=522|", False)
        ModuleField("Abstract", "MTypeRecordFields").SetValue(Nothing, dm.GetMTypeRecordField())
        before.Select("FieldNumber = 522")(0).Delete()
        after.Select("FieldNumber = 400")(0)("FieldValue") = before.Select("FieldNumber = 400")(0)("FieldValue")
        args = {id, before, after, Nothing}
        Assert.True(CBool(Run("Abstract", "IsMTypeRecord", args)))
        changes = CType(args(3), DataTable)
        Assert.Equal(1, changes.Rows.Count)
        Assert.Equal({"522", "", "8520"}, {changes.Rows(0)("FieldNumber").ToString, changes.Rows(0)("PreviousValue").ToString, changes.Rows(0)("NewValue").ToString.Trim})
    End Sub

End Class
