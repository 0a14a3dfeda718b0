' Edits the application-wide settings in one dialog and writes them back to storage. Load reads
' stored options into objApp and objAppConfig and copies them into radio buttons, text boxes, a
' combo box, a trackbar and the challenge question list. While Load runs, bsetup is true so that
' handlers raised by those assignments neither mark the form dirty nor show messages. After that,
' user edits set bchanges. Save copies control state back into objApp and objAppConfig, persists
' several keys through a DataManager, stores new questions and writes objApp through objDBManager.
' Close offers to save when bchanges is set, and FormClosing restores the MDI menu and toolbar
' that Load disabled.
Imports AbstractPlus.BLL.BusinessLogic
Imports AbstractPlus.Datamanager
Imports AbstractPlus.Common
Imports AbstractPlus.Entities
Imports AbstractPlus.DAL
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Data
Imports System.Windows.Forms
Imports AbstractPlus.Logger
Imports AbstractPlus.Utility
Imports System.ComponentModel
Imports System.IO

Public Class ApplicationProperties
#Region "Form Level Declarations"
    ''' <summary>
    ''' Captured once when the form is created. The browse handlers open the dialog here whenever
    ''' their path box is empty.
    ''' </summary>
    Dim DefaultFolderPath As String = g_AccessDatabasePath
    ''' <summary>
    ''' Last folder chosen in ShowFolderDialog, shared by all four browse handlers; it is empty
    ''' after a cancel.
    ''' </summary>
    Dim NewDirectory As String
    ''' <summary>
    ''' Number of stored challenge questions, read once in Load. The Leave handlers use it as the
    ''' upper bound for both question counts. Adding or removing questions in the list does not
    ''' update it.
    ''' </summary>
    Private iQuestions As Integer
    ''' <summary>
    ''' True only while Load is filling controls; every change handler that checks it returns early
    ''' during that time.
    ''' </summary>
    Private bsetup As Boolean
    ''' <summary>
    ''' Set by a box's KeyDown and read by the same box's KeyPress or KeyUp. This works because
    ''' KeyDown fires before KeyPress for the same keystroke.
    ''' </summary>
    Private nonNumberEntered As Boolean
    ''' <summary>
    ''' Dirty flag. Close asks to save only when it is set, and a successful save clears it.
    ''' </summary>
    Private bchanges As Boolean
#End Region

#Region "ReportBrowseEvents"
    ''' <summary>
    ''' The four browse handlers share one pattern: start the dialog from the current path, or from
    ''' DefaultFolderPath when the box is empty, then write the result back.
    ''' </summary>
    Private Sub btnAuditDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAuditDB.Click
        If Not bsetup Then
            If txtAuditDB.Text.Length = 0 Then
                NewDirectory = ShowFolderDialog(gbAudtDB.Text, DefaultFolderPath)
            Else

                NewDirectory = ShowFolderDialog(gbAudtDB.Text, txtAuditDB.Text)
            End If
            ' A cancelled dialog returns String.Empty, so cancelling clears the path that was in
            ' the box.
            txtAuditDB.Text = NewDirectory
            ' Set even when the dialog was cancelled, because the box may have been cleared.
            bchanges = True
        End If
    End Sub

    ''' <summary>
    ''' Browse for the main database folder. While rbDatabaseFolderNo is checked, its button is
    ''' disabled.
    ''' </summary>
    Private Sub btnDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDB.Click
        If Not bsetup Then
            If txtDB.Text.Length = 0 Then
                NewDirectory = ShowFolderDialog(gbDB.Text, DefaultFolderPath) 'If no folder path is available the default Path will be displayed in the ShowFolder dialog 
            Else

                NewDirectory = ShowFolderDialog(gbDB.Text, txtDB.Text)
            End If
            txtDB.Text = NewDirectory
            bchanges = True
        End If
    End Sub

    ''' <summary>
    ''' Browse for the backup folder. Save uses this folder to build the AbsPlus.mdb and Master.mdb
    ''' connection strings.
    ''' </summary>
    Private Sub btnbackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbackup.Click
        If Not bsetup Then
            If txtBackup.Text.Length = 0 Then
                NewDirectory = ShowFolderDialog(gbBackUp.Text, DefaultFolderPath)
            Else

                NewDirectory = ShowFolderDialog(gbBackUp.Text, txtBackup.Text)
            End If
            txtBackup.Text = NewDirectory
            bchanges = True
        End If
    End Sub

    ''' <summary>
    ''' Browse for the report template folder. Unlike the other three, this button is never disabled
    ''' by the database-folder radios.
    ''' </summary>
    Private Sub btnReportPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportPath.Click
        If Not bsetup Then
            If txtReportPath.Text.Length = 0 Then
                NewDirectory = ShowFolderDialog(gbReport.Text, DefaultFolderPath)
            Else

                NewDirectory = ShowFolderDialog(gbReport.Text, txtReportPath.Text)
            End If
            txtReportPath.Text = NewDirectory
            bchanges = True
        End If
    End Sub

    'Open Dialog for user to select folder
    Private Function ShowFolderDialog(ByVal FolderLabel As String, ByVal FolderPath As String) As String
        Dim fbrdOpenFolder As FolderBrowserDialog
        Dim fbrdChoice As DialogResult

        ' Uses the form's dialog instance named FolderBrowserDialog rather than creating a new
        ' one, so each call overwrites the settings left by the previous call.
        fbrdOpenFolder = FolderBrowserDialog
        'set options... message to user, starting folder, doesn't allow a new folder to be created
        With fbrdOpenFolder
            ' The text is the resource prefix followed by the group box caption and a period, so a
            ' caption of "Backup" ends the description with "Backup.".
            .Description = String.Format("{0}{1}.", My.Resources.SelectDirectory, FolderLabel)
            ' The starting folder is the path already shown in the box, or the default path.
            .SelectedPath = FolderPath
            .ShowNewFolderButton = False
        End With
        'show the dialog and get user's choice
        fbrdChoice = fbrdOpenFolder.ShowDialog()
        ' Only OK returns a path. Cancel and every other result return String.Empty.
        If fbrdChoice = DialogResult.OK Then 'If 'OK' is selected then
            ShowFolderDialog = fbrdOpenFolder.SelectedPath 'User's choice of folder is returned
        ElseIf fbrdChoice = DialogResult.Cancel Then 'If 'Cancel' is selected then 
            ShowFolderDialog = String.Empty 'Clear text
        Else
            ShowFolderDialog = String.Empty 'Clear text
        End If
    End Function
