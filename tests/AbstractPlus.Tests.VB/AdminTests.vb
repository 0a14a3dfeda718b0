Imports AbstractPlus
Imports AbstractPlus.Common
Imports AbstractPlus.Entities

''' <summary>
''' Part 001's administration and sign-in jobs on databases made from the shipped scripts, after
''' the program's own start (splash, globals), through its screens' handlers: preferences, display
''' types with a field's properties, their edit options and projects, a new display type in New
''' Abstract, Options > Show EDITS Errors, Batch Recheck EDITS, backup, restore, users, the
''' administrator's login, and a user's login, password change and forgotten password under the
''' password policy, expiry and history.
''' </summary>
Public Class AdminTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    Private ReadOnly captions As New List(Of String)
    Private ReadOnly folder As String
    Private ReadOnly dismiss As Timer

    ''' <summary>Starts the program on new databases; user ADMIN1 (password Registrar2026) is signed in.</summary>
    Public Sub New()
        dismiss = DismissMessageBoxes(captions)
        folder = TestDatabases.Create()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        MyConfig.Initialize(Path.Combine(folder, "MyConfig.cfg"))
        MyConfig.SetOption("AccessDatabasePath", folder)
        AppConfiguration.LoadAppConfig()
        GlobalVariables.dbConnection = Nothing
        ' The dictionary builder keeps the connections of the first start in the process.
        GetType(AbstractPlus.Common.NAACCRDictionary).GetField("dbConnection", Flags).SetValue(Nothing, New DBConnection())
        Dim splash As New Splash()
        splash.Show()
        GetType(Splash).Assembly.GetType("AbstractPlus.Main").GetMethod("InitProgramGlobals", Flags).Invoke(Nothing, Nothing)
        splash.Close()
        AddUser("ADMIN1", "Registrar2026", Date.Today.AddDays(90))
        GlobalVariables.g_UserInfo = GlobalVariables.objDBManager.LogInUser("ADMIN1")
        captions.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        GlobalVariables.g_bAbstractChanged = False
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name = "AbstractPlusMain").ToList()
            f.Close()
        Next
        dismiss.Stop()
    End Sub

    Private Shared Function Hash(ByVal salt As String, ByVal text As String) As String
        Return CStr(GetType(Splash).Assembly.GetType("AbstractPlus.Encryption").GetMethod("GenerateHashDigest", Flags).Invoke(Nothing, {salt, text}))
    End Function

    Private Shared Sub AddUser(ByVal id As String, ByVal password As String, ByVal expires As Date)
        Dim u As New UserInformation With {.Name = "Registrar " & id, .UserID = id, .Initials = id.Substring(0, 3), .Salt = "s" & id, .PasswordExpires = expires, .ForceSetChallengeQuestions = False}
        u.Password = Hash(u.Salt, password)
        GlobalVariables.objDBManager.AddUser(u)
        GlobalVariables.objDBManager.UpdateUserPasswordHistory(u.UserID, u.Password, GlobalVariables.objApp.PasswordHistory)
    End Sub

    Private Shared Function Resource(ByVal name As String) As String
        Return CStr(GetType(Splash).Assembly.GetType("AbstractPlus.My.Resources.Resources").GetProperty(name, Flags).GetValue(Nothing))
    End Function

    Private Shared Sub Click(ByVal target As Object, ByVal handler As String)
        target.GetType().GetMethod(handler, Flags).Invoke(target, {target, EventArgs.Empty})
    End Sub

    Private Shared Function Ctl(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.GetType().GetProperty(name, Flags).GetValue(form), T)
    End Function

    Private Function Scalar(ByVal db As String, ByVal sql As String, ByVal ParamArray values As Object()) As Object
        Using cn As New OleDbConnection(TestDatabases.ConnectionString(folder, db))
            cn.Open()
            Using cmd As New OleDbCommand(sql, cn)
                For Each v As Object In values
                    cmd.Parameters.AddWithValue("?", v)
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Function Login(ByVal id As String, ByVal password As String) As LoginForm
        GlobalVariables.g_bLogOnSuccessful = False
        Dim f As New LoginForm()
        f.Show()
        Ctl(Of TextBox)(f, "txtUsername").Text = id
        Ctl(Of TextBox)(f, "txtPassword").Text = password
        Click(f, "btnOK_Click")
        Return f
    End Function

    ''' <summary>File > New Abstract, its fields (item number, then the text, or the code of a list) typed in.</summary>
    Private Shared Sub NewAbstract(ByVal mdi As AbstractPlusMDI, ByVal ParamArray items As String())
        Click(mdi, "MnuNewAbstract_Click")
        For i As Integer = 0 To items.Length - 1 Step 2
            Dim field As Control = GlobalVariables.g_pnlMain.Controls.Find(items(i), True)(0)
            If TypeOf field Is ComboBox Then
                Dim box As ComboBox = CType(field, ComboBox)
                box.SelectedIndex = box.Items.Cast(Of ListItem)().ToList().FindIndex(Function(li) CStr(li.Value).Trim() = items(i + 1))
            Else
                field.Text = items(i + 1)
            End If
        Next
    End Sub

    <Fact>
    Public Sub PreferencesStoreThePasswordPolicy()
        Dim f As New ApplicationProperties()
        f.Show()
        ' The expiry days are shown as the number they are.
        Assert.Equal(ControlChars.NullChar, Ctl(Of TextBox)(f, "txtPasswordExpires").PasswordChar)
        Assert.Equal("90", Ctl(Of TextBox)(f, "txtPasswordExpires").Text)
        Assert.Equal(Resource("ExportFormatA"), Ctl(Of ComboBox)(f, "cboExportFormat").Text)
        Ctl(Of TextBox)(f, "txtHistory").Text = "3"
        Ctl(Of TextBox)(f, "txtPasswordExpires").Text = "30"
        Click(f, "btnSave_Click")
        f.Close()
        Dim row As DataRow = GlobalVariables.objDBManager.ReadDBOptions().Rows(0)
        Assert.Equal(3, CInt(row("KeepPswdHistory")))
        Assert.Equal(30, CInt(row("PasswordExpires")))
        Assert.True(CBool(row("EnforceStrongPasswords")))
        Assert.Equal({"Application Properties"}, captions)
    End Sub

    <Fact>
    Public Sub DisplayTypeSavesAFieldLabelWithItsEditOptions()
        ' The screen Admin > Display Types shows (My.Forms), which Field Properties' OK writes to.
        Dim forms As Object = GetType(Splash).Assembly.GetType("AbstractPlus.My.MyProject").GetProperty("Forms", Flags).GetValue(Nothing)
        Dim f As ManageDisplayTypes = CType(forms.GetType().GetProperty("ManageDisplayTypes", Flags).GetValue(forms), ManageDisplayTypes)
        f.Show()
        Dim fields As ListBox = Ctl(Of ListBox)(f, "lstSelectedDF")
        ' Field Properties on Sex, a picklist item with no default: its label changed and Protected ticked, then OK.
        fields.SelectedIndex = fields.Items.Cast(Of ListItem)().ToList().FindIndex(Function(li) CStr(li.Value).StartsWith("%n=220%"))
        Dim properties As New Timer With {.Interval = 100}
        AddHandler properties.Tick, Sub()
                                        Dim shown As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(o) TypeOf o Is FieldProperties AndAlso o.Visible)
                                        If shown Is Nothing Then Return
                                        properties.Stop()
                                        Ctl(Of TextBox)(shown, "txtDefaultLbl").Text = "Gender"
                                        Ctl(Of CheckBox)(shown, "chkProtect").Checked = True
                                        Try
                                            Click(shown, "btnOK_Click")
                                        Catch ex As TargetInvocationException
                                            captions.Add(ex.InnerException.Message)
                                            shown.Close()
                                        End Try
                                    End Sub
        properties.Start()
        Click(f, "btnProperties_Click")
        Assert.Empty(captions)
        Assert.Contains("%l=Gender", CStr(CType(fields.SelectedItem, ListItem).Value))
        ' Individual EDITS: Laterality skips its edit when its field is empty and suppresses its warnings.
        Dim edits As DataGridView = Ctl(Of DataGridView)(f, "tblIndividualEDITS")
        Dim laterality = Function() edits.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "Laterality (NAACCR)")
        edits.CurrentCell = laterality().Cells(0)
        edits.ClearSelection()
        laterality().Cells(0).Selected = True
        Ctl(Of CheckBox)(f, "chkSkipEmpty").Checked = True
        Ctl(Of CheckBox)(f, "chkSupressWarning").Checked = True
        Click(f, "btnApply_Click")
        ' Saved, then saved again unchanged: stored as the options shown, and shown again as saved.
        For Each save As Integer In {1, 2}
            Click(f, "btnSave_Click")
            Assert.Equal({False, False, True, False, True, False}, Enumerable.Range(1, 6).Select(Function(c) CBool(laterality().Cells(c).Value)).ToArray())
            Dim stored As DataRow = GlobalVariables.objDisplayHandler.GetEditExceptions(1).Select("EditName = 'Laterality (NAACCR)'").Single()
            Assert.Equal({False, False, True, False, True}, {"NoSkip", "Suppress", "SkipEmpty", "SkipFail", "SuppressWarn"}.Select(Function(c) CBool(stored(c))).ToArray())
        Next
        f.Close()
        Assert.DoesNotContain("Saving Edit Option", captions)
        ' The next abstract reloads the display's edit set by its name, with Laterality's options:
        ' a record without a laterality raises no laterality warning.
        GetType(Splash).Assembly.GetType("AbstractPlus.Main").GetMethod("SetEditSet", Flags).Invoke(Nothing, {1, GlobalVariables.dbConnection.Custom, True})
        Assert.Equal("Hospital Reporting", GlobalVariables.objEditHelper.CurrentEditset.Name)
        Dim errors As New List(Of EDITS50Wrapper.EditError)
        GlobalVariables.objEditHelper.RunEditsBatch(New String(" "c, GlobalVariables.objApp.RecordLength), errors, False)
        Assert.NotEmpty(errors)
        Assert.DoesNotContain("Laterality (NAACCR)", errors.Select(Function(e) e.EditName))
        Assert.Empty(captions)
        Assert.Equal("Gender", CStr(Scalar("Custom", "SELECT DisplayLabel FROM DisplayFields WHERE DisplayID = 1 AND NAACCR_Item_No = 220")))
        Assert.True(CBool(Scalar("Custom", "SELECT Protected FROM DisplayFields WHERE DisplayID = 1 AND NAACCR_Item_No = 220")))
    End Sub

    <Fact>
    Public Sub ADisplayTypeAddedThroughItsFormsOpensInNewAbstractWithItsFields()
        Dim f As New ManageDisplayTypes()
        f.Show()
        Ctl(Of TextBox)(f, "txtDisplayTypeName").Text = "Oncology"
        Click(f, "btnAddDT_Click")
        ' A section, then three fields under it: each goes in above the entry selected in the display.
        Dim sections As ListBox = Ctl(Of ListBox)(f, "lstSectionDF")
        Dim available As ListBox = Ctl(Of ListBox)(f, "lstAvailableDF")
        sections.SelectedIndex = sections.FindString("Demographics")
        Click(f, "btnRightDF_Click")
        Ctl(Of ListBox)(f, "lstSelectedDF").SelectedIndex = 1
        For Each field As String In {"Name--Last [2230]", "Name--First [2240]", "Name--Maiden [2390]"}
            available.ClearSelected()
            available.SelectedIndex = available.FindString(field)
            Click(f, "btnRightDF_Click")
        Next
        Click(f, "btnSave_Click")
        f.Close()
        ' File > New Abstract; the new display type chosen in the abstract window; File > New Abstract with it.
        Dim mdi As New AbstractPlusMDI()
        Click(mdi, "MnuNewAbstract_Click")
        Dim displays As ComboBox = Ctl(Of ComboBox)(GlobalVariables.g_pnlMain.FindForm(), "cboDisplayTypes")
        displays.SelectedIndex = displays.FindString("Oncology")
        Click(mdi, "MnuNewAbstract_Click")
        Dim shown As Control = GlobalVariables.g_pnlMain.Controls.Find("Demographics", True)(0)
        Assert.Equal({"2230", "2240", "2390"}, shown.Controls.OfType(Of TextBox)().Select(Function(t) t.Name).OrderBy(Function(n) n).ToArray())
        Assert.Empty(GlobalVariables.g_pnlMain.Controls.Find("400", True))
        Assert.Empty(captions)
    End Sub

    <Fact>
    Public Sub UpdateCheckNotYetDueKeepsTheLastCheckTime()
        ' Checked three days ago, due every seven days: not due now, and the stored time stays.
        Dim checked As Date = Date.Today.AddDays(-3)
        Scalar("AbsPlus", "UPDATE AppConfiguration SET LastUpdateChecked = ?", checked)
        Assert.False(New Autoupdate().IsTimeToAutoUpdate(7, checked))
        Assert.Equal(checked, CDate(Scalar("AbsPlus", "SELECT LastUpdateChecked FROM AppConfiguration")))
    End Sub

    <Fact>
    Public Sub HemeDatabaseFolderBrowseCancelledKeepsThePathPicked()
        Dim f As New LocateHemeDB()
        f.Show()
        Ctl(Of TextBox)(f, "txtAppPath").Text = folder
        ' Browse again, and Cancel in the folder browser (Mono's dialog form).
        Dim cancel As New Timer With {.Interval = 100}
        AddHandler cancel.Tick, Sub()
                                    Dim dlg As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(o) o.GetType().Name = "DialogForm")
                                    If dlg Is Nothing Then Return
                                    cancel.Stop()
                                    dlg.Close()
                                End Sub
        cancel.Start()
        Click(f, "btnFileSearch_Click")
        Click(f, "btnOK_Click")
        Assert.Equal(folder, CStr(Scalar("AbsPlus", "SELECT HematopoieticDataBasePath FROM AppConfiguration")))
    End Sub

    <Fact>
    Public Sub ShowEditsErrorsFollowsItsMenuItem()
        Dim mdi As New AbstractPlusMDI()
        Dim item As ToolStripMenuItem = CType(mdi.GetType().GetProperty("MnuShowEDITErrors", Flags).GetValue(mdi), ToolStripMenuItem)
        item.PerformClick()
        Assert.False(GlobalVariables.objApp.ShowEDITErrors)
        item.PerformClick()
        Assert.True(GlobalVariables.objApp.ShowEDITErrors)
    End Sub

    <Fact>
    Public Sub BatchRecheckSetsEachAbstractsStatusAsItsEditsSay()
        Dim mdi As New AbstractPlusMDI()
        Dim ids As New List(Of Integer)
        ' A case that passes its edits, and one whose histology fails them; every critical field filled.
        For Each histology As String In {"8500", "1234"}
            NewAbstract(mdi, "2230", "CASE" & histology, "220", "2", "390", "20190315", "400", "C504", "410", "2", "522", histology, "523", "3", "540", "0000012345")
            Click(mdi, "MnuSaveAbstracts_Click")
            ids.Add(GlobalVariables.g_iSelectedAbstract)
        Next
        ' Marked the other way round, as a recheck after a change of the edit set finds them.
        GlobalVariables.objDBManager.SaveAbstractStatus(ids(0), 0)
        GlobalVariables.objDBManager.SaveAbstractStatus(ids(1), 1)
        captions.Clear()
        Click(New RunEdits(), "btnRun_Click")
        Assert.Equal(1, GlobalVariables.objDBManager.GetAbstractStatus(ids(0)))
        Assert.Equal(0, GlobalVariables.objDBManager.GetAbstractStatus(ids(1)))
        Assert.Equal({Resource("BatchReCheckMsgTitle")}, captions)
    End Sub

    <Fact>
    Public Sub DeleteAbstractsFindsTheLastNamesBeforeTheAsterisk()
        Dim mdi As New AbstractPlusMDI()
        For Each name As String In {"SMITH", "JONES"}
            NewAbstract(mdi, "2230", name, "220", "2", "390", "20190315", "400", "C504", "410", "2", "522", "8500", "523", "3", "540", "0000012345")
            Click(mdi, "MnuSaveAbstracts_Click")
        Next
        captions.Clear()
        Dim f As New DeleteAbstracts()
        f.Show()
        Ctl(Of TextBox)(f, "txtLastName").Text = "SMI*"
        Click(f, "btnQuery_Click")
        Dim found As DataGridView = Ctl(Of DataGridView)(f, "tblResults")
        Assert.Equal(1, found.RowCount)
        Assert.StartsWith("SMITH", CStr(found.Rows(0).Cells("fldName").Value))
        f.Close()
        Assert.Empty(captions)
    End Sub

    <Fact>
    Public Sub ProjectsAddANewProjectAfterTheHighest()
        Dim f As New Projects()
        f.Show()
        Ctl(Of TextBox)(f, "txtProject").Text = "TUMOR BOARD"
        Click(f, "btnAdd_Click")
        f.Close()
        Dim projects As DataTable = GlobalVariables.objDisplayHandler.GetProjects().Tables(0)
        Assert.Equal(2, CInt(projects.Select("ProjectName = 'TUMOR BOARD'")(0)("ProjectID")))
        Assert.Empty(captions)
    End Sub

    <Fact>
    Public Sub BackupZipsTheAbstractsDatabase()
        Dim f As New BackupDB()
        f.Show()
        Ctl(Of TextBox)(f, "txtBackupFolder").Text = Path.Combine(folder, "Backup")
        Click(f, "btnBackup_Click")
        Dim zip As String = Directory.GetFiles(Path.Combine(folder, "Backup"), "AbsPlus_*.zip").Single()
        ' A zip archive whose one entry is AbsPlus.mdb (the names stand in plain text in a zip).
        Dim bytes As Byte() = File.ReadAllBytes(zip)
        Assert.Equal("PK", Text.Encoding.ASCII.GetString(bytes, 0, 2))
        Assert.Contains("AbsPlus.mdb", Text.Encoding.ASCII.GetString(bytes))
    End Sub

    <Fact>
    Public Sub RestoreDeclinedLeavesTheProgramAsItWas()
        ' File > Restore asks before it starts the restore utility; declined, nothing else opens.
        Dim mdi As New AbstractPlusMDI()
        CType(mdi.GetType().GetProperty("MnuRestore", Flags).GetValue(mdi), ToolStripMenuItem).PerformClick()
        Assert.Equal({"Restoring Database"}, captions)
        Assert.Empty(Application.OpenForms.OfType(Of RestoreAbstracts)())
    End Sub

    <Fact>
    Public Sub UsersAddOnlyAValidUserAndKeepTheCurrentOne()
        Dim f As New EditUsers()
        f.Show()
        Ctl(Of TextBox)(f, "txtUser").Text = "Second Registrar"
        Ctl(Of TextBox)(f, "txtUserID").Text = "SEC"
        Ctl(Of TextBox)(f, "txtInitals").Text = "SRG"
        Click(f, "btnAdd_Click")
        Assert.Equal(1, GlobalVariables.objDBManager.GetUserCount())
        Ctl(Of TextBox)(f, "txtUserID").Text = "SECOND"
        Click(f, "btnAdd_Click")
        Assert.Equal(2, GlobalVariables.objDBManager.GetUserCount())
        ' The signed-in user cannot be deleted.
        Ctl(Of TextBox)(f, "txtUserID").Text = "ADMIN1"
        Click(f, "btnDelete_Click")
        f.Close()
        Assert.Equal(2, GlobalVariables.objDBManager.GetUserCount())
        Assert.Equal({Resource("EditUsersMsgTitle")}, captions)
    End Sub

    <Fact>
    Public Sub AdministratorLogsInWithThePasswordSetAndNotOtherwise()
        ' The administrator's password starts blank; Change Password sets it.
        Dim f As New AdminLogIn()
        f.Show()
        Click(f, "Change_Click")
        Ctl(Of TextBox)(f, "txtNewPassword").Text = "Admin123"
        Ctl(Of TextBox)(f, "txtConfirmPassword").Text = "Admin123"
        Click(f, "OK_Click")
        Assert.True(GlobalVariables.g_bAdminPass)
        f = New AdminLogIn()
        f.Show()
        Ctl(Of TextBox)(f, "txtPassword").Text = "admin123"
        Click(f, "OK_Click")
        Assert.False(GlobalVariables.g_bAdminPass)
        Ctl(Of TextBox)(f, "txtPassword").Text = "Admin123"
        Click(f, "OK_Click")
        Assert.True(GlobalVariables.g_bAdminPass)
        Assert.Equal({Resource("InvalidPassword")}, captions)
        ' Change with both new password fields left blank keeps the password set.
        f = New AdminLogIn()
        f.Show()
        Click(f, "Change_Click")
        Ctl(Of TextBox)(f, "txtPassword").Text = "Admin123"
        Click(f, "OK_Click")
        Assert.False(GlobalVariables.g_bAdminPass)
        f.Close()
        Assert.Equal("Admin123", CStr(GlobalVariables.objDBManager.LogInAdmin().Rows(0)("AdminPassword")))
    End Sub

    <Fact>
    Public Sub UserLoginChecksThePasswordAndItsExpiry()
        Login("ADMIN1", "Registrar2026").Close()
        Assert.True(GlobalVariables.g_bLogOnSuccessful)
        ' Under a culture that puts the day first the expiry is still compared as a date.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            Login("ADMIN1", "Registrar2026").Close()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.True(GlobalVariables.g_bLogOnSuccessful)
        Login("ADMIN1", "Registrar2025").Close()
        Assert.False(GlobalVariables.g_bLogOnSuccessful)
        Assert.Equal({Resource("InvalidPassword")}, captions)

        ' An expired password is not accepted: the form turns to changing it.
        captions.Clear()
        AddUser("OLDUSER", "Registrar2020", Date.Today.AddDays(-1))
        Dim f As LoginForm = Login("OLDUSER", "Registrar2020")
        Assert.False(GlobalVariables.g_bLogOnSuccessful)
        Assert.True(Ctl(Of TextBox)(f, "txtNewPassword").Visible)
        ' The new password must follow the policy, then it is taken.
        Ctl(Of TextBox)(f, "txtNewPassword").Text = "weakpass"
        Ctl(Of TextBox)(f, "txtConfirmPassword").Text = "weakpass"
        Click(f, "btnOK_Click")
        Assert.False(GlobalVariables.g_bLogOnSuccessful)
        Ctl(Of TextBox)(f, "txtNewPassword").Text = "Registrar2021"
        Ctl(Of TextBox)(f, "txtConfirmPassword").Text = "Registrar2021"
        Click(f, "btnOK_Click")
        Assert.True(GlobalVariables.g_bLogOnSuccessful)
        Dim user As UserInformation = GlobalVariables.objDBManager.LogInUser("OLDUSER")
        Assert.Equal(Hash(user.Salt, "Registrar2021"), user.Password)
        Assert.True(user.PasswordExpires > Date.Today)
        Assert.Equal({Resource("LoginMsgTitle"), Resource("LoginMsgTitle")}, captions)
        ' A user row without a password date reads as an expired password.
        Scalar("AbsPlus", "UPDATE Users SET PasswordReset = NULL WHERE UserID = ?", "OLDUSER")
        Assert.True(GlobalVariables.objDBManager.LogInUser("OLDUSER").PasswordExpires < Date.Today)
    End Sub

    <Fact>
    Public Sub LoginByInitialsChecksTheTypedPasswordAgainstThePolicy()
        ' The initials ADM are asked for a user ID (Update User ID); the password typed meets the policy.
        Dim answer As String = "ADMIN1"
        Dim ask As New Timer With {.Interval = 100}
        AddHandler ask.Tick, Sub()
                                 Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(o) o.Text = Resource("LoginUpdateUserIDMsgTitle") AndAlso o.Visible)
                                 If box Is Nothing Then Return
                                 ask.Stop()
                                 box.Controls.OfType(Of TextBox)().First().Text = answer
                                 box.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                             End Sub
        ask.Start()
        Login("ADM", "Registrar2026").Close()
        Assert.True(GlobalVariables.g_bLogOnSuccessful)
        Assert.Empty(captions)

        ' A password that fails the policy turns the form to changing it, under the new user ID.
        AddUser("OLDREG", "weakpass", Date.Today.AddDays(30))
        answer = "OLDREG"
        ask.Start()
        Dim f As LoginForm = Login("OLD", "weakpass")
        Ctl(Of TextBox)(f, "txtNewPassword").Text = "Registrar2027"
        Ctl(Of TextBox)(f, "txtConfirmPassword").Text = "Registrar2027"
        Click(f, "btnOK_Click")
        Assert.True(GlobalVariables.g_bLogOnSuccessful)
    End Sub

    <Fact>
    Public Sub ChangePasswordRefusesARecentPasswordAndKeepsTheHistory()
        Dim f As New ChangePassword()
        f.Show()
        Ctl(Of TextBox)(f, "txtPassword").Text = "Registrar2026"
        Ctl(Of TextBox)(f, "txtNewPassword").Text = "Registrar2026"
        Ctl(Of TextBox)(f, "txtConfirmPassword").Text = "Registrar2026"
        Click(f, "btnOK_Click")
        Assert.Equal({Resource("InvalidPassword")}, captions)
        Ctl(Of TextBox)(f, "txtNewPassword").Text = "Registrar2030"
        Ctl(Of TextBox)(f, "txtConfirmPassword").Text = "Registrar2030"
        Click(f, "btnOK_Click")
        Dim user As UserInformation = GlobalVariables.objDBManager.LogInUser("ADMIN1")
        Assert.Equal(Hash(user.Salt, "Registrar2030"), user.Password)
        Assert.Equal(2, CInt(Scalar("AbsPlus", "SELECT COUNT(*) FROM PasswordHistory WHERE UserID = 'ADMIN1'")))
    End Sub

    <Fact>
    Public Sub SecurityAnswersUpdatedWithOneLeftBlankKeepTheStoredAnswers()
        Dim user As UserInformation = GlobalVariables.g_UserInfo
        Dim total As Integer = GlobalVariables.objApp.TotalChallengeQuestions
        For Each row As DataRow In GlobalVariables.objDatamanager.GetChallengeQuestions().Rows.Cast(Of DataRow)().Take(total)
            GlobalVariables.objDatamanager.SaveChallengeAnswers(user.UserID, CInt(row("ID")), Hash(user.Salt, "ANSWER" & CStr(row("ID"))))
        Next
        Dim f As New SecurityQuestions() With {.bUpdate = True}
        f.Show()
        Ctl(Of Panel)(f, "pnlQuestions").Controls.OfType(Of TextBox)().First().Text = String.Empty
        Click(f, "btnSubmit_Click")
        f.Close()
        Assert.Equal(total, GlobalVariables.objDatamanager.GetUsersChallengeQuestions(user.UserID).Rows.Count)
        Assert.Equal({Resource("SecurityQuesTitle")}, captions)
    End Sub

    <Fact>
    Public Sub ForgottenPasswordIsResetAfterTheSecurityAnswers()
        Dim user As UserInformation = GlobalVariables.g_UserInfo
        For Each row As DataRow In GlobalVariables.objDatamanager.GetChallengeQuestions().Rows
            GlobalVariables.objDatamanager.SaveChallengeAnswers(user.UserID, CInt(row("ID")), Hash(user.Salt, "ANSWER" & CStr(row("ID"))))
        Next
        Dim f As New SecurityQuestions()
        f.Show()
        Dim answers As TextBox() = Ctl(Of Panel)(f, "pnlQuestions").Controls.OfType(Of TextBox)().ToArray()
        Assert.Equal(GlobalVariables.objApp.ChallengeQuestions, answers.Length)
        ' A wrong answer keeps the password (the error mark it leaves does not stop the next try);
        ' answers are compared without case.
        answers(0).Text = "wrong"
        Click(f, "btnValidate_Click")
        Assert.False(Ctl(Of GroupBox)(f, "grpPassword").Visible)
        For Each t As TextBox In answers
            t.Text = "answer" & t.Name.Substring(3)
        Next
        Click(f, "btnValidate_Click")
        Assert.True(Ctl(Of GroupBox)(f, "grpPassword").Visible)
        Ctl(Of TextBox)(f, "txtNewPassword").Text = "Recovered2026"
        Ctl(Of TextBox)(f, "txtConfirmPassword").Text = "Recovered2026"
        Click(f, "btnReset_Click")
        user = GlobalVariables.objDBManager.LogInUser("ADMIN1")
        Assert.Equal(Hash(user.Salt, "Recovered2026"), user.Password)
        Assert.Equal({Resource("SecurityQuesAnswersFailedTitle")}, captions)
    End Sub

End Class
