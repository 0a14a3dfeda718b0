' Edits the list of labels held in one audit discrepancy lookup table, which is picked from a
' combo box and shown in a grid. The bSetup flag mutes the grid's change events while code reloads
' the grid, so only user edits set bchanges and enable Save. Switching tables or closing the form
' asks whether to save pending edits first. Saving deletes the whole table and rewrites it from
' the grid's non-blank labels. For the CaseSource table, saving also copies the master table into
' each audit database in use, one at a time, over the shared audit connection.
Imports AbstractPlus.Utility

Public Class AuditTableManagement
#Region "Private Variables"
    ''' <summary>
    ''' True while code fills the combo or grid, so the change events that this raises are not
    ''' counted as user edits.
    ''' </summary>
    Private bSetup As Boolean
    ''' <summary>
    ''' Set by any user edit in the grid or by Add and Delete; cleared after a successful save or
    ''' when the user declines to save.
    ''' </summary>
    Private bchanges As Boolean
    ''' <summary>
    ''' Table whose values the grid shows; it is empty when no table is selected, and Save then
    ''' leaves the database untouched.
    ''' </summary>
    Private sTableName As String
#End Region

#Region "Form Functions"
    ''' <summary>
    ''' FormClosing has already restored the MDI menu and toolbar, so this handler only releases the
    ''' form and returns focus to the parent.
    ''' </summary>
    Private Sub AuditTableManagement_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()

        My.Forms.AbstractPlusMDI.Focus()
    End Sub

    Private Sub AuditTableManagement_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Main.EnableMDIToolbar()
        Main.EnableMDIMenu()
        Main.RefreshMDI()
        bSetup = False
    End Sub

    Private Sub AuditTableManagement_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim dtTables As DataTable

        ' Binding the combo and setting SelectedIndex below fires SelectedIndexChanged; this flag
        ' stops that handler from loading values or prompting.
        bSetup = True

        Main.DisableMDIMenu()
        Main.DisableMDIToolbar()

        Me.btnSave.Enabled = False
        Me.btnAdd.Enabled = False
        Me.btnDelete.Enabled = False

        dtTables = GlobalVariables.objDisplayHandler.GetAuditDiscrepancyTables
        With Me.cboTables
            .DataSource = dtTables
            .DisplayMember = "TableDescription"
            .ValueMember = "TableName"
            ' An index of -1 leaves the grid empty until the user picks a table.
            .SelectedIndex = -1
        End With
        bchanges = False
        bSetup = False

    End Sub
#End Region

#Region "Form Element Functions"
    Private Sub cboTables_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTables.SelectedIndexChanged

        ' Skipped when code changes the selection during load.
        If bSetup = False Then
            Try
                My.Forms.AbstractPlusMDI.Cursor = Cursors.WaitCursor

                'check if changes have been made before switching between tables
                If bchanges = True Then
                    ' Save still uses sTableName from the previous table, so answering Yes writes
                    ' the old grid to the table being left.
                    If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        btnSave_Click(sender, e)
                    Else
                        bchanges = False
                    End If
                End If

                ' Rebinding the grid raises RowsAdded; the flag keeps that from marking the newly
                ' loaded table as changed.
                bSetup = True
                tblValues.DataSource = GlobalVariables.objDisplayHandler.GetAuditDiscrepancyTableValues(Me.cboTables.SelectedValue)

                Me.tblValues.Focus()
                ' An index of -1 means no table is chosen, so Add and Delete stay disabled.
                If Me.cboTables.SelectedIndex > -1 Then
                    sTableName = cboTables.SelectedValue
                    Me.btnAdd.Enabled = True
                    Me.btnDelete.Enabled = True
                Else
                    sTableName = String.Empty
                    Me.btnAdd.Enabled = False
                    Me.btnDelete.Enabled = False
                End If
                bSetup = False
            Finally
                ' Clearing the flag in Finally keeps edit tracking working even if the load
                ' throws.
                bSetup = False
                My.Forms.AbstractPlusMDI.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim x As DataGridViewRow
        Dim dtValue As DataTable
        Dim dtrow As DataRow

        ' A fresh table collects one Label row per non-blank grid label.
        dtValue = General.BuildValueTable()

        With My.Forms.AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelSaveCodes
            .ProgressBar.Style = ProgressBarStyle.Marquee
            .ProgressBar.Visible = True
        End With

        Try
            For Each x In tblValues.Rows
                ' Skips blank labels; for example, grid labels "A", "", "B" produce two rows.
                If String.IsNullOrEmpty(String.Format("{0}", x.Cells("colLabel").Value)) Then Continue For
                dtrow = dtValue.NewRow
                dtrow("Label") = String.Format("{0}", x.Cells("colLabel").Value)
                ' Doubles each single quote, so O'Neil is stored as O''Neil.
                dtrow("Label") = String.Format("{0}", dtrow("Label")).Replace("'", "''")
                dtValue.Rows.Add(dtrow)
            Next x

            ' When there are no labels, the stored values are left as they are, so a table cannot
            ' be emptied from this form.
            If dtValue.Rows.Count > 0 Then
                If Not String.IsNullOrEmpty(sTableName) Then
                    ' Replaces the table in full: the old values are deleted, the grid's list is
                    ' written, and the grid is reloaded from the database.
                    GlobalVariables.objDisplayHandler.DeleteAuditDiscrepancyTableValues(sTableName)
                    GlobalVariables.objDisplayHandler.SaveAuditDiscrepancyTableValues(dtValue, sTableName)
                    tblValues.DataSource = GlobalVariables.objDisplayHandler.GetAuditDiscrepancyTableValues(sTableName)

                    'Update the Case Source Codes in the Audit databases
                    If sTableName = "CaseSource" Then
                        'Make sure that Case Source in Audit DB matches what is in Master
                        'Only update the Audit files in use by the user
                        Dim dtUsedAudit = GlobalVariables.objDBManager.AuditDBsInUse(GlobalVariables.dbConnection.Custom)
                        ' Each audit database is opened in turn on the single shared audit
                        ' connection; connectToDB closes the previous one first.
                        For Each usedAudit As DataRow In dtUsedAudit.Rows
                            connectToDB(usedAudit("AuditDBName"), False, True)
                            If GlobalVariables.dbConnection.Audit.State = ConnectionState.Open Then
                                Dim blnMasterCaseSourceUpdated As Boolean = GlobalVariables.objDBManager.CopyCaseSourceTableToAudit(GlobalVariables.dbConnection.Master, GlobalVariables.dbConnection.Audit)
                            End If
                        Next
                        ' Closes the connection still open after the last database and hides the
                        ' audit name label.
                        If GlobalVariables.dbConnection.Audit.State = ConnectionState.Open Then
                            GlobalVariables.dbConnection.Audit.Close()
                            My.Forms.AbstractPlusMDI.lblAuditDBName.Visible = False
                        End If
                    End If
                End If
            Else
                My.Forms.AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelSaveCodesNone
                ' The jump skips clearing bchanges, so the edits still count as unsaved.
                GoTo ResetStatus
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.ContactSupportMsg, My.Resources.ContactSupportTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Logger.Log.Write("Error in AuditTableManagement:btnSave_Click " & ex.Message, True, False)
            GoTo ResetStatus
        End Try

        ' Reached only when the save finished without an exception.
        bchanges = False
        btnSave.Enabled = False

