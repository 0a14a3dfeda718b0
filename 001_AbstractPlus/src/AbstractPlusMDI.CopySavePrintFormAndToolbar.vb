' Runs the main window's menu and toolbar commands for copying, saving, printing, help and exit,
' plus the window's load, focus and closing events. Most toolbar buttons forward to the matching
' menu handler, so the behaviour lives in the menu handlers. The handlers share global state:
' g_bAbstractChanged marks unsaved edits, g_iSelectedAbstract holds the current abstract's id with
' 0 meaning none, and g_bClosing is set True before the SaveAbstract dialog and read afterwards,
' where False means the user backed out. Closing goes through FormClosing, which prompts according
' to g_ConfirmExit and g_ConfirmBackup and then calls UponExit to close the four database
' connections. FormClosed then disposes the lookup forms and ends the application.
Imports AbstractPlus.DAL
Imports AbstractPlus.Common
Imports AbstractPlus.Utility
Imports System.Data.OleDb
Imports System.Windows
Imports nConv21.Nconvert
Imports AbstractPlus.Entities
Imports System.Linq
Imports AbstractPlus.EDITS50Wrapper
Imports AbstractPlus.BLL
Imports AbstractPlus.Logger
Partial Public Class AbstractPlusMDI
    Inherits System.Windows.Forms.Form


