' Handles the main MDI form's toolbar and menu clicks for import and export, the Manage and Audit
' menus, custom reports, options and help. Most handlers first call CheckForOpenAbstractWindow and
' then open another form. Admin or auditor access is checked through the shared g_bAdminPass and
' g_bAuditorPass flags: the login handler runs only when the flag is not yet set, and the flag is
' tested again afterwards. The audit handlers also share g_sAuditType, g_bAudit and g_bCaseFind,
' so a later form reads whatever the last handler stored there. The two code exports share
' ExportCodes and FixedWidth to write fixed-width text files, and every handler logs its
' exceptions through Log.Write.
Imports System.IO
Imports AbstractPlus.Logger, AbstractPlus.BLL

Partial Public Class AbstractPlusMDI
    Inherits System.Windows.Forms.Form

#Region "Import and Export"
    ''' <summary>
    ''' The toolbar button goes through the menu handler, so both paths behave the same; an
    ''' exception is only logged here, not shown to the user.
    ''' </summary>
    Private Sub TsbImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsbImport.Click
        Try
            Call MnuImportAbstracts_Click(sender, e)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.TsbImport_Click", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the import button: the export menu handler does the work, and this handler only logs
    ''' a failure.
    ''' </summary>
    Private Sub TsbExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsbExport.Click
        Try
            Call MnuExtractAbstracts_Click(sender, e)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.TsbExport_Click", ex.Message, True)
        End Try
    End Sub
#End Region

