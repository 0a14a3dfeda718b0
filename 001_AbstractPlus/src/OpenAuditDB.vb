''' <summary>
''' Lists the audit databases in the configured audit folder whose file names match the current
''' audit type, and opens the one the user picks. Load builds a file pattern from g_sAuditType and
''' fills the combo, with bSetup set so the selection handler leaves the globals alone. Open stores
''' the chosen name and the CCR choice in globals, and asks objDatamanager to connect with
''' g_AuditConnString. It then enables or disables the MDI parent's menu groups according to markers
''' in the name, and keeps the parent's cursor and progress bar in step throughout. Closing the form
''' refreshes the MDI parent, disposes the form and returns focus to the parent.
''' </summary>
Public Class OpenAuditDB

    Private Sub OpenAuditDB_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes the form after it closes, then moves focus back to the MDI parent.
        Me.Dispose()

        AbstractPlusMDI.Focus()
    End Sub
    Private Sub OpenAuditDB_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close. The Close button also calls RefreshMDI before Close, so that path
        ' refreshes twice.
        RefreshMDI()
    End Sub
    Private Sub OpenAuditDB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Starts at the compact size. Only the recode case below makes the form 235 high and shows
        ' grpRecode.
        Me.Height = 150
        Me.Width = 440
        grpRecode.Visible = False
        bSetup = True
        Dim strAuditType As String

        strAuditType = g_sAuditType

        Select Case strAuditType
            ' An empty audit type lists every .mdb file, with no suffix filter.
            Case Is = String.Empty
                strAuditType = "*.mdb"
            Case Is = My.Resources.AuditTypeCase
                strAuditType = "*_CASEFIND.mdb"
            Case Is = My.Resources.AuditTypeReabstract
                strAuditType = "*_REABSTRACT*.mdb"
            ' Any audit type other than empty, case or reabstract falls here. Checking rbFacility
            ' raises its handler and hides the CCR fields, provided it was not already checked.
            Case Else
                '   This a facility or registry audit
                strAuditType = "*_RECODE*.mdb"
                Me.Height = 235
                Me.Width = 440
                rbFacility.Checked = True
                grpRecode.Visible = True
        End Select

        cboFileName.Items.Clear()

        Dim fi As IO.FileInfo
        ' GetFiles applies the wildcard pattern chosen above inside the configured audit folder.
        Dim di As New IO.DirectoryInfo(objAppConfig.AuditDatabasePath & "\")
        Dim diar1 As IO.FileInfo() = di.GetFiles(strAuditType)
        Dim strFileName As String
        Dim iPosition As Integer

        For Each fi In diar1
            ' The name shown is the text before the first ".mdb" in any case, e.g. "Site_RECODE2.mdb" lists as
            ' "Site_RECODE2". A name starting with ".mdb" gives 0 and is skipped. Names containing
            ' "Temp" (case-sensitive) are never listed.
            iPosition = fi.Name.IndexOf(".mdb", 0, StringComparison.OrdinalIgnoreCase)
            If iPosition > 0 Then
                strFileName = fi.Name.Substring(0, iPosition)
                If strFileName.IndexOf("Temp") < 0 Then cboFileName.Items.Add(strFileName)
            End If
        Next fi

        ' bSetup is cleared only after the list is filled, so later selections update the globals
        ' through the combo's handler.
        cboFileName.Focus()
        bSetup = False
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        RefreshMDI()
        Me.Close()
    End Sub
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Try
            With AbstractPlusMDI
                .Cursor = Cursors.WaitCursor
                .ProgressBar.Value = 0
                .ProgressBar.Visible = True
                .ProgressBar.Style = ProgressBarStyle.Marquee
                .tsStatus.Text = My.Resources.StatusLabelOpenDB

                ' Any open audit connection is closed before the selection is checked. If the user
                ' then cancels for lack of a selection, no audit database is left open.
                If dbConnection.Audit.State = ConnectionState.Open Then
                    'Close old database connection
                    dbConnection.Audit.Close()
                    .lblAuditDBName.Visible = False
                End If

                ' SelectedIndex -1 means nothing is chosen. The progress display is reset and the
                ' form stays open so the user can pick a file.
                If cboFileName.SelectedIndex = -1 Then
                    MessageBox.Show(My.Resources.OpenAuditDBMsg, My.Resources.OpenAuditDBTitle, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    .ProgressBar.Visible = False
                    .ProgressBar.Style = ProgressBarStyle.Continuous
                    .Cursor = Cursors.Default
                    Exit Sub
                End If

                g_strAuditDBName = cboFileName.SelectedItem.ToString
                g_strAuditDBNameFull = g_strAuditDBName & ".mdb"
                ' The CCR flag and name are read even when grpRecode is hidden, and rbCCR is then
                ' normally unchecked, giving False.
                g_bCCRAudit = rbCCR.Checked
                g_strCCRName = txtCCR.Text.Trim

                objDatamanager.OpenDatabaseConnection(g_AuditConnString)

                'Enable menu options
                If g_strAuditDBName.IndexOf("_CASEFIND", 0) >= 0 Then
                    .MnuCaseFind.Enabled = True
                    .MnuCaseFindReport.Enabled = True
                    .MnuExportCases.Enabled = True
                Else
                    .MnuCaseFind.Enabled = False
                    .MnuCaseFindReport.Enabled = False
                    .MnuExportCases.Enabled = False
                End If
                If g_strAuditDBName.IndexOf("_RECODE", 0) >= 0 Then
                    .mnuRecode.Enabled = True
                    .MnuRecodingReport.Enabled = True
                    .mnuExportRecodes.Enabled = True
                Else
                    .mnuRecode.Enabled = False
                    .MnuRecodingReport.Enabled = False
                    .mnuExportRecodes.Enabled = False
                End If
                If g_strAuditDBName.IndexOf("_REABSTRACT", 0) >= 0 Then
                    .MnuReabstract.Enabled = True
                    .MnuReabstractReport.Enabled = True
                    .MnuExportReAbstract.Enabled = True
                Else
                    .MnuReabstract.Enabled = False
                    .MnuReabstractReport.Enabled = False
                    .MnuExportReAbstract.Enabled = False
                End If

                .tsStatus.Text = My.Resources.StatusLabelOpenDBDone
                .ProgressBar.Visible = False

                .ProgressBar.Style = ProgressBarStyle.Continuous
                .Cursor = Cursors.Default
            End With

            ' The form closes only on success. After an exception it stays open so the user can
            ' try another file.
            Me.Close()

        Catch ex As Exception
            ' Every failure in this block is reported with the exception's own message.
            MessageBox.Show(ex.Message, My.Resources.OpenDBExceptionTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Logger.Log.Write("Error in OpenAuditDB.btnOpen " & g_strAuditDBName & ex.Message, True, False)
            ' Unlike the success path, the status text is cleared here instead of showing the done
            ' message.
            AbstractPlusMDI.tsStatus.Text = String.Empty
            AbstractPlusMDI.ProgressBar.Visible = False
            AbstractPlusMDI.ProgressBar.Style = ProgressBarStyle.Continuous
            AbstractPlusMDI.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "113")
    End Sub

    ''' <summary>
    ''' Stays True while Load fills the combo, so those selection events do not overwrite the audit
    ''' name globals.
    ''' </summary>
    Private bSetup As Boolean
    Private Sub cboFileName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFileName.SelectedIndexChanged
        If bSetup = False Then
            ' Keeps the audit name globals in step with the combo even before Open is pressed.
            g_strAuditDBName = cboFileName.SelectedItem.ToString
            g_strAuditDBNameFull = g_strAuditDBName & ".mdb"
        End If
    End Sub
    Private Sub rbCCR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCCR.CheckedChanged
        ' Runs on any change to rbCCR, whether it was checked or unchecked, and always shows the
        ' CCR label and text box.
        lblCCR.Visible = True
        txtCCR.Visible = True
    End Sub

    Private Sub rbFacility_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFacility.CheckedChanged
        ' Runs on any change to rbFacility, whether it was checked or unchecked, and always hides
        ' the CCR label and text box.
        lblCCR.Visible = False
        txtCCR.Visible = False
    End Sub

    Private m_strBackUpFileName As String

End Class
