' Handles the main MDI window's menu commands for opening custom Stimulsoft report templates in
' the designer, preparing audit work, switching auto-update modes, and opening help, log and
' change-history windows. The report handlers show a file dialog, load the chosen template and
' pick its data connection from the database type and an "_Audit" marker in the file name. Audit
' templates need the admin or auditor pass first; then the report is compiled and the designer
' opens. The handlers share the global g_bAdminPass, g_bAuditorPass and g_sAuditType flags, and
' the ProgressBar, cursor and tsStatus busy state, which AdvanceProgressBar resets. Audit
' preparation runs in order: close the open abstract window, get the password, validate the audit
' database, then warn about incomplete audits.
Imports System.Data.SqlClient
Imports AbstractPlus.BLL
Imports AbstractPlus.DAL
Imports AbstractPlus.Common.Util
Imports System.ComponentModel
Imports AbstractPlus.InterOp
Imports AbstractPlus.Common
Imports AbstractPlus.Common.EditsModel
Imports AbstractPlus.Common.Constants
Imports Stimulsoft.Report
Imports Stimulsoft.Report.Dictionary
Imports AbstractPlus.Entities
Imports AbstractPlus.EDITS
Imports System.IO
Imports System.IO.Compression
Imports System.reflection

Partial Public Class AbstractPlusMDI
    Inherits System.Windows.Forms.Form

