' Handles the main MDI window's File, Tools and Reports menu items. Each item either resets shared
' global abstract state and loads the main abstract form, or calls CheckForOpenAbstractWindow and
' then shows a tool or report form owned by this window. Report items fill the shared
' g_ReportsGenerator with a template path, a report name and a SQL string built for the active
' database type, and then call ConfigureReports. The handlers pass state through module-level
' globals such as g_iSelectedAbstract, g_bNew, g_ConfirmBackup and g_ConfirmExit rather than
' through parameters. Every handler logs failures with Logger.Log.Write; some also show a message
' box, and some rethrow.
Imports System.IO
Imports Stimulsoft.Report
Imports System.IO.File
Imports AbstractPlus.EditHelper
Imports AbstractPlus.DataDictionary
Imports AbstractPlus.DuplicateAbstract
Imports AbstractPlus.Common

Partial Public Class AbstractPlusMDI
    Inherits System.Windows.Forms.Form


#Region "       ----- File ------     "

    ''' <summary>
    ''' Resets the counters first, then marks that no stored abstract is selected (0) and that a new
    ''' one is being entered, all before LoadAbstractPlusMain runs. The main form is therefore
    ''' loaded against the new-abstract state rather than the previous selection. On failure the
    ''' error is logged and shown, then rethrown to the event's caller.
    ''' </summary>
    Private Sub MnuNewAbstract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuNewAbstract.Click
        Try
            ResetFlags_Counters()
            g_iSelectedAbstract = 0
            g_bNew = True
            g_lDisplayType = 1
            LoadAbstractPlusMain()
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.MnuNewAbstract_Click ", ex.Message, True)
            MessageBox.Show(ex.Message, "New Abstract")
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Closes the other open child forms before closing the main abstract form. Errors here are
    ''' only logged and no message box is shown.
    ''' </summary>
    Private Sub MnuCloseAbstract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCloseAbstract.Click
        Try
            CloseOpenForms()
            AbstractPlusMain.Close()
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.MnuCloseAbstract_Click ", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' CheckForOpenAbstractWindow runs before the export form is shown, so an exception from it
    ''' stops the form from opening. The form is shown modeless, with this MDI window as its owner.
    ''' </summary>
    Private Sub MnuExtractAbstracts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuExtractAbstracts.Click
        Try
            CheckForOpenAbstractWindow()
            ExportNAACCRFile.Show(Me)
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.MnuExtractAbstracts_Click ", ex.Message, True)
            MessageBox.Show(ex.Message, "Extracting Abstract")
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the extract item: check for an open abstract window, then show
    ''' the import form modeless with this window as owner.
    ''' </summary>
    Private Sub MnuImportAbstracts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuImportAbstracts.Click
        Try
            CheckForOpenAbstractWindow()
            ImportNAACCRFile.Show(Me)
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.MnuImportAbstracts_Click ", ex.Message, True)
            MessageBox.Show(ex.Message, "Importing Abstracts")
        End Try
    End Sub

    ''' <summary>
    ''' Starts the separate database utility program and then exits this application, instead of
    ''' restoring in-process. Nothing happens unless the user answers Yes.
    ''' </summary>
    Private Sub MnuRestore_Click(sender As System.Object, e As System.EventArgs) Handles MnuRestore.Click
        Dim objProcessInfo As New ProcessStartInfo
        ' Declared As Object, so the WaitForInputIdle call below is late-bound.
        Dim objProcess As Object
        Try

            Dim strMsg As String = String.Empty

            strMsg = "Abstract Plus will be closed, and Database Restore Utility program will open" & vbCrLf & vbCrLf &
                                    "Would you like to continue?"

            If MessageBox.Show(strMsg, "Restoring Database", MessageBoxButtons.YesNo) = DialogResult.Yes Then

                ' Both confirmation flags are cleared only after the user answers Yes, just before
                ' Application.Exit. Declining leaves them unchanged.
                g_ConfirmBackup = False
                g_ConfirmExit = False

                Logger.Log.Write("Abstract_Plus_V40\AbstractPlus\AbstractPlusMDI", "Starting AbstractPlus.DatabaseUtility.exe", False)

                ' Environment.CurrentDirectory is the process working directory at this moment, so
                ' the utility is looked for there and not necessarily beside this program's
                ' executable.
                objProcessInfo.FileName = Path.Combine(Environment.CurrentDirectory, "AbstractPlus.DatabaseUtility.exe")
                objProcessInfo.WindowStyle = ProcessWindowStyle.Normal

                objProcess = Process.Start(objProcessInfo)
                ' Blocks until the utility's message loop is idle, so its window is up before this
                ' application shuts down.
                objProcess.WaitForInputIdle()
                Application.Exit()
            End If

        Catch ex As Exception
            Logger.Log.Write("Problem occurred in Auto-upgrade ", ex.Message, True)
            MessageBox.Show(ex.Message, "Applying Auto-upgrade")
        End Try
    End Sub

