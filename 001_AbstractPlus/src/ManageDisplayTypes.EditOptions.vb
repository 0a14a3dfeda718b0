' Manages the edit options for display types on this form. It deletes a display type, clears the
' data-field and critical-field lists, and saves the edit-set preferences and per-edit exceptions
' for the current display. It also keeps the checkboxes in the per-edit grid from contradicting
' each other. The handlers share one dirty flag, bchanges. Control changes set it only while
' bSetup is False, so loading the form does not mark it dirty. Tab focus handlers and the buttons
' that open sub-dialogs read the flag and call btnSave_Click when needed. SaveEditOptions writes
' objEditsetPref and the edit exceptions before calling objDisplayHandler.SaveEditsetOptions for
' iCurrentDisplay.
Imports AbstractPlus.EDITS50Wrapper
Partial Public Class ManageDisplayTypes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Three checks run before the confirmation prompt: an item must be selected, it must not be
    ''' the last remaining type, and it must not be the default display. Each check that fails shows
    ''' a warning and returns.
    ''' </summary>
    Private Sub btnDeleteDT_Click(sender As Object, e As EventArgs) Handles btnDeleteDT.Click
        Try

            If lstCurrentTypes.SelectedIndex < 0 Then
                MessageBox.Show(My.Resources.DeleteDisplayMustSelectOn, My.Resources.DeleteDisplayMustHaveOneTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' The list must never be emptied, so deleting the only remaining display type is
            ' refused even when it is selected.
            If lstCurrentTypes.Items.Count = 1 Then
                MessageBox.Show(My.Resources.DeleteDisplayMustHaveOne, My.Resources.DeleteDisplayMustHaveOneTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' The default display is recognised by its text matching sDefaultDisplayName, not by
            ' its value.
            If lstCurrentTypes.SelectedItem.Text = sDefaultDisplayName Then
                MessageBox.Show(My.Resources.DeleteDisplayType, My.Resources.DeleteDisplayMustHaveOneTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' The prompt uses the list's Text, which is the caption of the selected item shown to
            ' the user.
            If MessageBox.Show(String.Format("{0} {1}", My.Resources.DeleteDisplayTypeQues, lstCurrentTypes.Text), My.Resources.DeleteDisplayTypeQuesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' When the display being deleted is the current display, pending changes are dropped
                ' so they aren't saved later.
                If iCurrentDisplay = lstCurrentTypes.Items(lstCurrentTypes.SelectedIndex).value Then
                    bchanges = False
                End If
                ' The MDI parent's cursor, status label and marquee progress bar show busy state
                ' while the delete and repopulate run; the second With block below restores them.
                With AbstractPlusMDI
                    .Cursor = Cursors.WaitCursor
                    .tsStatus.Text = My.Resources.StatusLabelDeletingDisplay
                    .ProgressBar.Style = ProgressBarStyle.Marquee
                    .ProgressBar.Visible = True
                End With

                ' The item's value is the display identifier. It is passed to the handler before
                ' either list is repopulated, because repopulating resets the selection.
                objDisplayHandler.DeleteDisplay(lstCurrentTypes.Items(lstCurrentTypes.SelectedIndex).value)
                ' Both the combo box and the list are refilled with the same arguments, so the
                ' deleted display disappears from each and the two stay in step.
                Call General.PopulateDisplayTypes(cboDisplay, 1, dbConnection.Custom, True, 0)
                Call General.PopulateDisplayTypes(lstCurrentTypes, 1, dbConnection.Custom, True, 0)

                With AbstractPlusMDI
                    .tsStatus.Text = My.Resources.StatusLabelDisplayDeleted
                    .ProgressBar.Style = ProgressBarStyle.Continuous
                    .ProgressBar.Visible = False
                    .Cursor = Cursors.Default
                End With
            End If

            ' This block is outside the confirmation If, so it also runs when the user answers No.
            ' Either way the combo box goes back to its first display, and the fields, critical
            ' fields and edit-set config are reloaded in that order.
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            cboDisplay.SelectedIndex = 0
            Call LoadAllFields()
            LoadSelectedCriticalFields()
            Call LoadEditsetConfig(False)
            AbstractPlusMDI.Cursor = Cursors.Default

        Catch Ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.btnDeleteDT_Click", Ex.Message, True)
            MessageBox.Show(Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the display fields does three things. It drops any critical field tied to each
    ''' displayed field, then moves the tab-prefixed section entries to lstSectionDF, then moves
    ''' everything left back to lstAvailableDF.
    ''' </summary>
    Private Sub btnClearDF_Click(sender As Object, e As EventArgs) Handles btnClearDF.Click

        Dim liSelected As ListItem
        Dim x As Integer

        Try

            If MessageBox.Show(My.Resources.ClearFieldsWarning, My.Resources.ClearFieldsWarningTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                bchanges = True
                AbstractPlusMDI.Cursor = Cursors.WaitCursor
                ' Every item is selected first so that the SelectedItems loop below visits the
                ' whole list.
                For x = 0 To lstSelectedDF.Items.Count - 1
                    lstSelectedDF.SetSelected(x, True)
                Next
                For Each liSelected In lstSelectedDF.SelectedItems
                    For x = 0 To lstSelectedCF.Items.Count - 1
                        ' Critical fields are matched on the "n" part returned by GetListItemsText
                        ' for the data field's value. The matching entry is removed from both the
                        ' selected and available critical lists.
                        If lstSelectedCF.Items(x).Value = GetListItemsText(liSelected.Value, "n") Then
                            lstSelectedCF.Items.Remove(lstSelectedCF.Items(x))
                            ' The For bound is fixed when the loop starts, and removing an item
                            ' shifts later indexes down. Leaving right after the first removal
                            ' keeps the index from running past the shortened list.
                            Exit For
                        End If
                    Next
                    For x = 0 To lstAvailableCF.Items.Count - 1
                        If lstAvailableCF.Items(x).Value = GetListItemsText(liSelected.Value, "n") Then
                            lstAvailableCF.Items.Remove(lstAvailableCF.Items(x))
                            Exit For
                        End If
                    Next
                Next

                For x = 0 To lstSelectedDF.Items.Count - 1
                    ' Items whose text begins with a tab character are treated as section entries
                    ' and are sent to the section list instead of the available list.
                    If lstSelectedDF.Items(x).ToString.Substring(0, 1) = vbTab Then
                        AddRemoveListItems(lstSelectedDF, lstSectionDF, False, False, False)
                        ' The move can shrink lstSelectedDF. Once it is empty there is nothing
                        ' left to examine, so the loop stops.
                        If lstSelectedDF.Items.Count <= 0 Then
                            Exit For
                        End If
                    End If
                Next

                ' Whatever remains after the section entries have moved is returned to the
                ' available data fields. This call passes True as its last flag, unlike the
                ' section move.
                AddRemoveListItems(lstSelectedDF, lstAvailableDF, False, False, True)

                AbstractPlusMDI.Cursor = Cursors.Default
            End If

        Catch Ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.btnClearDF_Click", Ex.Message, True)
            MessageBox.Show(Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing critical fields selects every entry and moves them all back to lstAvailableCF in
    ''' one call.
    ''' </summary>
    Private Sub btnClearCF_Click(sender As Object, e As EventArgs) Handles btnClearCF.Click

        Dim x As Integer

        Try
            If MessageBox.Show(My.Resources.ClearFieldsWarning, My.Resources.ClearFieldsWarningTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                bchanges = True
                AbstractPlusMDI.Cursor = Cursors.WaitCursor
                For x = 0 To lstSelectedCF.Items.Count - 1
                    lstSelectedCF.SetSelected(x, True)
                Next
                AddRemoveListItems(lstSelectedCF, lstAvailableCF, False, False, False)

                AbstractPlusMDI.Cursor = Cursors.Default
            End If

        Catch Ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.btnClearCF_Click", Ex.Message, True)
            MessageBox.Show(Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the Edit Options controls into objEditsetPref, rebuilds each grid row's edit option
    ''' and the exception list, then saves them for iCurrentDisplay.
    ''' </summary>
    Private Sub SaveEditOptions()
        Try
            Dim i, j, x As Integer
            Dim liChosen As ListItem
            Dim li As Integer = 0
            Dim ed As EDITS50Wrapper.Edit
            Dim lstExcpEdits As New List(Of EDITS50Wrapper.Edit)
            Dim iMode As Integer
            Dim sCF As String = ""
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            ' Bug 2202 - Standard Critical Fields
            For Each liChosen In lstSelectedCF.Items()
                sCF = String.Format("{0}{1}|", sCF, liChosen.Value)
            Next
            ' iMode is a bit mask built from three checkboxes, where chkSEER77 is 1, chkSEER2000
            ' is 2 and chkAJCC is 4. Because iMode starts at 0, checking only the last two gives 2
            ' + 4 = 6, and checking all three gives 7.
            If chkSEER77.Checked = True Then
                iMode = 1
            End If
            If chkSEER2000.Checked = True Then
                iMode += 2
            End If
            If chkAJCC.Checked = True Then
                iMode += 4
            End If

            With objEditsetPref
                ' Task 1496 - Standard Critical Fields - Ability to decide if a display type executes Edits automatically
                .RunOnOpen = CBool(chkRunEditsOpen.CheckState)
                .RunOnSave = CBool(chkRunEditsSave.CheckState)
                .SuppressInit = CBool(chkSuppressInit.CheckState)


                ' The three skip flags are reset to False before being set. Without this, a box
                ' the user unchecked would leave True from an earlier save on the shared
                ' objEditsetPref.
                .SkipEmpty = False
                .SkipFail = False
                .SuppressWarning = False
                If chkEmpty.Checked = True Then
                    .SkipEmpty = True
                End If
                If chkFailed.Checked = True Then
                    .SkipFail = True
                End If
                If chkWarnings.Checked = True Then
                    .SuppressWarning = True
                End If
                ' When no edit set is selected, EditsetName keeps whatever value it already had.
                If cboEDITSet.SelectedIndex >= 0 Then
                    .EditsetName = cboEDITSet.Items(cboEDITSet.SelectedIndex).text
                End If
            End With
            ' Each row is encoded into li, where -1 means nothing is chosen yet. Column 1 sets
            ' NoEdit and column 2 overrides it with Suppress. Columns 3 to 5 are OR-ed together
            ' into j. Column 6 overrides everything with 0. If li is still -1, a nonzero j becomes
            ' the option. For example, a row with only columns 3 and 5 checked stores Fail Or
            ' Lost.
            For i = 0 To tblIndividualEDITS.RowCount - 1
                li = -1
                j = 0
                With (tblIndividualEDITS)
                    If .Rows(i).Cells(1).Value = True Then
                        li = EncodedEditOption.NoEdit
                    End If
                    If .Rows(i).Cells(2).Value = True Then
                        li = EncodedEditOption.Suppress
                    End If
                    If .Rows(i).Cells(3).Value = True Then
                        j = j Or EncodedEditOption.Fail
                    End If
                    If .Rows(i).Cells(4).Value = True Then
                        j = j Or EncodedEditOption.Warn
                    End If
                    If .Rows(i).Cells(5).Value = True Then
                        j = j Or EncodedEditOption.Lost
                    End If
                    If .Rows(i).Cells(6).Value = True Then
                        li = 0
                    End If
                    If li = -1 Then
                        If j <> 0 Then
                            li = j
                        End If
                    End If
                    ' The row is matched to an edit by comparing the name in cell 0 with EditName,
                    ' and the loop stops at the first match. Rows set to NoEdit update the edit
                    ' but are not added to the exceptions. Every other matched row is copied into
                    ' a new Edit object that carries only the name and option.
                    For Each kvp As KeyValuePair(Of String, EDITS50Wrapper.Edit) In objEditHelper.CurrentEditset.Edits
                        If .Rows(i).Cells(0).Value = kvp.Value.EditName Then
                            kvp.Value.EditOption = li
                            If li = EncodedEditOption.NoEdit Then
                                Exit For
                            Else
                                ed = New EDITS50Wrapper.Edit
                                ed.EditName = kvp.Value.EditName
                                ed.EditOption = kvp.Value.EditOption
                                lstExcpEdits.Add(ed)
                                Exit For
                            End If
                        End If
                    Next
                End With
            Next
            ' The exception list is replaced as a whole on each save, so edits no longer in it are
            ' dropped.
            objEditHelper.CurrentEditset.EditsetExceptions = lstExcpEdits
            ' Saving depends on the combo box having a selection, but the data is saved against
            ' iCurrentDisplay rather than against that selection.
            If cboDisplay.SelectedIndex > -1 Then
                ' 04/18/2012 Bug 2517
                objDisplayHandler.SaveEditsetOptions(iMode, iCurrentDisplay, objEditsetPref, False, False, False)
            End If
            AbstractPlusMDI.Cursor = Cursors.Default

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.SaveEditOptions", ex.Message, True)
            MessageBox.Show(ex.Message, "Saving Edit Option", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Before SectionHeadings opens, pending changes must be saved. Answering No cancels opening
    ''' the dialog. Answering Yes saves and also sets g_bUpdateDBMwAbs.
    ''' </summary>
    Private Sub btnEditSec_Click(sender As Object, e As EventArgs) Handles btnEditSec.Click
        Try
            If bchanges = True Then
                If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    btnSave_Click(sender, e)
                    g_bUpdateDBMwAbs = True
                Else
                    Exit Sub
                End If
            End If
            SectionHeadings.ShowDialog(Me)
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            ' After the dialog closes, the fields are reloaded and the form is marked dirty, so
            ' the reloaded state is saved on the next save or tab change.
            LoadAllFields()
            AbstractPlusMDI.Cursor = Cursors.Default
            bchanges = True
        Catch Ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.btnEditSec_Click", Ex.Message, True)
            MessageBox.Show(Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same save-first rule as btnEditSec_Click, but opens the Projects dialog. Answering
    ''' No cancels, and afterwards the fields are reloaded and marked dirty.
    ''' </summary>
    Private Sub BtnProjects_Click(sender As System.Object, e As System.EventArgs) Handles BtnProjects.Click
        Try
            If bchanges = True Then
                If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    btnSave_Click(sender, e)
                    g_bUpdateDBMwAbs = True
                Else
                    Exit Sub
                End If
            End If
            Projects.ShowDialog(Me)
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            LoadAllFields()
            AbstractPlusMDI.Cursor = Cursors.Default
            bchanges = True
        Catch Ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.BtnProjects_Click", Ex.Message, True)
            MessageBox.Show(Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Leaving the edit-set combo box saves the current options before reloading the config. This
    ''' way, changes made for the previously chosen edit set are written before the grid is
    ''' refilled. Nothing runs during setup.
    ''' </summary>
    Private Sub cboEDITSet_LostFocus(sender As System.Object, e As System.EventArgs) Handles cboEDITSet.LostFocus
        If bSetup = False Then
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            Call SaveEditOptions()
            Call LoadEditsetConfig(False)
            AbstractPlusMDI.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Clicking either data-field destination list clears the selection in the other, so at most
    ''' one of the two holds selected items at a time.
    ''' </summary>
    Private Sub lstAvailableDF_Click(sender As System.Object, e As System.EventArgs) Handles lstAvailableDF.Click
        lstSectionDF.SelectedItems.Clear()
    End Sub

    Private Sub lstSectionDF_Click(sender As System.Object, e As System.EventArgs) Handles lstSectionDF.Click
        lstAvailableDF.SelectedItems.Clear()
    End Sub

    ''' <summary>
    ''' Each checkbox handler from here on only marks the form dirty, and does so only after setup.
    ''' This keeps values loaded from storage from counting as user changes.
    ''' </summary>
    Private Sub chkAJCC_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAJCC.CheckedChanged

        If bSetup = False Then
            bchanges = True
        End If

    End Sub
    Private Sub chkEmpty_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkEmpty.CheckedChanged
        If bSetup = False Then
            bchanges = True
        End If

    End Sub

    Private Sub chkFailed_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkFailed.CheckedChanged
        If bSetup = False Then
            bchanges = True
        End If

    End Sub

    Private Sub chkRunEditsOpen_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkRunEditsOpen.CheckedChanged
        If bSetup = False Then
            bchanges = True
        End If

    End Sub

    Private Sub chkRunEditsSave_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkRunEditsSave.CheckedChanged
        If bSetup = False Then
            bchanges = True
        End If

    End Sub

    Private Sub chkSEER2000_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSEER2000.CheckedChanged
        If bSetup = False Then
            bchanges = True
        End If
    End Sub
    Private Sub chkSEER77_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSEER77.CheckedChanged
        If bSetup = False Then
            bchanges = True
        End If

    End Sub

    Private Sub chkWarnings_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkWarnings.CheckedChanged
        If bSetup = False Then
            bchanges = True
        End If
    End Sub

    Private Sub TabIndvEdits_TextChanged(sender As System.Object, e As System.EventArgs) Handles TabIndvEdits.TextChanged
        If bSetup = False Then
            bchanges = True
        End If
    End Sub

    ''' <summary>
    ''' Two column changes are queued. The first moves the current cell one column left and the
    ''' second moves it back to the clicked column. Changing the current cell raises
    ''' SelectionChanged, which applies the grid's exclusivity rules. Clicking column 0 queues
    ''' nothing.
    ''' </summary>
    Private Sub tblIndividualEDITS_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tblIndividualEDITS.CellClick
        With tblIndividualEDITS
            If .CurrentCell.ColumnIndex > 0 Then
                ChangeColumnIndex(.CurrentCell.ColumnIndex - 1)
                ChangeColumnIndex(.CurrentCell.ColumnIndex)
            End If
        End With
    End Sub

    ''' <summary>
    ''' These rules keep each row's choices consistent. Column 1 clears 2 to 6, and column 2 clears
    ''' 1 and 3 to 6. Any of columns 3 to 5 clears 1, 2 and 6, since 3 to 5 may combine with each
    ''' other. Column 6 clears 1 to 5.
    ''' </summary>
    Private Sub tblIndividualEDITS_SelectionChanged(sender As System.Object, e As System.EventArgs) Handles tblIndividualEDITS.SelectionChanged
        Try
            If bSetup = False Then
                bchanges = True
            End If
            With tblIndividualEDITS
                If (.CurrentCell.ColumnIndex = 1) And (.Rows(.CurrentRow.Index).Cells(1).Value = True) Then
                    .Rows(.CurrentRow.Index).Cells(2).Value = False
                    .Rows(.CurrentRow.Index).Cells(3).Value = False
                    .Rows(.CurrentRow.Index).Cells(4).Value = False
                    .Rows(.CurrentRow.Index).Cells(5).Value = False
                    .Rows(.CurrentRow.Index).Cells(6).Value = False

                ElseIf (.CurrentCell.ColumnIndex = 2) And (.Rows(.CurrentRow.Index).Cells(2).Value = True) Then
                    .Rows(.CurrentRow.Index).Cells(1).Value = False
                    .Rows(.CurrentRow.Index).Cells(3).Value = False
                    .Rows(.CurrentRow.Index).Cells(4).Value = False
                    .Rows(.CurrentRow.Index).Cells(5).Value = False
                    .Rows(.CurrentRow.Index).Cells(6).Value = False

                ElseIf (.CurrentCell.ColumnIndex = 3 Or .CurrentCell.ColumnIndex = 4 Or tblIndividualEDITS.CurrentCell.ColumnIndex = 5) And (.Rows(.CurrentRow.Index).Cells(3).Value = True Or .Rows(.CurrentRow.Index).Cells(4).Value = True Or .Rows(.CurrentRow.Index).Cells(5).Value = True) Then
                    .Rows(.CurrentRow.Index).Cells(1).Value = False
                    .Rows(.CurrentRow.Index).Cells(2).Value = False
                    .Rows(.CurrentRow.Index).Cells(6).Value = False

                ElseIf (.CurrentCell.ColumnIndex = 6) And (.Rows(.CurrentRow.Index).Cells(6).Value = True) Then
                    .Rows(.CurrentRow.Index).Cells(1).Value = False
                    .Rows(.CurrentRow.Index).Cells(2).Value = False
                    .Rows(.CurrentRow.Index).Cells(3).Value = False
                    .Rows(.CurrentRow.Index).Cells(4).Value = False
                    .Rows(.CurrentRow.Index).Cells(5).Value = False
                End If
                ' If no option in a row is checked, column 1 is turned back on. Every row
                ' therefore has a choice, which SaveEditOptions reads as NoEdit.
                If (.Rows(.CurrentRow.Index).Cells(2).Value = False) AndAlso (.Rows(.CurrentRow.Index).Cells(3).Value = False) AndAlso (.Rows(.CurrentRow.Index).Cells(4).Value = False) AndAlso (.Rows(.CurrentRow.Index).Cells(5).Value = False) AndAlso (.Rows(.CurrentRow.Index).Cells(6).Value = False) AndAlso (.Rows(.CurrentRow.Index).Cells(1).Value = False) Then
                    .Rows(.CurrentRow.Index).Cells(1).Value = True
                End If
                Call .Refresh()
            End With
        Catch Ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.tblIndividualEDITS_SelectionChanged", Ex.Message, True)
            MessageBox.Show(Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The cell change is posted with BeginInvoke so it runs after the current grid event has
    ''' finished. Setting CurrentCell from inside a DataGridView event handler can raise a
    ''' reentrant-call error. When the current cell is already in the last column, nothing is
    ''' queued.
    ''' </summary>
    Private Sub ChangeColumnIndex(ByRef iIndex As Integer)
        If tblIndividualEDITS.CurrentCell.ColumnIndex = tblIndividualEDITS.Columns.Count - 1 Then
            Exit Sub
        End If
        Dim columnDelegate As SetColumnIndex = AddressOf Mymethod
        tblIndividualEDITS.BeginInvoke(columnDelegate, iIndex)
    End Sub
    ''' <summary>
    ''' Runs later on the UI thread. It makes the given column current in the current row and starts
    ''' editing with the cell's content selected.
    ''' </summary>
    Private Sub Mymethod(ByVal columnIndex As Integer)
        tblIndividualEDITS.CurrentCell = tblIndividualEDITS.CurrentRow.Cells(columnIndex)
        tblIndividualEDITS.BeginEdit(True)
    End Sub

    ''' <summary>
    ''' Each of the five tab GotFocus handlers saves pending changes through btnSave_Click, so
    ''' switching tabs never loses edits.
    ''' </summary>
    Private Sub TabCFields_GotFocus(sender As System.Object, e As System.EventArgs) Handles TabCFields.GotFocus
        If bchanges = True Then
            btnSave_Click(sender, e)
        End If
    End Sub
    Private Sub TabDFields_GotFocus(sender As System.Object, e As System.EventArgs) Handles TabDFields.GotFocus
        If bchanges = True Then
            btnSave_Click(sender, e)
        End If
    End Sub
    Private Sub TabEConfig_GotFocus(sender As System.Object, e As System.EventArgs) Handles TabEConfig.GotFocus
        If bchanges = True Then
            btnSave_Click(sender, e)
        End If
    End Sub
    Private Sub TabDType_GotFocus(sender As System.Object, e As System.EventArgs) Handles TabDType.GotFocus
        If bchanges = True Then
            btnSave_Click(sender, e)
        End If
    End Sub
    Private Sub TabEOptions_GotFocus(sender As System.Object, e As System.EventArgs) Handles TabEOptions.GotFocus
        If bchanges = True Then
            btnSave_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Only marks the form dirty after setup, in the same way as the other option checkboxes.
    ''' </summary>
    Private Sub chkSuppressInit_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSuppressInit.CheckedChanged
        If bSetup = False Then
            bchanges = True
        End If
    End Sub

    ''' <summary>
    ''' Checking chkEDIT clears the suppress box and the three skip boxes. Unlike its neighbours,
    ''' this handler does not set bchanges itself.
    ''' </summary>
    Private Sub chkEDIT_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkEDIT.CheckedChanged
        If chkEDIT.CheckState = CheckState.Checked Then
            chkSuppressEDIT.CheckState = CheckState.Unchecked
            chkSkipEmpty.CheckState = CheckState.Unchecked
            chkSkipFail.CheckState = CheckState.Unchecked
            chkSupressWarning.CheckState = CheckState.Unchecked
            chkNoSkips.CheckState = CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' Marks the form dirty after setup. When checked, it clears chkEDIT and the skip boxes, so
    ''' chkEDIT and chkSuppressEDIT can never both stay checked.
    ''' </summary>
    Private Sub chkSuppressEDIT_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSuppressEDIT.CheckedChanged
        If bSetup = False Then
            bchanges = True
        End If
        If chkSuppressEDIT.CheckState = CheckState.Checked Then
            chkEDIT.CheckState = CheckState.Unchecked
            chkSkipEmpty.CheckState = CheckState.Unchecked
            chkSkipFail.CheckState = CheckState.Unchecked
            chkSupressWarning.CheckState = CheckState.Unchecked
            chkNoSkips.CheckState = CheckState.Unchecked
        End If
    End Sub

End Class
