Imports AbstractPlus.Entities

Public Class EditHospCodes
    Private bchanges As Boolean 'True if changes were made
    ''' <summary>
    ''' True while the grid is being filled; the change handlers ignore events during that time.
    ''' </summary>
    Private bSetUp As Boolean

    ''' <summary>
    ''' Destroy the object
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Source:	EditHospFacCodes_FormClosed
    ''' Design:    Beginning
    ''' </remarks>
    Private Sub EditHospCodes_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Clear the Form
        Dispose()

        'Return focus to the mdi form
        AbstractPlusMDI.Focus()
    End Sub

    ''' <summary>
    ''' Enable the MDI form and activate the form Clear the Form object
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Design:    Beginning
    ''' </remarks>
    Private Sub EditHospCodes_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Enable form
        Main.EnableMDIToolbar()
        ' Undoes the menu and toolbar disabling done on load.
        Main.EnableMDIMenu()
        Main.RefreshMDI()
        bSetUp = False
    End Sub

    ''' <summary>
    ''' Load the HospCode table
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Source:	EditHospFacCodes_Load
    ''' Design:    Beginning
    ''' </remarks>
    Private Sub EditHospCodes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set before binding so the CellValueChanged and RowsAdded events raised while filling the
        ' grid do not mark the list as changed.
        bSetUp = True
        'Disable form
        Main.DisableMDIMenu()
        Main.DisableMDIToolbar()

        Try
            'Set cursor to wait
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelSearching
            ' Lets the wait cursor and status text appear before the read starts.
            My.Application.DoEvents()

            'Get the hospital records
            ' Row by row, each column from its DataPropertyName: a grid bound to the table fails
            ' in Mono's DataGridView once the user adds a row in it (OnUserAddedRow).
            tblHospitals.Rows.Clear()
            For Each dr As DataRow In objDBManager.ReadHospitalRecords().Rows
                tblHospitals.Rows.Add(tblHospitals.Columns.Cast(Of DataGridViewColumn).Select(Function(c) If(c.DataPropertyName = String.Empty, 0, dr(c.DataPropertyName))).ToArray())
            Next

            tblHospitals.Focus()

        Finally
            AbstractPlusMDI.Cursor = Cursors.Default
            AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelReady
        End Try

        ' A fresh load has no unsaved changes, so Save stays off until an edit.
        btnSave.Enabled = False
        bchanges = False
        bSetUp = False
    End Sub

    ''' <summary>
    ''' Save the HospCodes records.
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Source:	EditHospFacCodes_btnsave_Click
    ''' Design:    Beginning
    ''' </remarks>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' One object is reused for every row; all five fields are reassigned each pass, so no
        ' value carries over.
        Dim objHospital As New Hospitals 'Facility being saved
        Dim row As DataGridViewRow 'Facility data
        Dim sDuplicates As String = String.Empty 'List of duplicate facilties found
        Dim dtStored As DataTable = Nothing 'Facilities stored before the purge

        Try
            'Set cursor to wait
            With AbstractPlusMDI
                .Cursor = Cursors.WaitCursor
                .tsStatus.Text = My.Resources.StatusLabelSaveFac
                .ProgressBar.Style = ProgressBarStyle.Marquee
                .ProgressBar.Visible = True
            End With

            'Purge the existing records
            dtStored = objDBManager.ReadHospitalRecords()
            objDBManager.DeleteHospitalRecords()

            'Save the reamining records
            For Each row In tblHospitals.Rows
                ' Rows with an empty facility number are skipped, which covers the blank new-entry
                ' row; formatting with "{0}" turns Nothing or a DBNull cell into an empty string.
                If Not String.IsNullOrEmpty(String.Format("{0}", row.Cells("colDocID").Value)) Then
                    objHospital.Code = String.Format("{0}", row.Cells("colDocID").Value)
                    objHospital.NPICode = String.Format("{0}", row.Cells("colNPIFacNum").Value)
                    objHospital.ContactName = String.Format("{0}", row.Cells("colcontact").Value).Replace("'", "''")
                    objHospital.HospitalName = String.Format("{0}", row.Cells("colhospname").Value).Replace("'", "''")
                    objHospital.Phone = String.Format("{0}", row.Cells("colphone").Value)
                    ' A False result counts as a duplicate; that row is not stored and the loop
                    ' goes on with the next one.
                    If Not objDBManager.SaveFacilityRecord(objHospital) Then
                        ' The name here already has its quotes doubled, so it shows that way in
                        ' the message.
                        sDuplicates += (My.Resources.FacIDLabel & objHospital.Code & My.Resources.FacNameLabel & objHospital.HospitalName & vbCrLf)
                    End If
                End If
            Next

            'Report duplicate records encountered or reload existing records
            If sDuplicates.Length > 0 Then
                sDuplicates = (My.Resources.SaveImportRecords & vbCrLf & sDuplicates)
                MessageBox.Show(My.Resources.DuplicateHosptial & vbCrLf & vbCrLf & sDuplicates, My.Resources.FacSaveTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                ' The grid is reloaded only when every row was stored; with duplicates it keeps
                ' showing rows that were not saved.
                EditHospCodes_Load(sender, e)
            End If


            bchanges = False
            btnSave.Enabled = False

            With AbstractPlusMDI
                .tsStatus.Text = My.Resources.StatusLabelSaveFacDone
                .ProgressBar.Style = ProgressBarStyle.Continuous
                .ProgressBar.Visible = False
                .Cursor = Cursors.Default
            End With


        Catch ex As Exception
            ' A failed save puts back the facilities stored before the purge; the grid keeps the edits.
            If dtStored IsNot Nothing Then RestoreHospitalRecords(dtStored)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Close the Hosp Code form object.
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Source:	EditHospFacCodes_btnClose_Click
    ''' Design:    Beginning
    ''' </remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        If bchanges Then
            Dim result As DialogResult = MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' Save runs before closing; if it throws, Close is not reached.
            If result = DialogResult.Yes Then btnSave_Click(sender, e)
        End If

        Close()
    End Sub

    ''' <summary>
    ''' Enable the save button
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Source:	tblHospitals_CellValueChanged
    ''' Design:    Beginning
    ''' </remarks>
    Private Sub tblHospitals_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tblHospitals.CellValueChanged
        ' Only edits made after loading count as changes.
        If Not bSetUp Then
            btnSave.Enabled = True
            bchanges = True
        End If
    End Sub

    ''' <summary>
    ''' Enable the save button
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Source:	tblHospitals_CellValueChanged
    ''' Design:    Beginning
    ''' </remarks>
    Private Sub tblHospitals_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles tblHospitals.RowsAdded
        If Not bSetUp Then
            btnSave.Enabled = True
            bchanges = True
        End If
    End Sub

    ''' <summary>
    ''' Enable the save button
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Source:	tblHospitals_CellValueChanged
    ''' Design:    Beginning
    ''' </remarks>
    Private Sub tblHospitals_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles tblHospitals.RowsRemoved
        If Not bSetUp Then
            btnSave.Enabled = True
            bchanges = True
        End If
    End Sub

    ''' <summary>
    ''' Add a row to the data table
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Source:	EditHospFacCodes_btnAdd_Click
    ''' Design:    Beginning
    ''' </remarks>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            tblHospitals.Focus()
            ' Moves to the first cell of the last row, the grid's new-entry row, rather than
            ' adding a row itself.
            tblHospitals(0, tblHospitals.RowCount - 1).Selected = True
            btnSave.Enabled = True
            bchanges = True
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Delete a row from the data table
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Source:	EditHospFacCodes_btnDelete_Click
    ''' Design:    Beginning
    ''' </remarks>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            Dim currentRow As DataGridViewRow
            ' Walk backwards so removing a row does not shift the rows still to be checked.
            For iRow As Integer = tblHospitals.Rows.Count - 1 To 0 Step -1
                currentRow = tblHospitals.Rows(iRow)
                ' Checked cells hold "1"; a cell never ticked holds Nothing, which compares as 0
                ' and is kept.
                If currentRow.Cells("fldDelete").Value <> 0 Then
                    tblHospitals.Rows.Remove(currentRow)
                End If
            Next
            btnSave.Enabled = True
            bchanges = True
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Called help provider
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Source:	EditHospFacCodes_Load
    ''' Design:    Beginning
    ''' </remarks>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "104")
    End Sub

End Class