#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Has no Handles clause, so no menu item runs it. It restores in-process by opening the
    ''' restore form through RestoreDatabase. That happens directly when the Access database folder
    ''' is writable; otherwise it happens only after the user gives credentials in LoginAS and
    ''' impersonation succeeds.
    ''' </summary>
    Private Sub MnuRestore_Click_Old(sender As System.Object, e As System.EventArgs)
#Enable Warning IDE1006 ' Naming Styles
        Dim strErrMsg As String = String.Empty
        Dim strUserName As String = String.Empty
        Try
            g_ConfirmBackup = False
            g_ConfirmExit = False

            ' The current Windows account name is captured up front so the permission message
            ' below can name it.
            strUserName = System.Security.Principal.WindowsIdentity.GetCurrent().Name
            CheckForOpenAbstractWindow()
            If objFileFolder.IsWritableFolder(g_AccessDatabasePath, strErrMsg) Then
                RestoreDatabase()
            Else
                If LoginAS.ShowDialog = DialogResult.OK Then
                    'Do impersonate - if user is accessing through application
                    Dim objImpersonate As New AbstractPlus.Utility.Impersonation(LoginAS.txtDomain.Text.Trim(), LoginAS.txtUserID.Text.Trim(), LoginAS.txtPassword.Text.Trim())
                    ' The domain, user ID and password are trimmed before impersonation. If Enter
                    ' returns False, the restore form is not shown and the user is told which
                    ' account lacks write access to the backup path.
                    If objImpersonate.Enter Then
                        RestoreDatabase()
                    Else
                        MessageBox.Show("Please check User ID and Password " & vbNewLine & vbNewLine & strUserName & " does not have permission to write in the following folder " & vbNewLine & objAppConfig.DataBaseBackupPath,
                                        "Database backup", MessageBoxButtons.OK)
                    End If
                End If
            End If

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.MnuRestore_Click ", ex.Message, True)
            MessageBox.Show(ex.Message, "Restore Database")
        End Try
    End Sub

    ''' <summary>
    ''' Pre-fills the restore form with the configured backup path and the database name before
    ''' showing it modeless. Exceptions are logged and rethrown to the caller, which shows the
    ''' message.
    ''' </summary>
    Private Sub RestoreDatabase()
        Try
            With RestoreAbstracts
                .txtRestoreFile.Text = objAppConfig.DataBaseBackupPath
                .strDBName = "AbsPlus"
                .Show(Me)
            End With
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.RestoreDatabase ", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the admin login form is dismissed, and Close then runs on that same
    ''' default instance. Errors are logged and rethrown without a message box.
    ''' </summary>
    Private Sub MnuAdmin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAdmin.Click
        Try
            With AdminLogIn

                .ShowDialog(Me)
                .Close()
            End With
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.MnuAdmin_Click ", ex.Message, True)
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Works the same way as the admin item but with the auditor login form. Unlike the other
    ''' handlers in this file, it is Public.
    ''' </summary>
    Public Sub mnuAuditor_Click(sender As Object, e As System.EventArgs) Handles MnuAuditor.Click
        Try
            With AuditorLogIn

                .ShowDialog(Me)
                .Close()
            End With
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.mnuAuditor_Click ", ex.Message, True)
            Throw ex
        End Try
    End Sub

#End Region

#Region "       ----- Tools ------     "

    ''' <summary>
    ''' Checks for an open abstract window before showing the delete form. Errors are rethrown
    ''' rather than shown.
    ''' </summary>
    Private Sub MnuDeleteAbstract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDeleteAbstract.Click
        Try
            CheckForOpenAbstractWindow()
            DeleteAbstracts.Show(Me)

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.MnuDeleteAbstract_Click ", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Shows the batch edit-run form after the open-window check. Errors are logged and shown, not
    ''' rethrown.
    ''' </summary>
    Private Sub MnuBatchRecheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBatchRecheck.Click
        Try
            CheckForOpenAbstractWindow()
            RunEdits.Show(Me)
        Catch ex As Exception
            Logger.Log.Write("Problem occurred  in AbstractPlusMDI.MnuBatchRecheck_Click ", ex.Message, True)
            MessageBox.Show(ex.Message, "Batch Completion Recheck")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the doctor query form and decides whether it may return a selection into the abstract
    ''' field that currently has focus. Selecting is allowed only when an abstract is loaded or new,
    ''' and the focused field's lookup table is DoctorQuery.
    ''' </summary>
    Private Sub MnuDoctorQuerySys_Click(sender As System.Object, e As System.EventArgs) Handles MnuDoctorQuerySys.Click
        Dim objControl As Control = Nothing
        Dim blnSearchStatus As Boolean = False
        Dim sLookUpTable As String = String.Empty
        Dim frmQueries As DocQuery
        Try
            frmQueries = DocQuery

            ' When no abstract is selected and none is new, the focused-control search is skipped
            ' and selecting stays disabled.
            If g_iSelectedAbstract > 0 Or g_bNew = True Then
                'Begin:Resolving bug #782 and #ML-012 EIGHT001FT1 and EIGHT002FT1
                For Each objControl In g_pnlMain.Controls

                    If objControl.Focused Then
                        blnSearchStatus = True
                        Exit For
                    End If
                Next

                If Not blnSearchStatus Then
                    For Each objControl In g_pnlAlternate.Controls

                        If objControl.Focused Then
                            blnSearchStatus = True
                            Exit For
                        End If
                    Next
                End If

                If Not blnSearchStatus Then
                    ' When a For Each finishes without Exit For, the loop variable still holds the
                    ' last control of the panel. It is cleared here so that NextControl is not
                    ' later called for a field that lacks focus.
                    objControl = Nothing
                    sLookUpTable = String.Empty
                Else
                    ' Any parenthesised suffix is dropped, along with the one character before the
                    ' parenthesis. For example, "DoctorQuery (x)" has "(" at index 12, so
                    ' Substring(0, 11) gives "DoctorQuery".
                    Dim sLookUpTableInfo As String = GetLookUpTableName(objControl.Tag)
                    If sLookUpTableInfo.IndexOf("(") >= 0 Then
                        sLookUpTable = sLookUpTableInfo.Substring(0, (sLookUpTableInfo.IndexOf("(") - 1))
                    Else
                        sLookUpTable = sLookUpTableInfo
                    End If
                    ' The field label is passed to the query form only when a focused field was
                    ' found.
                    frmQueries.sFieldLabel = GetNAACCRDescription(objControl.Tag)
                End If

                ' Upper-casing both sides makes the table-name comparison case-insensitive.
                If sLookUpTable.ToUpper = "DoctorQuery".ToUpper Then
                    frmQueries.bEnableSelect = True
                Else
                    frmQueries.bEnableSelect = False
                End If
            Else
                frmQueries.bEnableSelect = False
            End If
            frmQueries.ShowDialog(Me)

            ' Runs only after the modal form returns. The focused control's Tag is converted to
            ' Integer and passed to NextControl, so fields reached here carry a numeric Tag.
            If Not objControl Is Nothing And frmQueries.bEnableSelect Then
                NextControl(CType(objControl.Tag, Integer), "")
            End If
            ' Clears only the local reference; the default DocQuery instance it pointed to is
            ' untouched.
            frmQueries = Nothing
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.MnuDoctorQuerySys_Click ", ex.Message, True)
            MessageBox.Show(ex.Message, "Doctor Query System")
        End Try
    End Sub

    ''' <summary>
    ''' EnableRaisingEvents is set before Start so the process object raises its Exited event when
    ''' the program ends. Start uses whatever StartInfo notepadProcess already holds.
    ''' </summary>
    Private Sub MnuNotePad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuNotePad.Click
        Try
            With notepadProcess
                .EnableRaisingEvents = True
                .Start()
            End With

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.MnuNotePad_Click ", ex.Message, True)
            Throw ex
        End Try
    End Sub