#End Region

#Region "Save"
    ''' <summary>
    ''' Wired to btnClose. Answering Yes runs the full save handler before closing, and No discards
    ''' the edits. If the save throws, the exception leaves this handler before Me.Close runs.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        If bchanges Then
            If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                btnSave_Click(sender, e)
            End If

        End If

        ' Close raises FormClosing and then FormClosed, and FormClosed disposes the form.
        Me.Close()
        bchanges = False

    End Sub


    ''' <summary>
    ''' Runs on both checking and unchecking, and each time restores the default pattern and policy
    ''' text from objApp. The description box's TextChanged handler then sets bchanges if that text
    ''' actually changed.
    ''' </summary>
    Private Sub chkDefault_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDefault.CheckedChanged
        If Not bsetup Then
            txtRegularExpression.Text = objApp.DfltExpression
            txtDescription.Text = objApp.DfltPolicyDesc
        End If

    End Sub

    ''' <summary>
    ''' Compiles the pattern and runs it against the sample text. An invalid pattern shows the same
    ''' message as a failed match. IsMatch succeeds on a match anywhere in the text unless the
    ''' pattern is anchored, so "\d" passes "abc1".
    ''' </summary>
    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        Dim objRegEx As Regex

        Try
            ' The Regex constructor throws ArgumentException for a malformed pattern, which is
            ' caught below.
            objRegEx = New Regex(txtRegularExpression.Text)
        Catch ex As ArgumentException
            MessageBox.Show(My.Resources.TestRegExpressionError, _
                          My.Resources.TestRegExpressionErrorTitle, _
                          MessageBoxButtons.OK, _
                          MessageBoxIcon.Information)
            Exit Sub
        End Try
        If Not objRegEx.IsMatch(txtTest.Text) Then
            MessageBox.Show(My.Resources.TestRegExpressionError, _
                          My.Resources.TestRegExpressionErrorTitle, _
                          MessageBoxButtons.OK, _
                          MessageBoxIcon.Information)
            Exit Sub
        Else
            MessageBox.Show(My.Resources.TestRegExpressionPass, _
                            My.Resources.TestRegExpressionPassTitle, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
        End If
    End Sub


    ''' <summary>
    ''' Adds a typed question to the list only. An empty Value marks it as unsaved until
    ''' btnSave_Click stores it. Empty text and duplicates are ignored without any message.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If String.IsNullOrEmpty(txtChallengeQuestion.Text) Then Exit Sub
        If DuplicateQuestion(txtChallengeQuestion.Text) Then Exit Sub
        Dim Question As New ListItem With {.Text = txtChallengeQuestion.Text, .Value = String.Empty}
        lstChallengeQuestions.Items.Add(Question)
        bchanges = True
        txtChallengeQuestion.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Compares case-insensitively through UCase, so "Pet name?" and "PET NAME?" count as
    ''' duplicates, but surrounding spaces are not trimmed. With no match the loop ends and the
    ''' function returns the Boolean default, False.
    ''' </summary>
    Private Function DuplicateQuestion(ByVal Question As String) As Boolean
        Dim li As ListItem
        For Each li In lstChallengeQuestions.Items
            If UCase(li.Text) = UCase(Question) Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Removal depends on whether the item is stored. Unsaved items only leave the list, while
    ''' stored items must first be removed through objDatamanager.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        ' SelectedIndex is -1 when no item is selected.
        If lstChallengeQuestions.SelectedIndex < 0 Then
            MessageBox.Show(My.Resources.SelectQuestionForRemoval,
                                 My.Resources.SelectQuestionForRemovalTitle,
                                 MessageBoxButtons.OK,
                                 MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' An empty Value means the question was added in this session and never saved, so no
        ' database call is needed. This path does not set bchanges.
        If String.IsNullOrEmpty(lstChallengeQuestions.SelectedItem.Value) Then
            lstChallengeQuestions.Items.Remove(lstChallengeQuestions.SelectedItem)
            MessageBox.Show(My.Resources.QuestionRemoved,
                       My.Resources.QuestionRemovedTitle,
                      MessageBoxButtons.OK,
                      MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The Value holds the stored ID as text and is converted to Int32. If the call returns
        ' False, the item stays in the list and a warning is shown.
        If Not objDatamanager.RemoveChallengeQuestion(CType(lstChallengeQuestions.SelectedItem.Value, Int32), False) Then
            MessageBox.Show(My.Resources.QuestionWarning1,
                            My.Resources.QuestionWarningTitle,
                                 MessageBoxButtons.OK,
                                 MessageBoxIcon.Stop)
            Exit Sub
        Else
            lstChallengeQuestions.Items.Remove(lstChallengeQuestions.SelectedItem)
            MessageBox.Show(My.Resources.QuestionRemoved,
                           My.Resources.QuestionRemovedTitle,
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Information)
            bchanges = True
        End If
    End Sub

#End Region

#Region "Save"
    ''' <summary>
    ''' Copies every control back into objApp and objAppConfig. Keys saved through
    ''' SaveAppConfiguration are written at once, one by one, so they stay written even if a later
    ''' step throws. objApp's own fields reach storage only through UpdateDBOptions near the end.
    ''' Challenge questions go through the shared objDatamanager, not the local objDataMgr.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim objDataMgr As New DataManager

        ' The new DataManager gets the same four connections as the shared dbConnection before any
        ' SaveAppConfiguration call.
        objDataMgr.conAbsPlus = dbConnection.AbsPlus
        objDataMgr.conMaster = dbConnection.Master
        objDataMgr.conCustom = dbConnection.Custom
        objDataMgr.conLocal = dbConnection.Local

        Dim li As ListItem
        Try
            With AbstractPlusMDI
                .Cursor = Cursors.WaitCursor
                .tsStatus.Text = My.Resources.StatusLabelSavePoperties

                ' DoEvents lets the wait cursor and status text paint before the save work blocks
                ' the UI thread.
                My.Application.DoEvents()
            End With
            ' Set to True here and reset to False in FormClosing.
            g_bUpdateDBMwAbs = True
            With objApp
                If chkStrongPasswords.Checked Then
                    objApp.EnforceStgPswd = True
                Else
                    objApp.EnforceStgPswd = False
                End If
                Dim bEnableCSFor2016 As Boolean
                ' EnableCSFor2016 is kept in memory and also persisted as a boolean key.
                If rbEnableCS2016_Yes.Checked = True Then
                    objAppConfig.EnableCSFor2016 = True
                    bEnableCSFor2016 = True
                Else
                    objAppConfig.EnableCSFor2016 = False
                    bEnableCSFor2016 = False
                End If

                objDataMgr.SaveAppConfiguration(dbConnection.AbsPlus, "EnableCSFor2016", bEnableCSFor2016, "boolean")

                .AutoFillAbstractor = rbYesID.Checked
                .AutoFillVendor = rbVenderYes.Checked

                ' Mapping of Yes to 0, No to 1 and any other choice to 2. Load reverses this
                ' mapping, so the two must change together.
                If rbExportYes.Checked Then
                    .ExportPswProtect = 0
                ElseIf rbExportNo.Checked Then
                    .ExportPswProtect = 1
                Else
                    .ExportPswProtect = 2
                End If

                ' Mapping of Auto to 1, F5 to 2 and anything else to 3. Load maps 1 and 2 back and
                ' treats every other value as No.
                If rbAgeAuto.Checked Then
                    .AutoFillAge = 1
                ElseIf rbAgeF5.Checked Then
                    .AutoFillAge = 2
                Else
                    .AutoFillAge = 3
                End If
                .CopyDx = rbCopyDxYes.Checked
                .ChangeDtCaseCompleted = rbDateCompleteYes.Checked

                ' Matches the selected text against resource strings. Load selects by index (A is
                ' 0, C is 1, F is 2), so the combo's item order must agree. With no match,
                ' DefaultExportFormat keeps its old value.
                Select Case cboExportFormat.SelectedItem
                    Case My.Resources.ExportFormatC : .DefaultExportFormat = "C"
                    Case My.Resources.ExportFormatA : .DefaultExportFormat = "A"
                    Case My.Resources.ExportFormatF : .DefaultExportFormat = "F"
                End Select

                ' CType from String to Int32 throws InvalidCastException on empty or non-numeric
                ' text. The outer Catch then logs and rethrows, after the EnableCSFor2016 key has
                ' already been persisted.
                .PasswordHistory = CType(txtHistory.Text, Int32)
                .PolicyDesc = txtDescription.Text
                .PswdExpires = CType(txtPasswordExpires.Text, Int32)
                .RegExpression = txtRegularExpression.Text
                .ChallengeQuestions = CType(txtAnswerQuestions.Text, Int32)
                .TotalChallengeQuestions = CType(txtSetupQuestions.Text, Int32)

                ' A blank box stores 0. Otherwise Short.Parse is used, so letters or values above
                ' 32767 throw.
                If Not String.IsNullOrEmpty(txtNumOfDays.Text.Trim) Then
                    If txtNumOfDays.Text.Trim.Length > 0 Then
                        objAppConfig.AutoupdateCheckInterval = Short.Parse(txtNumOfDays.Text.Trim)
                        objDataMgr.SaveAppConfiguration(dbConnection.AbsPlus, "AutoupdateCheckInterval", txtNumOfDays.Text.Trim, "number")
                    End If
                Else
                    objAppConfig.AutoupdateCheckInterval = 0
                    objDataMgr.SaveAppConfiguration(dbConnection.AbsPlus, "AutoupdateCheckInterval", "0", "number")
                End If

                ' Only rbProduction gives "Production". Any other state gives "UAT", and Load
                ' compares case-insensitively when reading it back.
                Dim sReleaseMode As String
                If rbProduction.Checked Then
                    sReleaseMode = "Production"
                Else
                    sReleaseMode = "UAT"
                End If
                objAppConfig.ReleaseMode = sReleaseMode
                objDataMgr.SaveAppConfiguration(dbConnection.AbsPlus, "ReleaseMode", sReleaseMode, "string")

                ' A blank box stores 0. Otherwise the text is compared numerically with 0, so "0"
                ' leaves the stored interval unchanged and "5" saves 5. Non-numeric text throws.
                If Not String.IsNullOrEmpty(txtAutoSaveInterval.Text.Trim) Then
                    If txtAutoSaveInterval.Text.Trim > 0 Then
                        objAppConfig.AutoSaveInterval = Short.Parse(txtAutoSaveInterval.Text.Trim)
                        objDataMgr.SaveAppConfiguration(dbConnection.AbsPlus, "AutoSaveInterval", txtAutoSaveInterval.Text.Trim, "number")
                    End If
                Else
                    objAppConfig.AutoSaveInterval = 0
                    objDataMgr.SaveAppConfiguration(dbConnection.AbsPlus, "AutoSaveInterval", "0", "number")
                End If

                ' Persisted as the strings "True" or "False" with type "boolean".
                If rbApplicationUpdateYes.Checked Then
                    objAppConfig.EnableAutoApplicationUpdate = True
                    objDataMgr.SaveAppConfiguration(dbConnection.AbsPlus, "EnableAutoApplicationUpdate", "True", "boolean")
                Else
                    objAppConfig.EnableAutoApplicationUpdate = False
                    objDataMgr.SaveAppConfiguration(dbConnection.AbsPlus, "EnableAutoApplicationUpdate", "False", "boolean")
                End If
                objAppConfig.EnableAutoApplicationUpdate = rbApplicationUpdateYes.Checked
                .SelectFolder = rbDatabaseFolderYes.Checked
                ' g_bSwitchedDB is raised only when the chosen type differs from the previous
                ' DBType. If neither radio is checked, DBType keeps its old value.
                If rbAccess.Checked Then
                    If .DBType <> My.Resources.DBTypeAccess Then g_bSwitchedDB = True
                    .DBType = My.Resources.DBTypeAccess
                Else
                    If rbSQLServer.Checked Then
                        If .DBType <> My.Resources.DBTypeSQLServer Then g_bSwitchedDB = True
                        .DBType = My.Resources.DBTypeSQLServer
                    End If
                End If

                .ReportState = txtReportTitle.Text
                .ReportDateFormat = cboDateFormat.Text
                ' IsOptDatabaseFolder decides at the next Load which database-folder radio is
                ' checked.
                objAppConfig.IsOptDatabaseFolder = rbDatabaseFolderYes.Checked

                objDataMgr.SaveAppConfiguration(dbConnection.AbsPlus, "IsOptDatabaseFolder", rbDatabaseFolderYes.Checked, "boolean")

                ' Only when the folder option is Yes are the three paths persisted and the Access
                ' database path written to MyConfig. Otherwise only the in-memory report path is
                ' updated.
                If rbDatabaseFolderYes.Checked Then
                    objAppConfig.ReportTempaltePath = txtReportPath.Text.Trim
                    objDataMgr.SaveAppConfiguration(dbConnection.AbsPlus, "ReportTempaltePath", txtReportPath.Text.Trim, "string")
                    objAppConfig.DataBaseBackupPath = txtBackup.Text
                    objDataMgr.SaveAppConfiguration(dbConnection.AbsPlus, "DataBaseBackupPath", txtBackup.Text.Trim, "string")
                    objAppConfig.AuditDatabasePath = txtAuditDB.Text
                    objDataMgr.SaveAppConfiguration(dbConnection.AbsPlus, "AuditDatabasePath", txtAuditDB.Text.Trim, "string")
                    ' A failure to store MyConfig, such as a write-protected settings file, shows
                    ' a message, and the rest of the save continues.
                    Try
                        MyConfig.SetOption("AccessDatabasePath", txtDB.Text)
                        MyConfig.Store()
                    Catch ex As Exception
                        MessageBox.Show("Administrative privileges to modify database path or connection string", "Saving database setting", System.Windows.Forms.MessageBoxButtons.OK)
                    End Try
                Else
                    objAppConfig.AuditDatabasePath = objAppConfig.AuditDatabasePath
                    objAppConfig.ReportTempaltePath = txtReportPath.Text.Trim
                End If

                .SQLConnection = txtSQLConnection.Text

                ' Both branches build Jet OLE DB connection strings for AbsPlus.mdb and Master.mdb
                ' inside DataBaseBackupPath. A path of "D:\Data" gives "...Data
                ' Source=D:\Data\AbsPlus.mdb". The audit string uses AuditDatabasePath as the
                ' complete file path. Only the SQL branch also resets SQLConnection and sets
                ' DBType to SQL Server.
                If objApp.DBType = My.Resources.DBTypeAccess Then
                    .AbsConnection = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}\AbsPlus.mdb", objAppConfig.DataBaseBackupPath)
                    .AuditConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & objAppConfig.AuditDatabasePath
                    .MasterConnection = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}\Master.mdb", objAppConfig.DataBaseBackupPath)

                    .DBType = My.Resources.DBTypeAccess
                Else
                    .AbsConnection = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}\AbsPlus.mdb", objAppConfig.DataBaseBackupPath)
                    .AuditConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & objAppConfig.AuditDatabasePath
                    .MasterConnection = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}\Master.mdb", objAppConfig.DataBaseBackupPath)
                    .SQLConnection = txtSQLConnection.Text
                    .DBType = My.Resources.DBTypeSQLServer
                End If

                ' A stored distance of zero is replaced by a fixed default before objApp is
                ' written.
                If .AuditSplitterDistance = 0 Then .AuditSplitterDistance = 535
                If .SplitterDistance = 0 Then .SplitterDistance = 480
            End With
            'Save any new challenge questions added.
            For Each li In lstChallengeQuestions.Items
                ' Only unsaved items, those with an empty Value, are inserted. Stored items
                ' already carry their ID.
                If String.IsNullOrEmpty(li.Value) Then
                    objDatamanager.AddChallengeQuestion(li.Text)
                End If
            Next
            ' Reloaded, so the questions just added carry their IDs and are not added again.
            FillChallengeQuestions(objDatamanager.GetChallengeQuestions())
            ' UpdateDBOptions persists objApp. Load reads several of these fields back through
            ' ReadDBOptions.
            objDBManager.App = objApp
            objDBManager.UpdateDBOptions(objApp)
            ' Cleared only after every step has succeeded, so a failed save keeps the close prompt
            ' active.
            bchanges = False
            With AbstractPlusMDI
                .tsStatus.Text = My.Resources.StatusLabelPopertiesSaved
                .Cursor = Cursors.Default
            End With

            MessageBox.Show("Application Properties are saved." & vbNewLine &
                            "Please Restart application" & vbNewLine &
                            "Some properties will not be effective until you restart application",
                            "Application Properties", MessageBoxButtons.OK)
        Catch ex As Exception
            ' Logs a fixed message, restores the MDI cursor and rethrows to the caller. The status
            ' text stays on the saving message and bchanges stays set.
            Log.Write("Problem occurred in ApplicationProperties.Click", True, False)
            AbstractPlusMDI.Cursor = Cursors.Default
            Throw
        End Try
    End Sub
#End Region

#Region "FormEvents"
    Private Sub ApplicationProperties_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes the form once it has closed and returns focus to the MDI parent.
        MyBase.Dispose()
        AbstractPlusMDI.Focus()
    End Sub

    ''' <summary>
    ''' Runs on every close, whether or not anything was saved. It shows the saving and saved status
    ''' texts, resets g_bUpdateDBMwAbs and re-enables the MDI menu and toolbar that Load disabled.
    ''' </summary>
    Private Sub ApplicationProperties_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        With AbstractPlusMDI
            ' Sets this form's cursor, not the MDI parent's, and DoEvents lets it paint.
            Me.Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelSavePoperties
            My.Application.DoEvents()
        End With
        g_bUpdateDBMwAbs = False
        With AbstractPlusMDI
            Me.Cursor = Cursors.Default
            .tsStatus.Text = My.Resources.StatusLabelPopertiesSaved
        End With
        EnableMDIToolbar()
        EnableMDIMenu()
    End Sub

    ''' <summary>
    ''' Lists the stored questions, each with its ID, in place of what the list held.
    ''' </summary>
    Private Sub FillChallengeQuestions(ByVal ChallengeQuestions As DataTable)
        ' Each item's Value is the stored ID as text. btnRemove_Click and btnSave_Click rely on
        ' that non-empty Value to tell stored questions from new ones.
        Dim li As ListItem
        lstChallengeQuestions.Items.Clear()
        For Each dr As DataRow In ChallengeQuestions.Rows
            li = New ListItem
            ' CStr throws if the Question or ID column is DBNull.
            li.Text = CStr(dr("Question"))
            li.Value = CStr(dr("ID"))
            lstChallengeQuestions.Items.Add(li)
        Next
    End Sub

    ''' <summary>
    ''' Raises bsetup for the whole fill so that handlers fired by these assignments do nothing.
    ''' Only the database-folder radio handlers, which do not check the flag, still enable or
    ''' disable their controls here.
    ''' </summary>
    Private Sub ApplicationProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ChallengeQuestions As DataTable = objDatamanager.GetChallengeQuestions()
        Dim dr As DataRow
        Dim oDBProperties As New DataTable

        bsetup = True
        ' Disabled until FormClosing re-enables them, so the user cannot open other forms while
        ' this one is open.
        DisableMDIMenu()
        DisableMDIToolbar()

        oDBProperties = objDBManager.ReadDBOptions()

        ' Copies four fields from the option rows. With several rows the last one wins, and with
        ' none objApp keeps its current values. Boolean.Parse accepts only "True" or "False" in
        ' any letter case and throws otherwise.
        For Each dr In oDBProperties.Rows
            objApp.ReportDateFormat = dr("ReportDateFormat").ToString
            objApp.AutoFillAbstractor = Boolean.Parse(dr("AutoFillAbstractor").ToString)
            objApp.AutoFillVendor = Boolean.Parse(dr("AutoFillVendor").ToString)
            objApp.AutoFillAge = Integer.Parse(dr("AutoFillAge").ToString)
        Next

        With objApp
            If .AutoFillAbstractor Then
                rbYesID.Checked = True
            Else
                rbNoID.Checked = True
            End If

            If .AutoFillVendor Then
                rbVenderYes.Checked = True
            Else
                rbVendorNo.Checked = True
            End If

            ' Reverses the mapping used in save: 0 is Yes, 1 is No and anything else is Disable.
            If .ExportPswProtect = 0 Then
                rbExportYes.Checked = True
            ElseIf .ExportPswProtect = 1 Then
                rbExportNo.Checked = True
            Else : rbExportDisable.Checked = True
            End If

            If .AutoFillAge = 1 Then
                rbAgeAuto.Checked = True
            ElseIf .AutoFillAge = 2 Then
                rbAgeF5.Checked = True
            Else
                rbAgeNo.Checked = True
            End If

            If .CopyDx Then
                rbCopyDxYes.Checked = True
            Else
                rbCopyDxNo.Checked = True
            End If

            If .ChangeDtCaseCompleted Then
                rbDateCompleteYes.Checked = True
            Else
                rbDateCompleteNo.Checked = True
            End If

            ' Selects by index, matching the combo's item order. An unknown code leaves the
            ' selection as it was.
            Select Case .DefaultExportFormat
                Case "C" : cboExportFormat.SelectedIndex = 1
                Case "A" : cboExportFormat.SelectedIndex = 0
                Case "F" : cboExportFormat.SelectedIndex = 2
            End Select

            ' Integer properties are converted implicitly to text for the boxes.
            txtSetupQuestions.Text = .TotalChallengeQuestions
            txtAnswerQuestions.Text = .ChallengeQuestions
            txtPasswordExpires.Text = .PswdExpires
            txtHistory.Text = .PasswordHistory
            ' Only ever checks the box. When EnforceStgPswd is False, the box keeps its designer
            ' state.
            If .EnforceStgPswd Then chkStrongPasswords.Checked = True

            ' Taken before the list is filled. It bounds both count boxes in their Leave handlers.
            iQuestions = ChallengeQuestions.Rows.Count
            FillChallengeQuestions(ChallengeQuestions)

            txtRegularExpression.Text = .RegExpression
            txtDescription.Text = .PolicyDesc
            txtBackup.Text = objAppConfig.DataBaseBackupPath
            txtDB.Text = g_AccessDatabasePath
            txtAuditDB.Text = objAppConfig.AuditDatabasePath
            ' Compares the database path with a fixed folder path, case-sensitively. The block
            ' below then sets the radios again from IsOptDatabaseFolder, so that flag decides the
            ' final state.
            If String.Compare(txtDB.Text.Trim, "C:\RegPlus\AbstractPlus\MDBS") = 0 Then
                rbDatabaseFolderYes.Checked = False
                rbDatabaseFolderNo.Checked = True
            Else
                rbDatabaseFolderYes.Checked = True
                rbDatabaseFolderNo.Checked = False
            End If

            If objAppConfig.IsOptDatabaseFolder Then
                rbDatabaseFolderYes.Checked = True
            Else
                rbDatabaseFolderNo.Checked = True
            End If

            ' When the option is off, this clears the Yes button rather than checking a No button.
            If objAppConfig.EnableCSFor2016 Then
                rbEnableCS2016_Yes.Checked = True
            Else
                rbEnableCS2016_Yes.Checked = False
            End If

            If objAppConfig.EnableAutoApplicationUpdate Then
                rbApplicationUpdateYes.Checked = True
            Else
                rbApplicationUpdateNo.Checked = True
            End If

            ' Case-insensitive, so "production" also selects rbProduction. Any other value selects
            ' UAT.
            If String.Compare(objAppConfig.ReleaseMode, "Production", True) = 0 Then
                rbProduction.Checked = True
            Else
                rbUAT.Checked = True
            End If
            txtNumOfDays.Text = objAppConfig.AutoupdateCheckInterval

            txtAutoSaveInterval.Text = objAppConfig.AutoSaveInterval
            ' The trackbar throws ArgumentOutOfRangeException if the stored interval is outside
            ' its Minimum and Maximum.
            TimeInterval.Value = objAppConfig.AutoSaveInterval

            ' Any DBType other than Access selects the SQL Server radio.
            If .DBType = My.Resources.DBTypeAccess Then
                rbAccess.Checked = True
            Else
                rbSQLServer.Checked = True
            End If

            txtSQLConnection.Text = g_SQLServerConnection
            txtReportPath.Text = objAppConfig.ReportTempaltePath
            ' FindString does a case-insensitive prefix match. When nothing matches it returns -1,
            ' which clears the selection.
            cboDateFormat.SelectedIndex = cboDateFormat.FindString(.ReportDateFormat)
            txtReportTitle.Text = .ReportState

        End With
        If objApp.DBType = My.Resources.DBTypeSQLServer Then
            txtSQLConnection.Text = g_SQLServerConnection
        End If
        ' From here on, change handlers mark the form dirty.
        bsetup = False
    End Sub


    'verify number entered 
    Private Sub txtSetupQuestions_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSetupQuestions.KeyDown
        ' Top-row and keypad digits pass. Back and Delete pass and mark a change. Any other key
        ' sets nonNumberEntered. Keys such as arrows raise no KeyPress, so for them the flag has
        ' no effect until the next KeyDown resets it.
        If bsetup Then Exit Sub
        nonNumberEntered = False
        If (e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9) AndAlso (e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9) Then
            If (e.KeyCode <> Keys.Back) And (e.KeyCode <> Keys.Delete) Then
                nonNumberEntered = True
            Else
                bchanges = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' A rejected key empties the whole box, not just the typed character: typing "a" after "12"
    ''' leaves the box empty. Setting Handled stops the character from being inserted.
    ''' </summary>
    Private Sub txtSetupQuestions_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSetupQuestions.KeyPress
        If bsetup Then Exit Sub
        If nonNumberEntered = True Then
            txtSetupQuestions.Text = String.Empty
            MessageBox.Show(My.Resources.NumbersOnly,
                            My.Resources.InvalidCharacterTitle,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)

            e.Handled = True
        Else : bchanges = True
        End If

    End Sub

    ''' <summary>
    ''' Rejects a count above the stored question count. With 5 stored questions, entering 7 clears
    ''' the box, puts focus back and reports 5. An empty box is skipped.
    ''' </summary>
    Private Sub txtSetupQuestions_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetupQuestions.Leave
        If bsetup OrElse txtSetupQuestions.Text.Length < 1 Then Exit Sub
        If CType(txtSetupQuestions.Text, Integer) > iQuestions Then
            txtSetupQuestions.Text = String.Empty
            txtSetupQuestions.Focus()
            MessageBox.Show(String.Format("{0} {1}", My.Resources.TooManyQuestions, iQuestions),
                            My.Resources.QuestionsCountTitle,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            Exit Sub
        Else
            bchanges = True
        End If
    End Sub

    ''' <summary>
    ''' Same key filter as the setup count box.
    ''' </summary>
    Private Sub txtAnswerQuestions_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAnswerQuestions.KeyDown
        If bsetup Then Exit Sub
        nonNumberEntered = False
        If (e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9) AndAlso (e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9) Then
            If (e.KeyCode <> Keys.Back) And (e.KeyCode <> Keys.Delete) Then
                nonNumberEntered = True
            Else
                bchanges = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A rejected key empties this box too and suppresses the character.
    ''' </summary>
    Private Sub txtAnswerQuestions_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAnswerQuestions.KeyPress
        If bsetup Then Exit Sub
        If nonNumberEntered = True Then
            txtAnswerQuestions.Text = String.Empty
            MessageBox.Show(My.Resources.NumbersOnly,
                            My.Resources.InvalidCharacterTitle,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)

            e.Handled = True
        Else : bchanges = True
        End If
    End Sub

    ''' <summary>
    ''' After a rejected key, clears any text that is not numeric. The other count boxes have no
    ''' such handler.
    ''' </summary>
    Private Sub txtAnswerQuestions_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAnswerQuestions.KeyUp
        If bsetup Then Exit Sub
        If nonNumberEntered = True Then
            If Not IsNumeric(txtAnswerQuestions.Text) Then txtAnswerQuestions.Text = String.Empty
            e.Handled = True
        Else : bchanges = True
        End If
    End Sub

    ''' <summary>
    ''' Two bounds apply: the answer count may not exceed the stored questions or the setup count.
    ''' With a setup count of 3, an answer of 4 is cleared. The second check is skipped when the
    ''' setup box is empty and, unlike the first, does not refocus the box.
    ''' </summary>
    Private Sub txtAnswerQuestions_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAnswerQuestions.Leave
        If bsetup OrElse txtAnswerQuestions.Text.Length < 1 Then Exit Sub
        If CType(txtAnswerQuestions.Text, Integer) > iQuestions Then
            txtAnswerQuestions.Text = String.Empty
            txtAnswerQuestions.Focus()
            MessageBox.Show(String.Format("{0} {1}", My.Resources.TooManyQuestions, iQuestions),
                            My.Resources.QuestionsCountTitle,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            Exit Sub
        End If
        If txtSetupQuestions.Text.Length > 0 AndAlso CType(txtAnswerQuestions.Text, Integer) > CType(txtSetupQuestions.Text, Integer) Then
            txtAnswerQuestions.Text = String.Empty
            MessageBox.Show(My.Resources.QuestionsMissCount,
                            My.Resources.QuestionsCountTitle,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)

            Exit Sub
        Else
            bchanges = True
        End If
    End Sub

    ''' <summary>
    ''' Same key filter as the question count boxes.
    ''' </summary>
    Private Sub txtPasswordExpires_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPasswordExpires.KeyDown
        If bsetup Then Exit Sub
        nonNumberEntered = False
        If (e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9) AndAlso (e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9) Then
            If (e.KeyCode <> Keys.Back) And (e.KeyCode <> Keys.Delete) Then
                nonNumberEntered = True
            Else
                bchanges = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same key filter, applied to the password history box.
    ''' </summary>
    Private Sub txtHistory_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtHistory.KeyDown
        If bsetup Then Exit Sub
        nonNumberEntered = False
        If (e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9) AndAlso (e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9) Then
            If (e.KeyCode <> Keys.Back) And (e.KeyCode <> Keys.Delete) Then
                nonNumberEntered = True
            Else
                bchanges = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the question count boxes, this keeps the existing text and only suppresses the
    ''' character: "30" followed by "x" stays "30".
    ''' </summary>
    Private Sub txtPasswordExpires_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPasswordExpires.KeyPress
        If bsetup Then Exit Sub
        If nonNumberEntered = True Then
            MessageBox.Show(My.Resources.NumbersOnly,
                           My.Resources.InvalidCharacterTitle,
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Information)
            e.Handled = True
        Else : bchanges = True
        End If
    End Sub

    ''' <summary>
    ''' Same as the password expiry box: existing text is kept and only the character is blocked.
    ''' </summary>
    Private Sub txtHistory_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHistory.KeyPress
        If bsetup Then Exit Sub
        If nonNumberEntered = True Then
            MessageBox.Show(My.Resources.NumbersOnly,
                            My.Resources.InvalidCharacterTitle,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            e.Handled = True
        Else : bchanges = True
        End If

    End Sub

    ''' <summary>
    ''' Fires only when the radio becomes checked and not during Load. The actual DBType and
    ''' g_bSwitchedDB change only happen in btnSave_Click.
    ''' </summary>
    Private Sub rbSQLServer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSQLServer.CheckedChanged
        If bsetup OrElse Not rbSQLServer.Checked Then Exit Sub
        bchanges = True
        MessageBox.Show(My.Resources.ChangeDBType,
                        My.Resources.ChangeDBTypeAccess,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Same behaviour for switching to Access.
    ''' </summary>
    Private Sub rbAccess_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAccess.CheckedChanged
        If bsetup OrElse Not rbAccess.Checked Then Exit Sub
        bchanges = True
        MessageBox.Show(My.Resources.ChangeDBType,
                        My.Resources.ChangeDBTypeSQLServer,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' These two handlers skip the bsetup check, so they also run during Load. The report path
    ''' controls are not affected.
    ''' </summary>
    Private Sub rbDatabaseFolderNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDatabaseFolderNo.CheckedChanged
        If rbDatabaseFolderNo.Checked Then
            txtDB.Enabled = False
            txtAuditDB.Enabled = False
            txtBackup.Enabled = False
            btnDB.Enabled = False
            btnAuditDB.Enabled = False
            btnbackup.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Re-enables the three database path boxes and their browse buttons.
    ''' </summary>
    Private Sub rbDatabaseFolderYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDatabaseFolderYes.CheckedChanged
        If rbDatabaseFolderYes.Checked Then
            txtDB.Enabled = True
            txtAuditDB.Enabled = True
            txtBackup.Enabled = True
            btnDB.Enabled = True
            btnAuditDB.Enabled = True
            btnbackup.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Handlers from here on only mark the form dirty, and all of them are silent during Load.
    ''' </summary>
    Private Sub cboExportFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboExportFormat.SelectedIndexChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub chkForce_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub chkStrongPasswords_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStrongPasswords.CheckedChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    ''' <summary>
    ''' Clicking a radio raises CheckedChanged on both the button being checked and the one being
    ''' cleared, so either handler may set the flag.
    ''' </summary>
    Private Sub rbAgeAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAgeAuto.CheckedChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub rbAgeF5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAgeF5.CheckedChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub rbAgeNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAgeNo.CheckedChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub rbCopyDxNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCopyDxNo.CheckedChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub rbCopyDxYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCopyDxYes.CheckedChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub rbDateCompleteNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDateCompleteNo.CheckedChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub rbDateCompleteYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDateCompleteYes.CheckedChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub rbExportDisable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbExportDisable.CheckedChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub rbExportNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbExportNo.CheckedChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub rbExportYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbExportYes.CheckedChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub rbNoID_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNoID.CheckedChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub
    Private Sub rbUpgradeNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If bsetup Then Exit Sub
        bchanges = True
    End Sub
    Private Sub rbUpgradeYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If bsetup Then Exit Sub
        bchanges = True
    End Sub
    Private Sub rbVenderYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbVenderYes.CheckedChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub rbVendorNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbVendorNo.CheckedChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    ''' <summary>
    ''' The browse handlers writing into these boxes also raise TextChanged, which sets the flag a
    ''' second time.
    ''' </summary>
    Private Sub txtAuditDB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAuditDB.TextChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub txtBackup_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBackup.TextChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub txtDB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDB.TextChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub txtDescription_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDescription.TextChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub txtReportPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReportPath.TextChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    Private Sub txtReportTitle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReportTitle.TextChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub

    ''' <summary>
    ''' The SQL connection text is saved into objApp.SQLConnection.
    ''' </summary>
    Private Sub txtSQLConnection_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSQLConnection.TextChanged
        If bsetup Then Exit Sub
        bchanges = True
    End Sub
#End Region

    ''' <summary>
    ''' Each help button opens a topic by ID from the help file named by the shared help provider.
    ''' </summary>
    Private Sub btnHelpRpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpRpt.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "196")
    End Sub

    Private Sub btnHelpDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpDB.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "178")
    End Sub

    Private Sub btnHelpPE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpPE.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "191")
    End Sub

    Private Sub btnHelpSQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpSQ.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "150")
    End Sub

    Private Sub btnHelpSP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpSP.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "197")
    End Sub

    Private Sub btnHelpGen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpGen.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "185")
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "152")
    End Sub

    ''' <summary>
    ''' Copies the slider value into the text box, which is what save reads. Edits typed into the
    ''' box do not move the slider.
    ''' </summary>
    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeInterval.Scroll
        txtAutoSaveInterval.Text = TimeInterval.Value
    End Sub
End Class