#Region "Manage Menu"

    ''' <summary>
    ''' The admin login runs only if no admin pass is held yet; the flag is tested again because the
    ''' login may be cancelled or fail. Unlike most handlers here, this one does not call
    ''' CheckForOpenAbstractWindow, and it shows the form only when the form is not already visible.
    ''' </summary>
    Private Sub MnuDisplayTypes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDisplayTypes.Click
        Try
            If g_bAdminPass = False Then
                Call MnuAdmin_Click(sender, e)
            End If
            If g_bAdminPass = False Then
                Exit Sub
            End If
            If Not ManageDisplayTypes.Visible Then
                ManageDisplayTypes.Show(Me)
            End If

        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuDisplayTypes_Click", ex.Message, True)
        End Try
    End Sub


    ''' <summary>
    ''' Opens the audit display types form after the admin check; it calls Show even if the form is
    ''' already open.
    ''' </summary>
    Private Sub MnuAuditDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAuditDisplay.Click
        Try
            Call CheckForOpenAbstractWindow()

            If g_bAdminPass = False Then
                Call MnuAdmin_Click(sender, e)
            End If
            If g_bAdminPass = False Then
                Exit Sub
            End If
            ManageAuditDisplayTypes.Show(Me)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuAuditDisplay_Click", ex.Message, True)
        End Try
    End Sub

#End Region

#Region "Case Find and Audit Menu"
    ''' <summary>
    ''' Case finding accepts either an admin or an auditor pass, and it asks for an auditor login
    ''' only when neither pass is held.
    ''' </summary>
    Private Sub MnuCaseFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCaseFind.Click
        Try
            Call CheckForOpenAbstractWindow()

            If (g_bAdminPass = False AndAlso g_bAuditorPass = False) Then
                Call mnuAuditor_Click(sender, e)
            End If

            If g_bAuditorPass = False And g_bAdminPass = False Then
                Exit Sub
            End If

            ' The audit type is stored before the database check, so it stays set even if
            ' ValidateAuditDB fails and no form opens.
            g_sAuditType = My.Resources.AuditTypeCase

            'VALIDATE THAT THE AUDIT DATABASE CAN BE OPENED FOR USE
            If ValidateAuditDB() Then
                'RESET FLAGS AND COUNTERS
                Call ResetFlags_Counters()

                ' These flags are set only after ResetFlags_Counters has run, and only when the
                ' audit database validates.
                g_bCaseFind = True
                g_lDisplayType = 2

                With OpenCaseFinding
                    .MinimizeBox = False
                    .Show(Me)
                End With
            End If
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuCaseFind_Click", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' The audit type must be stored before PerformAudit, because PerformAudit is shared with the
    ''' reabstract handler and does not set the type itself.
    ''' </summary>
    Private Sub mnuRecode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRecode.Click
        Try
            g_sAuditType = My.Resources.AuditTypeRecode
            Call PerformAudit(sender, e)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.mnuRecode_Click", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same route as recode, but with the reabstract audit type.
    ''' </summary>
    Private Sub MnuReabstract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuReabstract.Click
        Try
            g_sAuditType = My.Resources.AuditTypeReabstract
            Call PerformAudit(sender, e)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuReabstract_Click", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Closes any open find form first and then repeats the gate used by case finding; if the gate
    ''' fails, the caller's g_sAuditType stays stored.
    ''' </summary>
    Private Sub PerformAudit(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            OpenFind.Close()
            Call CheckForOpenAbstractWindow()

            If g_bAdminPass = False AndAlso g_bAuditorPass = False Then
                Call mnuAuditor_Click(sender, e)
            End If

            If g_bAuditorPass = False And g_bAdminPass = False Then
                Exit Sub
            End If

            'VALIDATE THAT THE AUDIT DATABASE CAN BE OPENED FOR USE
            If ValidateAuditDB() Then
                'RESET FLAGS AND COUNTERS
                Call ResetFlags_Counters()
                ' Audit mode is switched on, and copying an abstract is turned off in both the
                ' menu and the toolbar so neither path stays usable.
                g_bAudit = True
                'DISABLE COPY ABSTRACT
                MnuCopyAbstract.Enabled = False
                TsbCopy.Enabled = False

                OpenFind.Show(Me)
            End If
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.PerformAudit", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' The proxy is built from the other three connections before any check runs. The close, the
    ''' compression and the prompts happen only when the audit connection is open. When it is not
    ''' open, the handler skips straight to resetting the audit values and flags and reports
    ''' completion.
    ''' </summary>
    Public Sub MnuCloseAuditDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCloseAuditDB.Click
        Try
            Dim DBProxy As BLL.DBProxy = New BLL.DBProxy(dbConnection.AbsPlus, dbConnection.Custom, dbConnection.Master)

            ' The busy state shown here is undone by the Finally block on every exit. Example: the
            ' user cancels the auditor login, Exit Sub runs, and Finally clears the "closing"
            ' status text, hides the progress bar and restores the cursor, without resetting the
            ' audit values.
            Me.Cursor = Cursors.WaitCursor
            tsStatus.Text = My.Resources.StatusLabelClosingAudit
            ProgressBar.Style = ProgressBarStyle.Marquee
            ProgressBar.Visible = True
            If dbConnection.Audit.State = ConnectionState.Open Then
                Call CheckForOpenAbstractWindow()

                If g_bAdminPass = False AndAlso g_bAuditorPass = False Then
                    Call mnuAuditor_Click(sender, e)
                End If

                If g_bAuditorPass = False And g_bAdminPass = False Then
                    Exit Sub
                End If

                ' Dir returns an empty string when no file named g_strAuditDBNameFull exists in
                ' AuditDatabasePath. In that case the user is told and the handler exits with the
                ' connection still open.
                If String.IsNullOrEmpty(Dir(String.Format("{0}\{1}", objAppConfig.AuditDatabasePath, g_strAuditDBNameFull), FileAttribute.Normal)) Then
                    MessageBox.Show(My.Resources.BackupAuditDBError, My.Resources.BackupAuditDBErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' The state is checked again because the login and file check have run since the
                ' first test. The connection is closed before CompressDatabases receives it along
                ' with the password.
                If dbConnection.Audit.State = ConnectionState.Open Then
                    dbConnection.Audit.Close()
                End If
                DBProxy.CompressDatabases(g_strPassword, dbConnection.Audit)
            End If

            ' Reached only after a successful close or when the connection was not open; both the
            ' audit and case-find modes are switched off.
            Call ResetAuditValues()
            g_bAudit = False
            g_bCaseFind = False
            ' The Finally block blanks the status only while it still reads "closing", so this
            ' completion text survives.
            tsStatus.Text = My.Resources.StatusLabelCloseAuditComplete
            ProgressBar.Style = ProgressBarStyle.Continuous
            ProgressBar.Visible = False
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' An error is both logged and shown; the Finally block then resets the status,
            ' progress bar and cursor.
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuCloseAuditDB_Click", ex.Message, True)
            MessageBox.Show(ex.Message, "Audit", MessageBoxButtons.OK)
        Finally
            If tsStatus.Text = My.Resources.StatusLabelClosingAudit Then
                tsStatus.Text = String.Empty
            End If
            ProgressBar.Style = ProgressBarStyle.Continuous
            ProgressBar.Visible = False
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Preferences require the admin pass, with the same login prompt and re-check as the other
    ''' admin handlers.
    ''' </summary>
    Private Sub MnuPreferences_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPreferences.Click
        Try
            Call CheckForOpenAbstractWindow()

            If g_bAdminPass = False Then
                Call MnuAdmin_Click(sender, e)
            End If
            If g_bAdminPass = False Then
                Exit Sub
            End If
            ApplicationProperties.Show(Me)

        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuPreferences_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub MnuBackupDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBackupDB.Click
        Try
            ' The confirmation flag is cleared before the backup form opens. There is no password
            ' gate on backups.
            g_ConfirmBackup = False
            Call CheckForOpenAbstractWindow()
            BackupDB.Show(Me)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuBackupDB_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub MnuChallenge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuChallenge.Click
        Try
            Call CheckForOpenAbstractWindow()

            With SecurityQuestions
                ' bUpdate is set before Show, so the form sees it when it opens.
                .bUpdate = True
                .Show(Me)
            End With
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuChallenge_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub MnuImportHospitalCodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuImportHospitalCodes.Click
        Try
            Call CheckForOpenAbstractWindow()
            ' No password gate; the form only waits for the open-abstract check.
            ImportHospCode.Show(Me)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuImportHospitalCodes_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub MnuImportDoctorCodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuImportDoctorCodes.Click
        Try
            Call CheckForOpenAbstractWindow()
            ' No password gate here either.
            ImportDQSCodes.Show(Me)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuImportDoctorCodes_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub MnuEditHospitalCodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEditHospitalCodes.Click
        Try
            Call CheckForOpenAbstractWindow()
            ' No password gate here either.
            EditHospCodes.Show(Me)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuEditHospitalCodes_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub MnuEditDoctorCodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEditDoctorCodes.Click
        Try
            Call CheckForOpenAbstractWindow()
            ' Show is modeless and returns at once, so bSetUp is True only for code that runs
            ' during the Show call itself, such as the form's Load event on its first showing.
            EditDocCodes.bSetUp = True
            EditDocCodes.Show(Me)
            EditDocCodes.bSetUp = False
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuEditDoctorCodes_Click", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the hospital codes to the file the user picks, one record a line in the layout that
    ''' Import Hospital Codes reads (with the NPI code: 113 columns and CR LF).
    ''' </summary>
    Private Sub ExportHospitalCodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportHospitalCodes.Click
        ' A single Hospitals instance supplies the column layout for every row. The record length
        ' is the NPI field's start plus its length, so the NPI field ends the record.
        Dim objHosp As New Entities.Hospitals
        ' ReadHospitalRecords: code, name, contact, phone, NPI code.
        ExportCodes("ExportHospitalCodes_Click", AddressOf objDBManager.ReadHospitalRecords,
                    Function(dr As DataRow)
                        ' Values are taken by column position in the order given above, so the
                        ' query's column order must match.
                        With objHosp
                            Return FixedWidth(.EE_NPICodeColStart + .EE_NPICodeColLength,
                                              {dr(0), .EE_CodeColStart, .EE_CodeColLength}, {dr(1), .EE_NameColStart, .EE_NameColLength},
                                              {dr(2), .EE_ContactColStart, .EE_ContactColLength}, {dr(3), .EE_PhoneColStart, .EE_PhoneColLength},
                                              {dr(4), .EE_NPICodeColStart, .EE_NPICodeColLength})
                        End With
                    End Function)
    End Sub

    ''' <summary>
    ''' Writes the doctor codes (the DoctorQuery table Edit Doctor Codes shows) to the file the
    ''' user picks, one record a line in the layout that Import Doctor Codes reads (with the NPI
    ''' code: 294 columns and CR LF); the suppress-letter flag as Y or N.
    ''' </summary>
    Private Sub ExportDoctorCodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportDoctorCodes.Click
        ' The Doctors instance supplies the column starts and lengths, and the record again ends
        ' where the NPI field ends.
        Dim objDoc As New Entities.Doctors
        ExportCodes("ExportDoctorCodes_Click", AddressOf objDBManager.ReadDoctorsRecords,
                    Function(dr As DataRow)
                        ' Columns are read by name here, so a renamed column in ReadDoctorsRecords
                        ' raises an error that ExportCodes logs and shows.
                        With objDoc
                            Return FixedWidth(.EE_NPICodeColStart + .EE_NPICodeColLength,
                                              {dr("DOCID"), .EE_DocIDColStart, .EE_DocIDColLength}, {dr("ADDRESS1"), .EE_Addr1ColStart, .EE_Addr1ColLength},
                                              {dr("ADDRESS2"), .EE_Addr2ColStart, .EE_Addr2ColLength}, {dr("CITY"), .EE_CityColStart, .EE_CityColLength},
                                              {dr("STATE"), .EE_StateColStart, .EE_StateColLength}, {dr("ZIPCODE"), .EE_ZipColStart, .EE_ZipColLength},
                                              {dr("PHONE"), .EE_PhoneColStart, .EE_PhoneColLength}, {dr("LASTNAME"), .EE_LastNameColStart, .EE_LastNameColLength},
                                              {dr("FIRSTNAME"), .EE_FirstNameColStart, .EE_FirstNameColLength}, {dr("ADDRESSNAME"), .EE_AddrNameColStart, .EE_AddrNameColLength},
                                              {dr("SPECIALTY"), .EE_SpecialtyColStart, .EE_SpecialtyColLength}, {dr("PRACTICE"), .EE_PracticeColStart, .EE_PracticeColLength},
                                              {dr("PATHLOC"), .EE_PathLocColStart, .EE_PathLocColLength}, {If(CBool(dr("SUPRESSLET")), "Y", "N"), .EE_SurpressLetColStart, .EE_SurpressLetColLength},
                                              {dr("NPICode"), .EE_NPICodeColStart, .EE_NPICodeColLength})
                        End With
                    End Function)
    End Sub

    ''' <summary>
    ''' The code exports' common part: the file the user picks gets one record a line (CR LF),
    ''' read after the pick; an error is logged under the menu handler's name and shown.
    ''' </summary>
    Private Sub ExportCodes(ByVal sHandler As String, ByVal ReadRecords As Func(Of DataTable), ByVal Record As Func(Of DataRow, String))
        ' ReadRecords and Record are passed in by the two export handlers; sHandler only names the
        ' handler in the log text.
        Try
            Call CheckForOpenAbstractWindow()
            ' The dialog opens in the configured export folder, and the filter comes from the
            ' resources.
            Using dlgSave As New SaveFileDialog With {.InitialDirectory = objAppConfig.ExportPath, .Filter = My.Resources.TextFilter}
                ' A cancelled dialog returns before any records are read, and no file is created.
                If dlgSave.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
                Using writer As New StreamWriter(dlgSave.FileName)
                    ' The records are read only once, after the pick; an empty table produces an
                    ' empty file.
                    For Each dr As DataRow In ReadRecords().Rows
                        ' Every record, including the last, ends with CR LF. If a row fails part
                        ' way, the lines already written stay in the file when the writer is
                        ' disposed.
                        writer.Write(Record(dr) & vbCrLf)
                    Next
                End Using
            End Using
        Catch ex As Exception
            ' The handler name passed in makes the log entry read as if it came from that menu
            ' handler.
            Call Log.Write("Problem occurred in AbstractPlusMDI." & sHandler, ex.Message, True)
            MessageBox.Show(ex.Message, My.Resources.ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A fixed-width record of the given length: each field is {value, start, length}, the value
    ''' cut to the length and the rest of the record blank.
    ''' </summary>
    Private Shared Function FixedWidth(ByVal iLength As Integer, ParamArray fields()() As Object) As String
        ' The record starts as iLength spaces, so any column no field covers stays blank.
        Dim record() As Char = Space(iLength)
        For Each field As Object() In fields
            ' Formatting through "{0}" turns Nothing or DBNull into an empty string, so a missing
            ' value leaves its columns blank instead of throwing.
            Dim sValue As String = String.Format("{0}", field(0))
            ' A value longer than its field is cut from the right. Example: "ABCDEFG" with length
            ' 4 becomes "ABCD".
            sValue = sValue.Substring(0, Math.Min(sValue.Length, CInt(field(2))))
            ' Start is a zero-based index into the record. Example: with iLength 10 and field
            ' {"ABCDEFG", 2, 4}, the record is two spaces, "ABCD", then four spaces. A start plus
            ' length past iLength makes CopyTo throw.
            sValue.CopyTo(0, record, CInt(field(1)), sValue.Length)
        Next
        Return New String(record)
    End Function

    ''' <summary>
    ''' Admin or auditor access is enough. The audit type is set to reabstract just before the
    ''' export form opens, so that form reads this type.
    ''' </summary>
    Private Sub MnuExportReAbstract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuExportReAbstract.Click
        Try
            Call CheckForOpenAbstractWindow()

            If (g_bAdminPass = False AndAlso g_bAuditorPass = False) Then
                Call mnuAuditor_Click(sender, e)
            End If
            If g_bAuditorPass = False And g_bAdminPass = False Then
                Exit Sub
            End If
            g_sAuditType = My.Resources.AuditTypeReabstract
            ExportAudit.Show(Me)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuExportReAbstract_Click", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the reabstract export, but with the recode audit type stored for the export form.
    ''' </summary>
    Private Sub mnuExportRecodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportRecodes.Click
        Try
            Call CheckForOpenAbstractWindow()

            If (g_bAdminPass = False AndAlso g_bAuditorPass = False) Then
                Call mnuAuditor_Click(sender, e)
            End If
            If g_bAuditorPass = False And g_bAdminPass = False Then
                Exit Sub
            End If
            g_sAuditType = My.Resources.AuditTypeRecode
            ExportAudit.Show(Me)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.mnuExportRecodes_Click", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Discrepancy code management requires the admin pass, not the auditor pass.
    ''' </summary>
    Private Sub MnuManageDiscrepancyCodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuManageDiscrepancyCodes.Click
        Try
            Call CheckForOpenAbstractWindow()

            If g_bAdminPass = False Then
                Call MnuAdmin_Click(sender, e)
            End If
            If g_bAdminPass = False Then
                Exit Sub
            End If
            AuditTableManagement.Show(Me)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuManageDiscrepancyCodes_Click", ex.Message, True)
        End Try
    End Sub

#End Region

#Region "SCIRTReportWizard/Custom Report"
    Private Sub MnuReportWizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuReportWizard.Click

        Try
            Call CheckForOpenAbstractWindow()
            ' ShowDialog blocks until the wizard closes; Close then runs on the same instance
            ' afterwards.
            With ReportWizardSelection
                .ShowDialog(Me)
                .Close()
            End With
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuReportWizard_Click", ex.Message, True)
            MessageBox.Show(ex.Message, "Report Wizard", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub MnuViewCustomReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuViewCustomReports.Click
        Dim strReportFile As String
        Dim strReportSafeFile As String
        ' The report object is created before the dialog, so it exists even when the user cancels.
        Dim objReport As New Stimulsoft.Report.StiReport
        Try
            Call CheckForOpenAbstractWindow()

            'SET OpenFile Properties
            With OpenFileDialog
                ' Initialize the dialog's filename value.
                .FileName = String.Empty
                ' We don't allow multiple file selections.
                .Multiselect = False
                ' Custom reports are looked for in the Custom subfolder of the report template
                ' path.
                .InitialDirectory = String.Format("{0}\Custom", objAppConfig.ReportTempaltePath)
                .Filter = My.Resources.ReportFilter
                .Title = My.Resources.RunCustomReport

                ' This flag selects the Read Only check box.
                .ReadOnlyChecked = True

                ' This flag ensures that the new Explorer-style interface is used.
                .AutoUpgradeEnabled = True

                ' This property indicates whether the file name has to exist for the Open
                ' command button procedure to be executed. The default value is True.
                .CheckFileExists = True

                ' This property indicates whether the path has to exist for the Open
                ' command button procedure to be executed. The default value is True.
                .CheckPathExists = True

                ' This property controls whether the Help button is displayed in the dialog.
                ' ShowHelp property returns or sets a value that specifies whether 
                ' a Help button appears in the common dialog box.
                ' When this value is set to True, the Help button appears in the dialog box.
                ' When the user clicks Help, the HelpRequest event is fired. To respond to 
                ' this event, you must provide an event handler.
                .ShowHelp = True

                ' This flag hides the Read-Only checkbox.
                .ShowReadOnly = False
                .SupportMultiDottedExtensions = False
                ' This value specifies that the dialog should validate filenames.
                .ValidateNames = True
            End With

            ' The dialog is shown without an owner, unlike the forms opened through Show(Me).
            Dim dlgResult As System.Windows.Forms.DialogResult = OpenFileDialog.ShowDialog()

            If dlgResult = Windows.Forms.DialogResult.OK Then
                With OpenFileDialog
                    strReportFile = .FileName
                    strReportSafeFile = .SafeFileName

                    ' The test looks at the full path, so "_Audit" anywhere in the folder or file
                    ' name sends the report down the audit route. The match is case-sensitive.
                    If strReportFile.IndexOf("_Audit") >= 0 Then
                        ' Audit reports need an admin or auditor pass; ordinary custom reports
                        ' below need neither.
                        If (g_bAdminPass = False AndAlso g_bAuditorPass = False) Then
                            Call mnuAuditor_Click(sender, e)
                        End If

                        If g_bAuditorPass = False And g_bAdminPass = False Then
                            Exit Sub
                        End If
                        With RunCustomAuditReport
                            ' The audit report form receives both the full path and the bare file
                            ' name.
                            .sFilename = strReportFile
                            .sFilename2 = strReportSafeFile
                            .ShowDialog(Me)
                        End With
                    Else
                        ' Other reports are loaded into the report object and connected to the
                        ' current database before the viewer shows them modelessly.
                        objReport.Load(strReportFile)
                        Call ConnectCurrentDBforCustomReport(objReport)

                        With ReportViewer
                            .ReportFile = objReport
                            .Show(Me)
                        End With
                    End If
                End With
            Else
                ' The user hit the Cancel button.
            End If
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuViewCustomReports_Click", ex.Message, True)
            MessageBox.Show(ex.Message, "Custom Report", MessageBoxButtons.OK)
        End Try
    End Sub
#End Region

#Region "Options Menu"
    Private Sub MnuShowEDITErrors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuShowEDITErrors.Click
        Try
            ' The global flag and the objApp setting are both set from the menu's check state, so
            ' the two stay in step.
            g_bShowEDITErrors = (MnuShowEDITErrors.CheckState = CheckState.Checked)
            objApp.ShowEDITErrors = g_bShowEDITErrors
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuShowEDITErrors_Click", ex.Message, True)
            MessageBox.Show(ex.Message, "Show EDIT Errors", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub MnuShowMessages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuShowMessages.Click
        Try
            ' The same sync as for EDIT errors, done with an If instead of a direct comparison.
            If MnuShowMessages.CheckState = CheckState.Checked Then
                g_bShowFieldMsg = True
            Else
                g_bShowFieldMsg = False
            End If
            objApp.ShowFieldMsg = g_bShowFieldMsg

        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuShowMessages_Click", ex.Message, True)
            MessageBox.Show(ex.Message, "Show Message", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub MnuChangeLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuChangeLanguage.Click
        Try
            Call CheckForOpenAbstractWindow()
            ' The language choice is made in a modal dialog after the open-abstract check.
            LanguageSelection.ShowDialog(Me)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuChangeLanguage_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub MnuChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuChangePassword.Click
        Try
            ' A password change opens without the open-abstract check and without any pass check.
            ChangePassword.ShowDialog(Me)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuChangePassword_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub MnuManageAuditDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuManageAuditDB.Click
        Try
            Call CheckForOpenAbstractWindow()

            If g_bAdminPass = False Then
                Call MnuAdmin_Click(sender, e)
            End If
            If g_bAdminPass = False Then
                Exit Sub
            End If
            ' Show is modeless and returns at once, so ResetAuditValues runs while the management
            ' form has just opened, before the user does anything in it.
            ManageAuditDatabase.Show(Me)
            Call ResetAuditValues()
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuManageAuditDB_Click", ex.Message, True)
        End Try
    End Sub

#End Region

#Region "Help"
    ''' <summary>
    ''' There is no Handles clause, so this runs only if it is attached to an event in code. It
    ''' opens the contents page of the help file at the help provider's namespace.
    ''' </summary>
    Private Sub MnuUserManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Call Help.ShowHelp(Me, g_Report_HelpProvider.HelpNamespace, HelpNavigator.TableOfContents)
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuUserManual_Click", ex.Message, True)
            MessageBox.Show(ex.Message, "User Manual", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub MnuSampleReportsDemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            With ReportDemoProcess
                ' EnableRaisingEvents lets the process raise its Exited event. Start uses whatever
                ' start settings ReportDemoProcess already holds.
                .EnableRaisingEvents = True
                .Start()
            End With
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuSampleReportsDemo_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub MnuSelectingYourData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            With ReportVideo
                ' The video form reads sDirectory, so it is set before the modal ShowDialog call;
                ' each help handler points it at a different folder.
                .sDirectory = String.Format("{0}\Help\Data Samples\", objAppConfig.ReportTempaltePath)
                .ShowDialog(Me)
            End With
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuSelectingYourData_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub MnuPreviewYourReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            With ReportVideo
                ' Same video form, pointed at the Preview help folder.
                .sDirectory = String.Format("{0}\Help\Preview\", objAppConfig.ReportTempaltePath)
                .ShowDialog(Me)
            End With
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuPreviewYourReport_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub MnuCreatingAReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            With ReportVideo
                ' Same video form, pointed at the ReportCreation help folder.
                .sDirectory = String.Format("{0}\Help\ReportCreation\", objAppConfig.ReportTempaltePath)
                .ShowDialog(Me)
            End With
        Catch ex As Exception
            Call Log.Write("Problem occurred in AbstractPlusMDI.MnuCreatingAReport_Click", ex.Message, True)
        End Try
    End Sub
#End Region

End Class