#End Region

#Region "       ---- Reports -----    "

    ''' <summary>
    ''' Builds the accession register query in the dialect of the active database and then hands it
    ''' to the shared report generator. The Access branch joins Abstracts_3 to add ClassCase; the
    ''' other branch reads Abstracts alone and does not select that column.
    ''' </summary>
    Private Sub MnuAccessionRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAccessionRegister.Click
        Try
            CheckForOpenAbstractWindow()
            Dim strFormat As String
            With g_ReportsGenerator
                .bDBAudit = False
                ' The report template path is the configured template folder joined to the
                ' resource report name with a backslash. strFullReportName carries the bare name.
                .strReportName = String.Format("{0}\{1}", objAppConfig.ReportTempaltePath, My.Resources.ReportAccession)
                .strFullReportName = My.Resources.ReportAccession
                If objApp.DBType = My.Resources.DBTypeAccess Then
                    ' Switch maps sex codes 1, 2, 3, 4 and 9 to labels and yields Null for any
                    ' other code. Mid splits a nine-character SocSec into 3-2-4 groups, so
                    ' 123456789 becomes 123-45-6789. VitalStatus maps 1 and 0 to Alive and Dead.
                    .strSQL = "SELECT Abstracts_3.ClassCase, abstracts.AbsRefID, AccNumHosp, (abstracts.HistTypeICDO3 + ' / ' + abstracts.BehaviorICDO3) AS HistTypeICDO3, Lateral, MedRecNum, NameX, PSite, RepHosp, SeqNumHosp, " &
                                "Switch(abstracts.Sex = '1','Male',abstracts.Sex='2','Female',abstracts.Sex='3','Other (hermaphrodite)',abstracts.Sex='4','Transsexual',abstracts.Sex='9','Not Stated/Unknown') AS Sex, (Mid(abstracts.SocSec,1,3) + '-' + Mid(abstracts.SocSec,4,2) + '-' + Mid(abstracts.SocSec,6,4)) AS SocSec, " &
                                "Switch(abstracts.VitalStatus = '1', 'Alive',abstracts.VitalStatus = '0','Dead',abstracts.VitalStatus = '','') AS VitalStatus, "
                    ' Each date column's expression comes from
                    ' General.FormatDatesWithinSQLforReports with the dialect's substring function
                    ' name. Commas go between the three expressions, and a trailing space
                    ' separates the last one from FROM.
                    strFormat = General.FormatDatesWithinSQLforReports("BirthDate", "Mid", "")
                    .strSQL = .strSQL & strFormat & ", "
                    strFormat = General.FormatDatesWithinSQLforReports("DxDate", "Mid", "")
                    .strSQL = .strSQL & strFormat & ", "
                    strFormat = General.FormatDatesWithinSQLforReports("DateLastContact", "Mid", "")
                    .strSQL = .strSQL & strFormat & " "

                    ' Rows are ordered by reporting hospital, then accession number, then sequence
                    ' number.
                    .strSQL = .strSQL & "FROM abstracts LEFT JOIN Abstracts_3 ON Abstracts_3.AbsRefID = abstracts.AbsRefID ORDER BY RepHosp, " _
                        & "AccNumHosp, SeqNumHosp"
                Else
                    ' The non-Access branch uses CASE and SubString for the same mappings. A sex
                    ' or vital status value outside the listed codes yields NULL.
                    .strSQL = "SELECT AbsRefID, AccNumHosp, (HistTypeICDO3 + ' / ' + BehaviorICDO3) AS HistTypeICDO3, Lateral, MedRecNum, NameX, PSite, RepHosp, SeqNumHosp, " &
                        "CASE Sex WHEN '1' THEN 'Male' WHEN '2' THEN 'Female' WHEN '3' THEN 'Other (Hermaphrodite)' WHEN '4' THEN 'Transsexual' WHEN '9' THEN 'Not Stated/Unknown' END AS Sex, " &
                                "(SubString(SocSec,1,3) + '-' + SubString(SocSec,4,2) + '-' + SubString(SocSec,6,4)) as SocSec, " &
                                "CASE VitalStatus WHEN '1' THEN 'Alive' WHEN  '0' THEN 'Dead' WHEN  '' THEN ''END AS VitalStatus, "
                    strFormat = General.FormatDatesWithinSQLforReports("BirthDate", "SubString", "")
                    .strSQL = .strSQL & strFormat & ", "
                    strFormat = General.FormatDatesWithinSQLforReports("DxDate", "SubString", "")
                    .strSQL = .strSQL & strFormat & ", "
                    strFormat = General.FormatDatesWithinSQLforReports("DateLastContact", "SubString", "")
                    .strSQL = .strSQL & strFormat & " "

                    .strSQL = .strSQL & "FROM Abstracts ORDER BY RepHosp, " _
                        & "AccNumHosp, SeqNumHosp"
                End If
                ' Runs only after bDBAudit, the report names and strSQL have all been set on the
                ' shared generator.
                .ConfigureReports()
            End With

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.MnuAccessionRegister_Click ", ex.Message, True)
            MessageBox.Show(ex.Message, "Accession Register Report")
        End Try
    End Sub

    ''' <summary>
    ''' Selects the same columns as the accession register's non-join query in both dialects, but
    ''' orders by NameX to give a patient index.
    ''' </summary>
    Private Sub MnuPatientIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPatientIndex.Click
        Try
            CheckForOpenAbstractWindow()
            Dim strFormat As String
            With g_ReportsGenerator
                .bDBAudit = False
                .strReportName = String.Format("{0}\{1}", objAppConfig.ReportTempaltePath, My.Resources.ReportPatient)
                .strFullReportName = My.Resources.ReportPatient
                If objApp.DBType = My.Resources.DBTypeAccess Then
                    .strSQL = "SELECT AbsRefID, AccNumHosp, (HistTypeICDO3 + ' / ' + BehaviorICDO3) AS HistTypeICDO3, Lateral, MedRecNum, NameX, PSite, RepHosp, SeqNumHosp, " &
                                "Switch(Sex = '1','Male',Sex='2','Female',Sex='3','Other (hermaphrodite)',Sex='4','Transsexual',Sex='9','Not Stated/Unknown') AS Sex, (Mid(SocSec,1,3) + '-' + Mid(SocSec,4,2) + '-' + Mid(SocSec,6,4)) as SocSec, " &
                                "Switch(VitalStatus = '1', 'Alive',VitalStatus = '0','Dead',VitalStatus = '','') AS VitalStatus, "
                    strFormat = General.FormatDatesWithinSQLforReports("BirthDate", "Mid", "")
                    .strSQL = .strSQL & strFormat & ", "
                    strFormat = General.FormatDatesWithinSQLforReports("DxDate", "Mid", "")
                    .strSQL = .strSQL & strFormat & ", "
                    strFormat = General.FormatDatesWithinSQLforReports("DateLastContact", "Mid", "")
                    .strSQL = .strSQL & strFormat & " "

                    ' The leading space of " FROM" follows the trailing space added above, which
                    ' gives a harmless double space.
                    .strSQL = .strSQL & " FROM Abstracts ORDER BY Namex"

                Else
                    .strSQL = "SELECT AbsRefID, AccNumHosp, (HistTypeICDO3 + ' / ' + BehaviorICDO3) AS HistTypeICDO3, Lateral, MedRecNum, NameX, PSite, RepHosp, SeqNumHosp, " _
                        & "CASE Sex WHEN '1' THEN 'Male' WHEN '2' THEN 'Female' WHEN '3' THEN 'Other (Hermaphrodite)' WHEN '4' THEN 'Transsexual' WHEN '9' THEN 'Not Stated/Unknown' END AS Sex, " _
                        & "(SubString(SocSec,1,3) + '-' + SubString(SocSec,4,2) + '-' + SubString(SocSec,6,4)) as SocSec, " _
                        & "CASE VitalStatus WHEN '1' THEN 'Alive' WHEN  '0' THEN 'Dead' WHEN  '' THEN ''END AS VitalStatus, "
                    strFormat = General.FormatDatesWithinSQLforReports("BirthDate", "SubString", "")
                    .strSQL = .strSQL & strFormat & ", "
                    strFormat = General.FormatDatesWithinSQLforReports("DxDate", "SubString", "")
                    .strSQL = .strSQL & strFormat & ", "
                    strFormat = General.FormatDatesWithinSQLforReports("DateLastContact", "SubString", "")
                    .strSQL = .strSQL & strFormat & " "

                    .strSQL = .strSQL & " FROM Abstracts ORDER BY Namex"
                End If

                ' As with the accession register, ConfigureReports is called only after every
                ' generator property for this report has been set.
                .ConfigureReports()

            End With

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.MnuPatientIndex_Click ", ex.Message, True)
            MessageBox.Show(ex.Message, "Patient Index Report")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the selected-cases report form modeless after the open-window check.
    ''' </summary>
    Private Sub MnuSelectedCases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSelectedCases.Click
        Try
            CheckForOpenAbstractWindow()
            SelectedCasesReport.Show(Me)
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.MnuSelectedCases_Click ", ex.Message, True)
            MessageBox.Show(ex.Message, "Selected Cases Report")
        End Try
    End Sub
    ''' <summary>
    ''' The same CompletionReport form serves this item and the Completion Status item. Only the Tag
    ''' and Text set here before Show differ between them.
    ''' </summary>
    Private Sub MnuStatusReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuStatusReport.Click
        Try
            CheckForOpenAbstractWindow()
            With CompletionReport
                .Tag = My.Resources.SummaryStatusReportLabel
                .Text = My.Resources.SummaryStatusReportTitle
                .Show(Me)
            End With

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMDI.MnuStatusReport_Click ", ex.Message, True)
            MessageBox.Show(ex.Message, "Status Count Report")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the monthly label and title on the shared CompletionReport form, where the status count
    ''' item uses the summary ones.
    ''' </summary>
    Private Sub MnuCompletionStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCompletionStatus.Click
        Try
            CheckForOpenAbstractWindow()
            With CompletionReport
                .Tag = My.Resources.MonthlyStatusReportLabel
                .Text = My.Resources.MonthlyStatusReportTitle
                .Show(Me)
            End With


        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.MnuCompletionStatus_Click ", ex.Message, True)
            MessageBox.Show(ex.Message, "Completion Status Report")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Resets the counters and restores the find form to Normal in case it was minimised, then
    ''' shows it. Unlike most items it skips CheckForOpenAbstractWindow, and errors are only logged.
    ''' </summary>
    Private Sub MnuOpenAbstract_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuOpenAbstract.Click
        Try
            ResetFlags_Counters()
            With OpenFind
                .WindowState = FormWindowState.Normal
                .Show(Me)
            End With
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.MnuOpenAbstract_click", ex.Message, True)
        End Try
    End Sub


End Class