' The normal path and both jumps end here to reset the cursor and progress bar.
ResetStatus:
        With My.Forms.AbstractPlusMDI
            .tsStatus.Text = My.Resources.StatusLabelSaveCodesDone
            .ProgressBar.Style = ProgressBarStyle.Continuous
            .ProgressBar.Visible = False
            .Cursor = Cursors.Default
        End With

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        'check if changes were made before close
        If bchanges = True Then
            If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                btnSave_Click(sender, e)
            End If
        End If
        Me.Close()

    End Sub

    ''' <summary>
    ''' Together with RowsAdded and RowsRemoved, this marks the grid as changed only for edits made
    ''' while bSetup is False.
    ''' </summary>
    Private Sub tblValues_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles tblValues.CellValueChanged
        If bSetup = False Then
            btnSave.Enabled = True
            bchanges = True
        End If
    End Sub

    Private Sub tblValues_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles tblValues.RowsAdded
        If bSetup = False Then
            btnSave.Enabled = True
            bchanges = True
        End If
    End Sub

    Private Sub tblValues_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles tblValues.RowsRemoved
        If bSetup = False Then
            btnSave.Enabled = True
            bchanges = True
        End If
    End Sub

    ''' <summary>
    ''' Closes any open audit connection, stores the full file name in a global, and then opens the
    ''' audit connection string through the data manager.
    ''' </summary>
    Private Sub connectToDB(sDBFileName As String, Optional bOpenExclusive As Boolean = False, Optional bUseDBPassword As Boolean = True)

        If GlobalVariables.dbConnection.Audit.State = ConnectionState.Open Then
            GlobalVariables.dbConnection.Audit.Close()
        End If

        ' Adds the extension when ".mdb" is missing or at the start, e.g. AuditA becomes
        ' AuditA.mdb; otherwise the name is used as given.
        If sDBFileName.IndexOf(".mdb", 0) < 1 Then
            GlobalVariables.g_strAuditDBNameFull = sDBFileName & ".mdb"
        Else
            GlobalVariables.g_strAuditDBNameFull = sDBFileName
        End If

        'open the abstract database
        GlobalVariables.objDatamanager.OpenDatabaseConnection(GlobalVariables.g_AuditConnString)

    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        tblValues.Focus()
        ' Selects the first cell of the grid's last row, where the user types a new label.
        tblValues.Item(0, tblValues.RowCount - 1).Selected = True
        btnSave.Enabled = True
        bchanges = True
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim x As DataGridViewRow
        ' Walks backward so that removing a row does not shift the indexes still to be visited.
        For i As Integer = tblValues.Rows.Count - 1 To 0 Step -1
            x = tblValues.Rows(i)
            ' A row is removed when its fldDelete cell holds a nonzero value, such as a ticked
            ' check box.
            If x.Cells("fldDelete").Value <> 0 Then
                tblValues.Rows.Remove(x)
            End If
        Next i
        btnSave.Enabled = True
        bchanges = True
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ' Opens the help file at topic "102".
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "102")
    End Sub
#End Region

End Class