#Region "Menu Functions"

    ''' <summary>
    ''' MnuCopyAbstract_click
    ''' </summary>
    Private Sub MnuCopyAbstract_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCopyAbstract.Click

        ' Not used by the rest of this handler; the copy itself goes through objDBManager.
        Dim objdb = dbConnection.Custom

        Try
            ' Child forms are closed first, so none of them still shows the abstract that is about
            ' to be replaced by its copy.
            CloseOpenForms()

            tsStatus.Text = My.Resources.StatusLabelCopy
            Me.ProgressBar.Visible = True
            ProgressBar.Style = ProgressBarStyle.Marquee
            Cursor = Cursors.WaitCursor

            ' Unsaved edits have to be settled before copying. The SaveAbstract dialog clears
            ' g_bClosing when the user cancels, and that case stops the copy below.
            If g_bAbstractChanged Then
                g_bClosing = True
                With My.Forms.SaveAbstract
                    .ShowDialog(Me)
                    .Close()
                End With
                'check to see if current form was canceled
                If g_bClosing = False Then
                    ' Every early exit has to undo the progress bar and cursor changes made above,
                    ' or the window stays in its busy state.
                    MessageBox.Show(My.Resources.UnableCopyAbstract, My.Resources.UnableCopyAbstractTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.ProgressBar.Visible = False
                    ProgressBar.Style = ProgressBarStyle.Continuous
                    Cursor = Cursors.Default
                    Exit Sub
                End If
            End If

            ' The copy happens only on Yes. No leaves the current abstract untouched and just
            ' resets the status text.
            If (MessageBox.Show(My.Resources.CopyAbstract, "Copy Abstract", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                ' CopyAbstract returns the id of the new record, and it replaces the selected id.
                ' The LoadAbstractPlusMain call below therefore loads the copy, not the source.
                g_iSelectedAbstract = objDBManager.CopyAbstract(g_iSelectedAbstract, g_UserInfo.Initials)
                ' g_bAbstractCopy stays True only for the LoadAbstractPlusMain call and is cleared
                ' right after it. g_bGetDefaultSSF is left set for later code to read.
                g_bAbstractCopy = True
                g_bGetDefaultSSF = True

                ' A visible message popup is hidden so it does not stay over the newly loaded
                ' copy.
                g_MessagePopup = PopUpMessage.GetSingleton()
                If g_MessagePopup.Visible Then
                    g_MessagePopup.Hide()
                End If
                ' The copy is marked as changed, so it counts as unsaved until the user saves it.
                g_bAbstractChanged = True

                LoadAbstractPlusMain()

                g_bAbstractCopy = False

                'Update the DateCasePrepComplete fields
                Dim strDay As String = Date.Now.Day
                ' Day and month are padded to two digits, so the concatenation below always yields
                ' eight characters in year, month, day order. For example, month 3 and day 7
                ' become "03" and "07", giving the year followed by "0307".
                Dim strMonth As String = Date.Now.Month

                If strDay.Length = 1 Then
                    strDay = "0" & strDay
                End If

                If strMonth.Length = 1 Then
                    strMonth = "0" & strMonth
                End If

                ' Writes the padded date string into the field identified by "2085" on the newly
                ' loaded copy.
                Call UpdateAbstractFieldData(Date.Now.Year & strMonth & strDay, "2085", False, False, "")
                tsStatus.Text = My.Resources.StatusLabelCopyDone
            Else
                tsStatus.Text = My.Resources.StatusLabelReady
            End If

            ' Restores the normal cursor and progress bar for both the Yes and No paths.
            Me.ProgressBar.Visible = False
            ProgressBar.Style = ProgressBarStyle.Continuous
            Cursor = Cursors.Default
        Catch ex As Exception
            Log.Write("Problem occurred  in AbstractPlusMDI.MnuCopyAbstract_click ", ex.Message, True)
            ' The error is rethrown after logging. When the copy is started from TsbCopy_Click,
            ' that wrapper catches it and logs it a second time.
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' ShowDuplicateAbstracts
    ''' </summary>
    Private Sub ShowDuplicateAbstracts()
        ' Collects the social security number, first name, last name and birth date from the
        ' loaded field buffer and asks the data layer for abstracts that match them. A match list
        ' is shown only when more than one row comes back.
        Dim dtabstract As New DataTable()
        Dim strSSN As String = String.Empty
        Dim strFirstName As String = String.Empty
        Dim strLastName As String = String.Empty
        Dim strBirthDate As String = String.Empty
        Dim dr As DataRow

        ' A name/value table that carries the identifying fields to GetDuplicateAbstract.
        Dim dtDupAbstracts As New DataTable()
        Try
            dtDupAbstracts.Columns.Add("FieldName", GetType(String))
            dtDupAbstracts.Columns.Add("FieldValue", GetType(String))

            ' Field names are trimmed and compared without regard to case, so "BirthDate" matches
            ' "birthdate". A field that appears twice in objbuffer is added twice.
            For Each dr In objbuffer.Rows
                If String.Compare(dr.Item("FieldName").ToString.Trim.ToLower, "socsec", True) = 0 Then
                    dtDupAbstracts.Rows.Add(dr.Item("FieldName").ToString.Trim, dr.Item("FieldValue").ToString.Trim)
                End If
                If String.Compare(dr.Item("FieldName").ToString.Trim.ToLower, "firstname", True) = 0 Then
                    dtDupAbstracts.Rows.Add(dr.Item("FieldName").ToString.Trim, dr.Item("FieldValue").ToString.Trim)
                End If
                If String.Compare(dr.Item("FieldName").ToString.Trim.ToLower, "lastname", True) = 0 Then
                    dtDupAbstracts.Rows.Add(dr.Item("FieldName").ToString.Trim, dr.Item("FieldValue").ToString.Trim)
                End If
                If String.Compare(dr.Item("FieldName").ToString.Trim.ToLower, "BirthDate", True) = 0 Then
                    dtDupAbstracts.Rows.Add(dr.Item("FieldName").ToString.Trim, dr.Item("FieldValue").ToString.Trim)
                End If
            Next

            ' A fresh DataManager gets all four shared connections before the lookup runs.
            dtabstract = (New DAL.DataManager() With {.conAbsPlus = dbConnection.AbsPlus, .conMaster = dbConnection.Master, .conCustom = dbConnection.Custom, .conLocal = dbConnection.Local}).GetDuplicateAbstract(dtDupAbstracts)

            ' A single matching row does not open the list; at least two rows are needed.
            If dtabstract.Rows.Count > 1 Then
                Dim frm As New DuplicateAbstracts()
                ' ToList takes a snapshot first. Closing a form while looping over
                ' Application.OpenForms directly would change the collection during the loop.
                For Each objForm As Form In Application.OpenForms().Cast(Of Form)().ToList()
                    If (objForm.Name.ToString() = "DuplicateAbstracts") Then
                        objForm.Close()
                    End If
                Next
                ' The result table must be assigned before Show, so the form has its list when it
                ' first displays.
                frm.DuplicateAbstractList = dtabstract
                frm.Show()
            End If
        Catch ex As Exception
            Log.Write("Problem occurred  in AbstractPlusMDI.ShowDuplicateAbstracts ", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' MnuSaveAbstract_Click
    ''' </summary>
    Private Sub MnuSaveAbstracts_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSaveAbstracts.Click

        Try
            ' When the setting is on, computed values are recalculated before anything is saved,
            ' so the save writes the recalculated values.
            If My.Settings.CSAutoCalculateUponSavingAbstracts Then
                csCalculateValues()
            End If

            ' Nothing to save: no unsaved edits and no abstract selected. The user is told to make
            ' a change first.
            If g_bAbstractChanged = False And g_iSelectedAbstract = 0 Then
                MessageBox.Show(My.Resources.Chg1stSave, My.Resources.SaveChangesTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                'Audit ProcessNotes
                If g_bAudit Then
                    ' In audit mode the audit checks run before the save, not after it.
                    ValidateAuditAbstract()
                End If

                ' SaveAbstracts returns False on failure. In that case the error box is shown and
                ' none of the follow-up steps run.
                Dim bSaveSuccess As Boolean = SaveAbstracts(True)

                If bSaveSuccess = False Then
                    MessageBox.Show(My.Resources.SaveAbstractFailed, My.Resources.SaveAbstractTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    'Check the edit preferences.
                    If (objEditsetPref.RunOnSave = True) Then
                        ' Edits run only when a real abstract id exists, and the count is stored
                        ' globally for UpdateDisplay. Here the trigger is
                        ' objEditsetPref.RunOnSave, not objApp.ShowEDITErrors.
                        If g_iSelectedAbstract > 0 Then g_iEDITSErrorCount = RunEdit(True)
                        CloseOpenForms()
                        With My.Forms.DisplayEditErrors
                            ' Docks the error list on the right part of the main window. For a
                            ' main width of 1000, the width is 1000 / 2.21 + 25 = 477.49, stored
                            ' as 477, and Left is 1000 - 477 - 10 = 513.
                            .Width = Me.Width / 2.21 + 25
                            .Left = Me.Width - My.Forms.DisplayEditErrors.Width - 10
                            .Top = 25
                            .Height = Me.Height - 35
                            .WindowState = FormWindowState.Normal
                            ' An empty sField means the list is not narrowed to one field.
                            .sField = ""
                            .Show(Me)
                        End With
                    End If

                    g_bNew = False
                    g_bRecvHemeWarning = False

                    If g_bAudit Or g_bCaseFind Then
                        ' Copying stays disabled in audit and case-find modes and is allowed in
                        ' all other cases after a save.
                        MnuCopyAbstract.Enabled = False
                        TsbCopy.Enabled = False
                    Else
                        MnuCopyAbstract.Enabled = True
                        TsbCopy.Enabled = True
                    End If

                    'Validate Display.
                    UpdateDisplay()
                    tsStatus.Text = My.Resources.StatusLabelAbstractSaved

                    Cursor = Cursors.Default
                End If 'bSaveSuccess
            End If 'm_bChanged
        Catch ex As Exception
            Log.Write("Problem occurred  in AbstractPlusMDI.MnuSaveAbstracts_Click ", ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' MnuPrintCurrent_click
    ''' </summary>
    Private Sub MnuPrintCurrent_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuPrintCurrent.Click

        'checks and saves changes, then prints the current abstract

        Try
            ' With no abstract selected (id 0) there is nothing to print, so only a warning is
            ' shown.
            If g_iSelectedAbstract = 0 Then
                MessageBox.Show(My.Resources.PrtCurError, My.Resources.PrintAbstractTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                If g_bAbstractChanged = True Then
                    g_bClosing = True
                    'This checks for user input in case the client yes to continue to edit.  If g_bClosing = True then the client clicked no.
                    With My.Forms.SaveAbstract
                        ' The dialog's result is not checked here. PrintCurrent runs whether the
                        ' user saved, discarded or cancelled.
                        .ShowDialog(Me)
                        .Close()
                    End With
                End If

                PrintAbstracts.PrintCurrent()
            End If
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.MnuPrintCurrent_click", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' MnuPrintAll_click
    ''' </summary>
    Private Sub MnuPrintAll_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuPrintAll.Click

        Try

            ' Settles any open abstract window before the print selection dialog opens.
            CheckForOpenAbstractWindow()

            PrintAbstracts.ShowDialog(Me)

        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.MnuPrintAll_click", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' MnuExit_Click
    ''' </summary>
    Private Sub MnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuExit.Click

        Try
            ' Unsaved edits are offered for saving before the close starts. Me.Close then raises
            ' FormClosing, which runs its own confirmation steps.
            If g_bAbstractChanged Then
                g_bClosing = True
                With My.Forms.SaveAbstract
                    .ShowDialog(Me)
                    .Close()
                End With
            End If

            Me.Close()
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.MnuExit_Click", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' MnuUsers_click
    ''' </summary>
    Private Sub MnuUsers_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuUsers.Click
        Try
            CheckForOpenAbstractWindow()
            ' Non-admin users go through the admin password prompt first. g_bAdminPass is read
            ' again afterwards, because that prompt may have changed it.
            If g_bAdminPass = False Then
                MnuAdmin_Click(sender, e)
            End If
            If g_bAdminPass = True Then
                EditUsers.Show(Me)
            End If
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.MnuUsers_click", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' ContentsToolStripMenuItem_click
    ''' </summary>
    Private Sub ContentsToolStripMenuItem_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click

        Try
            ' Opens the table of contents of the help file named by the shared help provider.
            Windows.Forms.Help.ShowHelp(Me, g_Master_HelpProvider.HelpNamespace, HelpNavigator.TableOfContents)
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.ContentsToolStripMenuItem_click", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' SearchToolStripMenuItem_click
    ''' </summary>
    Private Sub SearchToolStripMenuItem_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchToolStripMenuItem.Click

        Try
            ' Opens the help file's search page with an empty keyword.
            Windows.Forms.Help.ShowHelp(Me, g_Master_HelpProvider.HelpNamespace, HelpNavigator.Find, String.Empty)
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.AboutToolStripMenuItem_Click", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' AboutToolStripMenuItem_Click
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click

        Try
            AboutBox.Show(Me)
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.AboutToolStripMenuItem_Click", ex.Message, True)
        End Try

    End Sub

#End Region

#Region "Form Events"

    ''' <summary>
    ''' AbstractPlusMDI_FormClosed
    ''' </summary>
    Private Sub AbstractPlusMDI_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Cleanup after the window has closed: the shared ICD-O lookup forms are disposed,
            ' then Application.Exit ends the message loop.
            Log.Write("Application Ended", True, False)
            g_HistologyICDO3LookupForm.Dispose()
            g_HistologyICDO2LookupForm.Dispose()
            Application.Exit()
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.AbstractPlusMDI_FormClosed", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' AbstractPlusMDI_FormClosing
    ''' </summary>
    Private Sub AbstractPlusMDI_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Not used by the rest of this handler.
        Dim objLoad As New BLL.DBProxy(dbConnection.AbsPlus, dbConnection.Custom, dbConnection.Master)
        Try
            ' With g_ConfirmExit off, only the exit cleanup runs. The window closes with no exit,
            ' save or backup prompt.
            If g_ConfirmExit Then

                If MessageBox.Show(My.Resources.ExitProgram, My.Resources.ExitProgramLabel, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Cursor = Cursors.WaitCursor
                    tsStatus.Text = My.Resources.StatusLabelExiting
                    'Reset the TNM Staging values.
                    TNM_PrimarySite = ""
                    TNM_HistoCode = ""
                    TNM_DxDate = ""
                    TNM_Behavior = ""

                    If g_bAbstractChanged Then
                        g_bClosing = True
                        'This checks for user input in case the client yes to continue to edit.  If g_bClosing = True then the client clicked no.
                        With My.Forms.SaveAbstract
                            .ShowDialog(Me)
                            .Close()
                        End With
                        If g_bClosing = False Then
                            ' The user cancelled in the save dialog, so the close is cancelled and
                            ' the rest of the exit steps are skipped.
                            e.Cancel = True
                            Cursor = Cursors.Default
                            Exit Sub
                        End If
                    End If

                    tsStatus.Text = My.Resources.StatusLabelExiting
                    ' The backup prompt appears only when backups are confirmed and the database
                    ' type matches the Access resource string.
                    If (g_ConfirmBackup AndAlso objApp.DBType = My.Resources.DBTypeAccess) Then
                        If MessageBox.Show(My.Resources.BackupDB, My.Resources.BackupDatabaseTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            With My.Forms.BackupDB
                                .ShowDialog(Me)
                                .Close()
                            End With
                        End If
                    End If

                    tsStatus.Text = My.Resources.StatusLabelExiting
                    UponExit()
                    lblAuditDBName.Visible = False
                    tsStatus.Text = My.Resources.StatusLabelExiting
                Else
                    ' Answering No to the exit prompt keeps the application open.
                    e.Cancel = True
                End If

                Cursor = Cursors.Default
            Else
                UponExit()
            End If
        Catch ex As Exception
            Log.Write("Problem occurred  in AbstractPlusMDI.AbstractPlusMDI_FormClosing ", ex.Message, True)
            ' Errors during closing are shown to the user as well as logged, and are not rethrown,
            ' so the close itself goes on.
            MessageBox.Show(ex.Message, "Closing Application", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' UponExit
    ''' </summary>
    Private Sub UponExit()
        ' Closes the Custom, Local, Master and AbsPlus connections in that order, then pumps
        ' pending messages so the status text repaints.
        Try
            tsStatus.Text = My.Resources.StatusLabelExiting
            dbConnection.Custom.Close()
            dbConnection.Local.Close()
            dbConnection.Master.Close()
            dbConnection.AbsPlus.Close()
            My.Application.DoEvents()
            If (objApp.DBType = My.Resources.DBTypeAccess And Not g_bSwitchedDB) Then
            End If

        Catch ex As Exception
            ' A failure while closing connections is only logged, so the exit continues.
            Log.Write("Error in  AbstractPlusMDI.UponExit " & ex.Message, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' AbstractPlusMDI_GotFocus
    ''' </summary>
    Private Sub AbstractPlusMDI_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

        Try
            ' The audit menu items are turned off whenever the main window itself gets focus.
            MnuAuditDisplay.Enabled = False
            MnuManageDiscrepancyCodes.Enabled = False
            MnuManageAuditDB.Enabled = False
        Catch ex As Exception
            Log.Write("Problem occurred  in AbstractPlusMDI.AbstractPlusMDI_GotFocus ", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' AbstractPlusMDI_Load
    ''' </summary>
    Private Sub AbstractPlusMDI_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strTitle As String

        Try
            ' MainEvents runs the application start-up. If it reports failure, the window is asked
            ' to close.
            Dim MainLoadStatus = Main.MainEvents()
            If MainLoadStatus = False Then
                Me.Close()

            End If
            'Handles the check for a title
            strTitle = Main.CheckForProjectTitle()
            If objApp.DBType = My.Resources.DBTypeSQLServer Then
                Me.Text = String.Format("{0} - {1}", Me.Text, My.Resources.SQLServerTitle)
            End If

            'If there is a Project Title this will add it in.
            If Not String.IsNullOrEmpty(strTitle) Then
                Me.Text = String.Format("{0} - {1}", Me.Text, strTitle)
            End If

            'Default the screen to z-order and non-selected.Also sets the date
            tsDate.Text = String.Format("{0:MM/dd/yyyy}", Date.Now)
            tsCompletionStatus.BackColor = SystemColors.Control
            tsCompletionStatus.Text = My.Resources.StatusLabelBlank
            tsCompletionStatus.Visible = True

            tsEditErrCnt.BackColor = SystemColors.Control
            tsEditErrCnt.Text = My.Resources.StatusLabelBlank
            tsEditErrCnt.Visible = True

            ' Both bars stay disabled while they are being configured and are turned back on
            ' further down.
            ToolStrip.Enabled = False
            MenuStrip.Enabled = False

            If objApp.ShowFieldMsg = True Then
                ToolStrip.ShowItemToolTips = True
            Else
                ToolStrip.ShowItemToolTips = False
            End If

            lblAuditDBName.Visible = False
            ' Backup and restore apply only to an Access database, so both are disabled for any
            ' other database type.
            If objApp.DBType = My.Resources.DBTypeAccess Then
                MnuBackupDB.Enabled = True
                MnuRestore.Enabled = True
            Else
                MnuBackupDB.Enabled = False
                MnuRestore.Enabled = False
            End If

            ToolStrip.Enabled = True
            MenuStrip.Enabled = True

            'Maximize AbstractPlusMDI.
            Me.WindowState = FormWindowState.Maximized

            ' Sets the menu items' enabled state for the current session.
            Call SetMDIMenuStatus()

            'Reset the splitter control.
            If objApp.SplitterDistance <= 0 Then
                objApp.SplitterDistance = 480
            End If
            If objApp.AuditSplitterDistance <= 0 Then
                objApp.AuditSplitterDistance = 480
            End If
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.AbstractPlusMDI_Load", ex.Message, True)
            Throw ex
        End Try

    End Sub

#End Region

#Region "Toolbar Functions"


    ''' <summary>
    ''' TsbSearchHelp_Click
    ''' </summary>
    Private Sub TsbSearchHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TsbSearchHelp.Click

        Try
            ' Opens the same table of contents as the Contents menu item, not the search page.
            Windows.Forms.Help.ShowHelp(Me, g_Master_HelpProvider.HelpNamespace, HelpNavigator.TableOfContents)
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.TsbSearchHelp_Click", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' TsbCopy_Click
    ''' </summary>
    Private Sub TsbCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TsbCopy.Click

        Try
            ' Delegates to the menu handler. That handler rethrows after logging, so the exception
            ' is caught here and logged again instead of propagating further.
            MnuCopyAbstract_click(sender, e)
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.TsbCopy_Click", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' TsbPrintCurrent_Click
    ''' </summary>
    Private Sub TsbPrintCurrent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TsbPrintCurrent.Click

        Try
            MnuPrintCurrent_click(sender, e)
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.TsbPrintCurrent_Click", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' TsbCloseAbstract_Click
    ''' </summary>
    Private Sub TsbCloseAbstract_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TsbCloseAbstract.Click

        Try
            MnuCloseAbstract_Click(sender, e)
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.TsbCloseAbstract_Click", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' TsbOpenFindAbstract_Click
    ''' </summary>
    Private Sub TsbOpenFindAbstract_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TsbOpenFindAbstract.Click

        Try
            ' g_Control is cleared before opening, so nothing is carried over from the previous
            ' abstract.
            g_Control = Nothing
            MnuOpenAbstract_click(sender, e)
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.TsbOpenFindAbstract_Click", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' TsbNewAbstract_Click
    ''' </summary>
    Private Sub TsbNewAbstract_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TsbNewAbstract.Click

        Try
            ' g_Control is cleared here for the same reason before a new abstract is created.
            g_Control = Nothing
            MnuNewAbstract_Click(sender, e)
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.TsbNewAbstract_Click", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' HelpToolStripButton_click
    ''' </summary>
    Private Sub HelpToolStripButton_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpToolStripButton.Click

        Try
            ' Opens the help search page, the same as the Search menu item.
            SearchToolStripMenuItem_click(sender, e)
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.HelpToolStripButton_click", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' TsbSave_Click
    ''' </summary>
    Private Sub TsbSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TsbSave.Click

        Try
            ' When objApp.AutoFillAge is 1, the age at diagnosis is filled in before saving, so
            ' the saved record includes it.
            If objApp.AutoFillAge = 1 Then _
                                  GetAgeAtDx()
            ' A toolbar save turns on both the exit and backup confirmations that FormClosing
            ' checks later.
            g_ConfirmBackup = True
            g_ConfirmExit = True
            MnuSaveAbstracts_Click(sender, e)
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.TsbSave_Click", ex.Message, True)
        End Try

    End Sub
    ''' <summary>
    ''' TsbReCheckEDITS_Click
    ''' </summary>
    Private Sub TsbReCheckEDITS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TsbReCheckEDITS.Click


        Try
            ' Saves first when there are unsaved edits, so the edit checks run against stored
            ' data. RunEdit is skipped while no abstract is selected.
            g_bNew = False
            tsStatus.Text = My.Resources.StatusLabelEDITS

            'If they changed editable data on the screen, save the abstract.

            If g_bAbstractChanged = True Then SaveAbstracts(True)

            'Run the edit checks on this abstract.
            If g_iSelectedAbstract > 0 Then
                g_iEDITSErrorCount = RunEdit(True)
            End If

            ' UpdateDisplay runs after the checks, so the error count shown comes from this run.
            UpdateDisplay()

            'Should we show the errors after the check?
            If (objApp.ShowEDITErrors = True) Then
                ' Whether the list opens is decided by objApp.ShowEDITErrors. It uses the same
                ' docking arithmetic as after a save.
                CloseOpenForms()
                With DisplayEditErrors
                    .Width = Me.Width / 2.21 + 25
                    .Left = Me.Width - DisplayEditErrors.Width - 10
                    .Top = 25
                    .Height = Me.Height - 35
                    .WindowState = FormWindowState.Normal
                    .sField = ""
                    .Show(Me)
                End With
            End If

            ' The status and cursor are reset only on success. On an exception they keep their
            ' busy values.
            tsStatus.Text = My.Resources.StatusLabelEDITSDone
            Cursor = Cursors.Default
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.TsbReCheckEDITS_Click", ex.Message, True)
        End Try

    End Sub


    ''' <summary>
    ''' TsbDoctor_Click
    ''' </summary>
    Private Sub TsbDoctor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TsbDoctor.Click

        Try
            ' Delegates to the doctor query menu handler, with its exceptions logged here.
            MnuDoctorQuerySys_Click(sender, e)
        Catch ex As Exception
            Log.Write("Problem occurred in AbstractPlusMDI.TsbDoctor_Click", ex.Message, True)
        End Try

    End Sub

#End Region

End Class
