' Shows every doctor record in an editable grid and writes changes back through the shared data
' manager. Load fills the grid row by row and remembers each row's original codes in the code
' cells' Tag. The grid events set a dirty flag and mark edited rows with Tag "D". Delete queues
' codes in two in-memory tables. Save writes the marked rows first, then runs the queued deletes,
' and reloads the grid unless some rows were rejected as duplicates. The MDI menu and toolbar are
' disabled while the form is open and enabled again when it closes.
Imports AbstractPlus.Entities

Public Class EditDocCodes
    ''' <summary>
    ''' Set by any edit, add, delete or Add click, and cleared after a load or save; Close uses it
    ''' to decide whether to offer saving.
    ''' </summary>
    Private bchanges As Boolean
    ''' <summary>
    ''' While True, the grid event handlers ignore changes, so nothing gets marked dirty; the form
    ''' only ever resets it to False, when closing.
    ''' </summary>
    Public bSetUp As Boolean
    ''' <summary>
    ''' Codes queued by Delete and sent to the data manager on Save; each table has one string
    ''' column.
    ''' </summary>
    Private DeletedDocID As DataTable
    Private DeletedNPICode As DataTable


    Private Sub EditDocCodes_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        MyBase.Dispose()
        ' Returns focus to the MDI parent once the form is gone.
        AbstractPlusMDI.Focus()
    End Sub

    Private Sub EditDocCodes_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Undoes the DisableMDIMenu and DisableMDIToolbar calls made in Load.
        EnableMDIMenu()
        EnableMDIToolbar()
        RefreshMDI()
        bSetUp = False

    End Sub

    Private Sub EditDocCodes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Both deletion queues are recreated on every load, so a reload after a clean save starts
        ' with no pending deletes.
        DeletedDocID = New DataTable
        DeletedDocID.Columns.Add("DOCID")
        DeletedNPICode = New DataTable
        DeletedNPICode.Columns.Add("NPICode")

        Dim objData As DAL.DataManager
        DisableMDIMenu()
        DisableMDIToolbar()
        Try
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelSearching
            ' Lets the wait cursor and status text repaint before the blocking read.
            My.Application.DoEvents()
            objData = objDBManager
            ' Row by row, each column from its DataPropertyName: a grid bound to the table fails
            ' in Mono's DataGridView once the user adds a row in it (OnUserAddedRow). The code
            ' cells keep the codes the row was loaded with (Tag) for the save.
            tblDoctors.Rows.Clear()
            For Each dr As DataRow In objData.ReadDoctorsRecords().Rows
                ' Columns without a DataPropertyName start with 0, which Delete reads as "not
                ' marked".
                Dim row As DataGridViewRow = tblDoctors.Rows(tblDoctors.Rows.Add(tblDoctors.Columns.Cast(Of DataGridViewColumn).Select(Function(c) If(c.DataPropertyName = String.Empty, 0, dr(c.DataPropertyName))).ToArray()))
                row.Cells("colDocID").Tag = dr("DOCID")
                row.Cells("colNPIDocCode").Tag = dr("NPICode")
            Next
            ' Adding rows fires RowsAdded, which enables Save; the two lines after the Try undo
            ' that.
            tblDoctors.Focus()
        Finally
            AbstractPlusMDI.Cursor = Cursors.Default
            AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelReady
        End Try
        ' Placed after the fill, so the grid starts clean with Save disabled.
        btnSave.Enabled = False
        bchanges = False
    End Sub


    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            Dim objData As DAL.DataManager
            Dim row As DataGridViewRow
            ' One instance is reused for every row; all of its fields are reassigned before each
            ' save, so no value carries over from the previous row.
            Dim doc As New Doctors
            Dim sDupID As String = String.Empty
            Dim bDocID As Boolean = False
            Dim bNPICode As Boolean = False

            With AbstractPlusMDI
                .Cursor = Cursors.WaitCursor
                .tsStatus.Text = My.Resources.StatusLabelSaveDoctor
                .ProgressBar.Style = ProgressBarStyle.Marquee
                .ProgressBar.Visible = True
                For Each row In tblDoctors.Rows
                    'Only save rows with new data or changed data
                    If row.Tag = "D" Then
                        ' Formatting with "{0}" turns both Nothing and DBNull into an empty
                        ' string, so one test covers a blank cell and a missing value.
                        If String.IsNullOrEmpty(String.Format("{0}", row.Cells("colDocID").Value)) Then
                            bDocID = False
                        Else
                            bDocID = True
                        End If
                        If String.IsNullOrEmpty(String.Format("{0}", row.Cells("colNPIDocCode").Value)) Then
                            bNPICode = False
                        Else
                            bNPICode = True
                        End If
                        ' A row with neither code is skipped and keeps its "D" mark.
                        If bDocID Or bNPICode Then
                            doc.DocID = String.Format("{0}", row.Cells("colDocID").Value)
                            doc.NPICode = String.Format("{0}", row.Cells("colNPIDocCode").Value)
                            ' Text fields have each apostrophe doubled, as in SQL string literals;
                            ' the two codes, phone, state, suppress flag and zip are passed
                            ' unchanged.
                            doc.Addr1 = String.Format("{0}", row.Cells("coladd1").Value).Replace("'", "''")
                            doc.Addr2 = String.Format("{0}", row.Cells("coladdr2").Value).Replace("'", "''")
                            doc.AddrName = String.Format("{0}", row.Cells("colAddrName").Value).Replace("'", "''")
                            doc.City = String.Format("{0}", row.Cells("colcity").Value).Replace("'", "''")
                            doc.FirstName = String.Format("{0}", row.Cells("colfirstname").Value).Replace("'", "''")
                            doc.LastName = String.Format("{0}", row.Cells("collastname").Value).Replace("'", "''")
                            doc.PathLoc = String.Format("{0}", row.Cells("colpath").Value).Replace("'", "''")
                            doc.Phone = String.Format("{0}", row.Cells("colphone").Value)
                            doc.Practice = String.Format("{0}", row.Cells("colpractice").Value).Replace("'", "''")
                            doc.Specialty = String.Format("{0}", row.Cells("colspec").Value).Replace("'", "''")
                            doc.State = String.Format("{0}", row.Cells("colstate").Value)
                            doc.SurpressLet = String.Format("{0}", row.Cells("colsurpress").Value)
                            doc.ZipCode = String.Format("{0}", row.Cells("colzip").Value)
                            objData = objDBManager
                            ' The stored doctor of the code is replaced only from the row it was
                            ' loaded into; a new row, or a code changed to one another doctor
                            ' holds, gets False. A False result is reported as a duplicate
                            ' identifier. Each failure adds a line of the form "<DocID label><id> -
                            ' Last, First" to the warning.
                            Dim bSameCode As Boolean = String.Format("{0}", row.Cells("colDocID").Tag) = doc.DocID AndAlso
                                (bDocID OrElse String.Format("{0}", row.Cells("colNPIDocCode").Tag) = doc.NPICode)
                            ' For a row loaded with DocID "A1", editing only its phone gives True,
                            ' because the Tag "A1" equals the cell. Changing the cell to "A2"
                            ' gives False. A row loaded with no DocID but NPI "N1" gives True only
                            ' while its NPI cell still reads "N1".
                            If Not objData.SaveDQSRecord(doc, bSameCode) Then
                                sDupID = String.Format("{0}{1}{2} - {3}, {4}{5}", sDupID, My.Resources.DocIDLabel, doc.DocID, doc.LastName, doc.FirstName, vbCrLf)
                            Else
                                ' After a successful save, the Tags take the new codes, so a later
                                ' save of the same row compares against what is now stored.
                                row.Cells("colDocID").Tag = doc.DocID
                                row.Cells("colNPIDocCode").Tag = doc.NPICode
                            End If
                        End If
                    End If
                Next
                'delete any marked records
                If DeletedDocID.Rows.Count > 0 Then
                    ' Deletes run after all saves. A deleted row with both codes is deleted once
                    ' by DocID and once by NPI code, and blank entries are skipped.
                    For Each r As DataRow In DeletedDocID.Rows
                        If Not String.IsNullOrEmpty(r.Item(0).ToString()) Then
                            objData = objDBManager
                            objData.DeleteDoctorRecord(r.Item(0).ToString())
                        End If
                    Next
                End If

                'delete any marked records
                If DeletedNPICode.Rows.Count > 0 Then
                    For Each r As DataRow In DeletedNPICode.Rows
                        If Not String.IsNullOrEmpty(r.Item(0).ToString()) Then
                            objData = objDBManager
                            objData.DeleteDoctorRecordByNPICode(r.Item(0).ToString())
                        End If
                    Next
                End If

                ' When some rows were rejected, the grid is not reloaded, so the user's rejected
                ' entries stay visible next to the listed identifiers.
                If sDupID.Length > 0 Then
                    sDupID = My.Resources.SaveImportRecords & vbCrLf & sDupID
                    MessageBox.Show(My.Resources.DuplicateDoctorID & vbCrLf & vbCrLf & sDupID, My.Resources.DocSaveTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    ' Reloading re-reads the records, clears the row marks, and rebuilds the
                    ' deletion queues.
                    EditDocCodes_Load(sender, e)
                End If
                bchanges = False
                btnSave.Enabled = False
                .tsStatus.Text = My.Resources.StatusLabelSaveDoctorDone
                .ProgressBar.Style = ProgressBarStyle.Continuous
                .ProgressBar.Visible = False
                .Cursor = Cursors.Default
            End With
        Catch ex As Exception
            Throw ex
        Finally

        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        'If there are unsaved changes, ask if they want to save them.
        If bchanges Then
            ' Yes saves before closing; No closes and discards the edits.
            If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                btnSave_Click(sender, e)
            End If
        End If
        Me.Close()
    End Sub

    Private Sub tblDoctors_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles tblDoctors.CellValueChanged
        If Not bSetUp Then
            btnSave.Enabled = True
            bchanges = True
            ' A negative row index refers to the header row, which has no row to mark.
            If e.RowIndex >= 0 Then
                ' Only rows marked "D" are written by Save; rows that were added but never edited
                ' are not.
                tblDoctors.Rows(e.RowIndex).Tag = "D"
            End If
        End If
    End Sub

    Private Sub tblDoctors_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles tblDoctors.RowsAdded
        If Not bSetUp Then
            btnSave.Enabled = True
            bchanges = True
        End If
    End Sub

    Private Sub tblDoctors_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles tblDoctors.RowsRemoved
        If Not bSetUp Then
            btnSave.Enabled = True
            bchanges = True
        End If
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        tblDoctors.Focus()
        ' Selects the first cell of the grid's last row.
        tblDoctors(0, tblDoctors.RowCount - 1).Selected = True
        btnSave.Enabled = True
        bchanges = True
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' Walking from the bottom up keeps the indexes of rows not yet visited valid while marked
        ' rows are removed.
        For iRow As Integer = tblDoctors.Rows.Count - 1 To 0 Step -1
            Dim row As DataGridViewRow = tblDoctors.Rows(iRow)
            If row.Cells("fldDelete").Value <> 0 Then
                ' Cells at positions 1 and 2 are queued as the DocID and NPI code; empty values
                ' are queued too, but Save skips them.
                DeletedDocID.Rows.Add(row.Cells(1).Value)
                DeletedNPICode.Rows.Add(row.Cells(2).Value)
                tblDoctors.Rows.RemoveAt(row.Index)
            End If
        Next
        btnSave.Enabled = True
        bchanges = True
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ' Opens help topic "103" from the shared help provider's file.
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "103")
    End Sub

    Private Sub tblDoctors_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles tblDoctors.CellContentClick

    End Sub

    Private Sub tblDoctors_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles tblDoctors.CellClick

    End Sub
End Class