#Region "Private Stimulsoft MD form function, all manu menus and buttons, like firt, last, next, etc..."


    ''' <summary>
    ''' Follows the same steps as MnuEditCustomReport_Click but has no Try block. It uses
    ''' unstructured error handling instead, so a failing statement does not stop the method.
    ''' </summary>
    Private Sub xMnuEditCustomReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim OpenFileDialogReportDesigner As String
        Dim report As New StiReport
        Dim m_ConnString As String = String.Empty


        Dim ConnString As String = String.Empty

        ' From here on, any statement that raises an error is skipped and the next line runs,
        ' including the load, the cast and the compile further down.
        On Error Resume Next

        ' Puts the window in a busy state: a wait cursor and a marquee progress bar. The block
        ' after the Select resets it.
        Me.Cursor = Cursors.WaitCursor

        ProgressBar.Value = 0
        ProgressBar.Visible = True
        ProgressBar.Style = ProgressBarStyle.Marquee
        tsStatus.Text = My.Resources.StatusLabelEditReport

        CheckForOpenAbstractWindow()

        With OpenFileDialog
            .FileName = String.Empty
            .Multiselect = False
            ' Browsing starts in the Custom subfolder of the configured template path. For
            ' example, a path of D:\Templates gives D:\Templates\Custom.
            .InitialDirectory = $"{objAppConfig.ReportTempaltePath}\Custom"
            .Filter = My.Resources.ReportFilter
            .Title = My.Resources.EditCustomReport
            .ReadOnlyChecked = False
            .AutoUpgradeEnabled = True
            .CheckFileExists = True
            .CheckPathExists = True
            .ShowHelp = True
            .ShowReadOnly = False
            .SupportMultiDottedExtensions = False
            .ValidateNames = True
        End With

    
        Select Case OpenFileDialog.ShowDialog()
            Case Windows.Forms.DialogResult.OK
                OpenFileDialogReportDesigner = OpenFileDialog.FileName

                ' Dir returns an empty string when nothing matches the path, so a file that cannot
                ' be found ends the command with an error message.
                If String.IsNullOrEmpty(Dir(OpenFileDialogReportDesigner)) Then
                    MessageBox.Show(My.Resources.UnableToCustomize, My.Resources.EditDefaultReports, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                With report
                    'Loads the report from the selected file


                    .Load(OpenFileDialogReportDesigner)
                    ' Chooses how the template connects. Access databases, and any file whose name
                    ' contains "_Audit", take the first branch; everything else builds a SQL
                    ' Server string. IndexOf is case-sensitive here, so "Cases_audit.mrt" does not
                    ' count as an audit template. For example, on SQL Server "Cases_Audit.mrt"
                    ' goes through the auditor check and PickedAuditConnString, while "Cases.mrt"
                    ' gets the rewritten SQL Server string.
                    If GlobalVariables.objApp.DBType = My.Resources.DBTypeAccess Or OpenFileDialogReportDesigner.IndexOf("_Audit") >= 0 Then
                        If OpenFileDialogReportDesigner.IndexOf("_Audit") >= 0 Then
                            ' The admin pass skips the auditor check. Otherwise the auditor prompt
                            ' is shown once, and the command ends if the flag is still unset.
                            If Not g_bAdminPass Then
                                If Not g_bAuditorPass Then
                                    mnuAuditor_Click(sender, e)
                                End If
                                If Not g_bAuditorPass Then Exit Sub
                            End If
                            If Not g_bAuditorPass And Not g_bAdminPass Then Exit Sub
                            ConnString = PickedAuditConnString()
                        Else
                            ' A non-audit template on Access is reconnected by
                            ' General.ConnectCurrentDBforCustomReport rather than through
                            ' ConnString.
                            Call General.ConnectCurrentDBforCustomReport(report)
                        End If
                    Else
                        ' Replace is case-sensitive, so only the upper-case keyword changes. For
                        ' example, "DATABASE=Abs;" becomes "Initial Catalog=Abs;".
                        ConnString = g_SQLServerConnection.Replace("DATABASE", "Initial Catalog")
                    End If
                    ' Applies only to Access audit templates. Both conditions are always
                    ' evaluated, because And does not short-circuit.
                    If GlobalVariables.objApp.DBType = My.Resources.DBTypeAccess And OpenFileDialogReportDesigner.IndexOf("_Audit") >= 0 Then

                        For i As Integer = 0 To .Dictionary.Databases.Count - 1
                            ' DirectCast requires each dictionary database to be a
                            ' StiOleDbDatabase; any other kind raises an InvalidCastException.
                            m_ConnString = DirectCast(report.Dictionary.Databases(i), StiOleDbDatabase).ConnectionString
                            ' Only the first database whose string names neither Master.mdb nor
                            ' AbsPlus.mdb is pointed at the audit connection. The dictionary is
                            ' re-synchronized, and the loop stops so that later databases keep
                            ' their own connections.
                            If m_ConnString.IndexOf("Master.mdb", 0) < 0 And m_ConnString.IndexOf("AbsPlus.mdb", 0) < 0 Then
                                DirectCast(report.Dictionary.Databases(i), StiOleDbDatabase).ConnectionString = ConnString
                                .Dictionary.Synchronize()
                                Exit For
                            End If
                        Next
                    End If
                    ' The script language is set to VB before Compile, so the report's expressions
                    ' compile as VB. Designer settings are loaded before Design opens the editor.
                    .ScriptLanguage = StiReportLanguageType.VB
                    .Compile()
                    Call New ReportDesigner().LoadDesignerProperties()
                    .Design()
                End With
            Case Windows.Forms.DialogResult.Cancel
                Exit Sub
        End Select

        ' Reached after the designer step on the OK path. The Cancel branch exits earlier and
        ' skips this reset.
        ProgressBar.Visible = False
        ProgressBar.Style = ProgressBarStyle.Continuous
        Me.Cursor = Cursors.Default
        tsStatus.Text = My.Resources.StatusLabelEditReportDone

    End Sub
    ''' <summary>
    ''' Opens a custom report template chosen in a file dialog in the Stimulsoft designer. Any
    ''' exception is written to the log and not shown to the user.
    ''' </summary>
    Private Sub MnuEditCustomReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEditCustomReport.Click
        '******************************************************************
        ' Written:           Apr 1, 2006
        ' Revised:           May 4, 2006
        ' Description:       Opens a specified custom report
        '******************************************************************
        Dim sReportFile As String
        Dim report As New StiReport
        Dim m_ConnString As String = String.Empty
        Dim ConnString As String = String.Empty

        ' Every early return inside this block calls AdvanceProgressBar first, so the wait cursor
        ' and marquee do not stay on screen after the command ends.
        Try
            Me.Cursor = Cursors.WaitCursor

            ProgressBar.Value = 0
            ProgressBar.Visible = True
            ProgressBar.Style = ProgressBarStyle.Marquee
            tsStatus.Text = My.Resources.StatusLabelEditReport

            CheckForOpenAbstractWindow()

            With OpenFileDialog
                .FileName = String.Empty
                .Multiselect = False
                .InitialDirectory = $"{GlobalVariables.objAppConfig.ReportTempaltePath}\Custom"
                .Filter = My.Resources.ReportFilter
                .Title = My.Resources.EditCustomReport
                .ReadOnlyChecked = False
                .AutoUpgradeEnabled = True
                .CheckFileExists = True
                .CheckPathExists = True
                .ShowHelp = True
                .ShowReadOnly = False
                .SupportMultiDottedExtensions = False
                .ValidateNames = True
            End With


            Select Case OpenFileDialog.ShowDialog()
                Case Windows.Forms.DialogResult.OK
                    sReportFile = OpenFileDialog.FileName

                    ' Dir returns an empty string for a path that matches no file. The busy state
                    ' is cleared before the error exit.
                    If String.IsNullOrEmpty(Dir(sReportFile)) Then
                        MessageBox.Show(My.Resources.UnableToCustomize, My.Resources.EditDefaultReports, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Call AdvanceProgressBar()
                        Exit Sub
                    End If

                    With report
                        'Loads the report from the selected file
                        .Load(sReportFile)

                        ' Uses the same connection rules as the other handler. An "_Audit" name,
                        ' or an Access database, sends the template through the audit-credential
                        ' or current-database path; other templates take the rewritten SQL Server
                        ' string.
                        If GlobalVariables.objApp.DBType = My.Resources.DBTypeAccess Or sReportFile.IndexOf("_Audit") >= 0 Then
                            If sReportFile.IndexOf("_Audit") >= 0 Then
                                ' An admin session skips the auditor prompt. Otherwise
                                ' mnuAuditor_Click gets one chance to set g_bAuditorPass before
                                ' the command returns.
                                If Not g_bAdminPass Then
                                    If Not g_bAuditorPass Then
                                        mnuAuditor_Click(sender, e)
                                    End If
                                    If Not g_bAuditorPass Then
                                        Call AdvanceProgressBar()
                                        Exit Sub
                                    End If
                                End If
                                ' The second check covers both flags together, so neither a failed
                                ' prompt nor a missing admin pass gets through.
                                If Not g_bAuditorPass And Not g_bAdminPass Then
                                    Call AdvanceProgressBar()
                                    Exit Sub
                                End If
                                ConnString = PickedAuditConnString()
                            Else
                                Call General.ConnectCurrentDBforCustomReport(report)
                            End If
                        Else
                            ConnString = g_SQLServerConnection.Replace("DATABASE", "Initial Catalog")
                        End If
                        ' Rewires only Access audit templates. Because And evaluates both sides,
                        ' IndexOf runs even when the database type is not Access.
                        If GlobalVariables.objApp.DBType = My.Resources.DBTypeAccess And sReportFile.IndexOf("_Audit") >= 0 Then


                            For i As Integer = 0 To .Dictionary.Databases.Count - 1
                                m_ConnString = DirectCast(report.Dictionary.Databases(i), StiOleDbDatabase).ConnectionString
                                ' Skips connections to Master.mdb and AbsPlus.mdb, replaces only
                                ' the first other OLE DB connection, then synchronizes the
                                ' dictionary so that its data sources follow the new string.
                                If m_ConnString.IndexOf("Master.mdb", 0) < 0 And m_ConnString.IndexOf("AbsPlus.mdb", 0) < 0 Then
                                    DirectCast(report.Dictionary.Databases(i), StiOleDbDatabase).ConnectionString = ConnString
                                    .Dictionary.Synchronize()
                                    Exit For
                                End If
                            Next
                        End If

                        .ScriptLanguage = StiReportLanguageType.VB
                        .Compile()
                        ' Designer properties are applied before Design, which opens the template
                        ' in the Stimulsoft designer.
                        Call New ReportDesigner().LoadDesignerProperties()
                        .Design()
                    End With
                ' Cancel ends the command without loading anything.
                Case Windows.Forms.DialogResult.Cancel
            End Select

        Catch ex As Exception
            Call Logger.Log.Write("Problem occurred in AbstractPlusMDI.MnuEditCustomReport_Click", ex.Message, True)


        End Try
    End Sub
    ''' <summary>
    ''' Hides the progress bar, restores the default cursor and sets the "edit report done" status
    ''' text. The report handlers call it before their early returns.
    ''' </summary>
    Private Sub AdvanceProgressBar()
        Try
            ProgressBar.Visible = False
            ProgressBar.Style = ProgressBarStyle.Continuous
            Me.Cursor = Cursors.Default
            tsStatus.Text = My.Resources.StatusLabelEditReportDone
        Catch ex As Exception
            Call Logger.Log.Write("Problem occurred in AbstractPlusMDI.AdvanceProgressBar", ex.Message, True)
        End Try
    End Sub
    ''' <summary>
    ''' Warns when the database manager reports at least one incomplete audit. The message depends
    ''' on whether g_sAuditType is the reabstract or the recode type; any other type gets no
    ''' message. Errors are logged and rethrown to the caller.
    ''' </summary>
    Private Sub CheckForIncompleteAudit()
        Try
            If GlobalVariables.objDBManager.GetAuditIncompleteCount > 0 Then
                If GlobalVariables.g_sAuditType = My.Resources.AuditTypeReabstract Then
                    MessageBox.Show(My.Resources.ReabsAuditIncomplete, My.Resources.IncompleteAuditTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ElseIf g_sAuditType = My.Resources.AuditTypeRecode Then
                    MessageBox.Show(My.Resources.RecodeAuditIncomplete, My.Resources.IncompleteAuditTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        Catch ex As Exception
            Call Logger.Log.Write("Problem occurred in AbstractPlusMDI.CheckForIncompleteAudit", ex.Message, True)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when an admin or auditor pass is held after at most one auditor prompt and
    ''' Abstract.ValidateAuditDB succeeds. The open abstract window is closed first.
    ''' </summary>
    Private Function PrepAuditReport(sender As Object, e As EventArgs, strAuditType As String) As Boolean
        Try
            CheckForOpenAbstractWindow()

            If Not g_bAdminPass Then
                If Not g_bAuditorPass Then
                    mnuAuditor_Click(sender, e)
                End If
            End If
            If Not g_bAuditorPass And Not g_bAdminPass Then
                Return False
            End If

            ' The global audit type is stored before validation, so it stays changed even when the
            ' function returns False.
            g_sAuditType = strAuditType
            If Abstract.ValidateAuditDB Then
                ' The incomplete-audit warning is informational only: the function still returns
                ' True after it.
                If g_sAuditType = My.Resources.AuditTypeReabstract Or g_sAuditType = My.Resources.AuditTypeRecode Then
                    Call CheckForIncompleteAudit()
                End If
            Else
                Return False
            End If

            Return True
        Catch ex As Exception
            Call Logger.Log.Write("Problem occurred in AbstractPlusMDI.PrepAuditReport", ex.Message, True)
            ' Exceptions are logged and then passed on to the calling handler.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' When the main abstract form is visible, General.CloseOpenForms runs and then that form is
    ''' closed. Errors are logged and not rethrown.
    ''' </summary>
    Private Sub CheckForOpenAbstractWindow()
        Try
            With AbstractPlusMain
                If .Visible Then
                    Call General.CloseOpenForms()
                    .Close()
                End If
            End With
        Catch ex As Exception
            Call Logger.Log.Write("Problem occurred in AbstractMDI.CheckForOpenAbstractWindow", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' The toolbar button runs the same SEER Heme loading as the menu item.
    ''' </summary>
    Private Sub tsbHemeDB_Click(sender As Object, e As EventArgs) Handles tsbHemeDB.Click
        Try
            Call MnuSEERHeme_Click(sender, e)
        Catch ex As Exception
            Call Logger.Log.Write("Problem occurred in AbstractMDI.tsbHemeDB_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub MnuSEERHeme_Click(sender As Object, e As EventArgs) Handles MnuSEERHeme.Click
        Try
            Call General.Load_SEER_Heme_DB()

        Catch ex As Exception
            Call Logger.Log.Write("Problem occurred in AbstractMDI.MnuSEERHeme_Click", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Exceptions from ApplyAutoupdate are logged and rethrown, so the auto-update menu handlers
    ''' can show them in a message box.
    ''' </summary>
    Private Sub CheckForUpdate()
        Dim objAutoupdate As New Autoupdate()
        Try
            objAutoupdate.ApplyAutoupdate()
        Catch ex As Exception
            Call Logger.Log.Write("Problem occurred in AbstractMDI.ToolStripMenuItem1_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub AbstractPlusMDI_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Comparison binds tighter than And, so this reads as Ctrl held and the key being F1.
            ' It opens the contents page of the help file named by the global HelpProvider.
            If e.Control And e.KeyCode = Keys.F1 Then
                Help.ShowHelp(Me, GlobalVariables.g_Master_HelpProvider.HelpNamespace, HelpNavigator.TableOfContents)
            End If
        Catch ex As Exception
            Call Logger.Log.Write("Problem occurred in AbstractMDI.AbstractPlusMDI_KeyDown", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens at most one history window. If a form named AutoupdateHistory is already open, it is
    ''' restored from minimized and the new instance created above is never shown.
    ''' </summary>
    Private Sub ViewUpdateHistoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewUpdateHistoryToolStripMenuItem.Click
        Dim updateForm As New AutoupdateHistory

        Try
            For Each frm As Form In Application.OpenForms
                If frm.Name = "AutoupdateHistory" Then
                    frm.WindowState = FormWindowState.Normal
                    Exit Sub
                End If
            Next
            updateForm.Show()
        Catch ex As Exception
            Call Logger.Log.Write("Problem occurred in AbstractMDI.ViewUpdateHistoryToolStripMenuItem_Click", ex.Message, True)
            MessageBox.Show(ex.Message, "View Update History", MessageBoxButtons.OK)
        End Try
    End Sub
    Private Sub MnuReportGeneratorHelp_Click(sender As Object, e As EventArgs) Handles MnuReportGeneratorHelp.Click

    End Sub
    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Stores AutoupdateMethod as 1 in the AbsPlus configuration and sets the in-memory value. It
    ''' then reloads the configuration and runs the update check. Failures are logged and shown to
    ''' the user.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click

        Dim objDataManager As New DataManager With {
            .conAbsPlus = GlobalVariables.dbConnection.AbsPlus,
            .conMaster = GlobalVariables.dbConnection.Master,
            .conCustom = GlobalVariables.dbConnection.Custom,
            .conLocal = GlobalVariables.dbConnection.Local
        }
        Dim dtSetting As DataTable = New System.Data.DataTable()

        Try
            ' The value is saved as the text "1" with the type tag "number".
            objDataManager.SaveAppConfiguration(GlobalVariables.dbConnection.AbsPlus, "AutoupdateMethod", "1", "number")

            GlobalVariables.objAppConfig.AutoupdateMethod = 1


            GlobalVariables.objDatamanager.GetAppConfiguration(dbConnection.AbsPlus)

            CheckForUpdate()
        Catch ex As Exception
            Call Logger.Log.Write("AbstractPlus\AbstractPlusMDI.ToolStripMenuItem1_Click", ex.Message, True)


            MessageBox.Show(ex.Message, "Auto-update", MessageBoxButtons.OK)

        End Try

    End Sub

    ''' <summary>
    ''' Stores AutoupdateMethod as 2 and reloads the configuration, but does not set
    ''' objAppConfig.AutoupdateMethod directly the way the method-1 handler does. It then runs the
    ''' update check.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click_1(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        Dim dtSetting = New System.Data.DataTable()
        Dim objDataManager = New DataManager With {
            .conAbsPlus = GlobalVariables.dbConnection.AbsPlus,
            .conMaster = GlobalVariables.dbConnection.Master,
            .conCustom = GlobalVariables.dbConnection.Custom,
            .conLocal = GlobalVariables.dbConnection.Local
        }
        Try

            objDataManager.SaveAppConfiguration(GlobalVariables.dbConnection.AbsPlus, "AutoupdateMethod", "2", "number")

            GlobalVariables.objDatamanager.GetAppConfiguration(GlobalVariables.dbConnection.AbsPlus)

            CheckForUpdate()
        Catch ex As Exception
            Call Logger.Log.Write("AbstractPlus\AbstractPlusMDI.ToolStripMenuItem2_Click_1", ex.Message, True)

            MessageBox.Show(ex.Message, "Auto-update", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new change-log window as an MDI child on each click, so repeated clicks open more
    ''' than one window.
    ''' </summary>
    Private Sub ViewChangeLogMTypeRecordToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewChangeLogMTypeRecordToolStripMenuItem.Click
        Dim frmMtypeChangeLog As MTypeRecordChangeLog

        frmMtypeChangeLog = New MTypeRecordChangeLog
        Try
            frmMtypeChangeLog.MdiParent = Me 'Abstract Plus mdi
            frmMtypeChangeLog.Show()
        Catch ex As Exception
            Call Logger.Log.Write("AbstractPlus\AbstractPlusMDI.ViewChangeLogMTypeRecordToolStripMenuItem_Click", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub ManageMTypeRecordFieldToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ManageMTypeRecordFieldToolStripMenuItem.Click
        Try
            ' Without the admin flag, the admin prompt is shown once, and the command stops if the
            ' flag is still unset.
            If Not g_bAdminPass Then MnuAdmin_Click(sender, e)
            If Not g_bAdminPass Then Exit Sub

            ' Uses the form's default instance and shows it only when it is hidden, so clicking
            ' again does not reopen a visible window.
            If Not MTypeRecordManageField.Visible Then
                MTypeRecordManageField.Show(Me)
            End If
        Catch ex As Exception
            Call Logger.Log.Write("AbstractPlus\AbstractPlusMDI.ManageMTypeRecordFieldToolStripMenuItem_Click", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub ViewExportLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewExportLogToolStripMenuItem.Click
        Try
            ExportLog.Show(Me)
        Catch ex As Exception
            Call Logger.Log.Write("AbstractPlus\AbstractPlusMDI.ViewExportLogToolStripMenuItem_Click", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    Private Sub tsmiWhatsNew_Click(sender As Object, e As EventArgs) Handles tsmiWhatsNew.Click
        Dim curVersion As String = ""
        Dim pdfFile As String = ""

        Try
            curVersion = $"{My.Application.Info.Version.Major}.{My.Application.Info.Version.Minor}.{My.Application.Info.Version.Build}.{My.Application.Info.Version.MinorRevision}"

            pdfFile = "WhatsNew.pdf"

            ' The PDF path is based on Environment.CurrentDirectory, the process's working
            ' directory, so a changed working directory changes where Help\WhatsNew.pdf is looked
            ' for.
            Dim fileName As String = IO.Path.Combine(Environment.CurrentDirectory, "Help", pdfFile)
            With PDFViewer
                .FilePath = fileName
                .WindowTitle = $"What's New {curVersion}"
                .Show(Me)
            End With
        Catch ex As Exception
            Call Logger.Log.Write("AbstractPlus\AbstractPlusMDI.tsmiWhatsNew_Click", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try
    End Sub
#End Region

End Class
