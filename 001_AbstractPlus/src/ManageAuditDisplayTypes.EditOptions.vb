' Backs the tabs of the display-type editor: deleting display types, clearing defined and critical
' fields, saving EDITS options, keeping the per-edit option grid consistent, and autosaving on tab
' focus. Most handlers set the shared bchanges flag unless bSetup is True, so loading controls
' does not count as a user change. The tab GotFocus handlers read that flag and call btnSave_Click
' when it is set. SaveEditOptions turns the check boxes and grid rows into bit-flag values, writes
' them to GlobalVariables.objEdset and objEditsetPref, and passes them to
' objDisplayHandler.SaveEditsetOptions. The Individual EDIT Fixes check boxes mirror the grid's
' exclusivity rules, and btnApply copies them onto the selected grid rows.
Imports AbstractPlus.DAL
Imports AbstractPlus.BLL
Imports AbstractPlus.Common
Imports System.Data.OleDb
Imports AbstractPlus.Utility
Imports AbstractPlus.EDITS50Wrapper

Partial Public Class ManageAuditDisplayTypes
    Inherits System.Windows.Forms.Form

#Region "Display Tab"

    ''' <summary>
    ''' Deletes the selected display type after three checks in order: an item is selected, it is
    ''' not the last one, and no audit database uses it. When the type is in use, the names of the
    ''' databases using it are listed and nothing is deleted.
    ''' </summary>
    Private Sub btnDeleteDT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteDT.Click

        Dim objRow As DataRow
        Dim dt As DataTable
        Dim sDBList As String = String.Empty

        If lstCurrentTypes.SelectedIndex < 0 Then
            MessageBox.Show(My.Resources.Resources.DeleteDisplayMustSelectOnAudit, My.Resources.Resources.DeleteDisplayMustHaveOneTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        'DO NOT ALLOW THEM TO DELETE THE ONLY ONE
        If lstCurrentTypes.Items.Count = 1 Then
            MessageBox.Show(My.Resources.Resources.DeleteDisplayMustHaveOne, My.Resources.Resources.DeleteDisplayMustHaveOneTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        Else
            'CHECK IF THE TYPE IS BEING USED, IF YES SEND A MESSAGE THAT THIS TYPE IS MAKING USE OF ...
            dt = GlobalVariables.objDBManager.AuditDisplayTypeInUse(lstCurrentTypes.Items(lstCurrentTypes.SelectedIndex).value, GlobalVariables.dbConnection.Custom)
            If dt.Rows.Count > 0 Then
                For Each objRow In dt.Rows
                    ' Builds a list with a trailing separator, so two rows "A" and "B" give "A, B,
                    ' ".
                    sDBList = String.Format("{0}{1}, ", sDBList, objRow("AuditDBName"))
                Next

                ' Substring drops the final ", ", turning "A, B, " into "A, B". Rows.Count > 0
                ' ensures the string is at least two characters long here.
                MessageBox.Show(My.Resources.Resources.DeleteDisplayTypeAudit & vbCrLf & vbCrLf & sDBList.Substring(0, sDBList.Length - 2), My.Resources.Resources.DeleteDisplayMustHaveOneTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            Else
                'ASK THE USER IF HE IS SURE ABOUT THE DELETION
                If MessageBox.Show(String.Format("{0} {1}", My.Resources.Resources.DeleteDisplayTypeQues, lstCurrentTypes.Text), My.Resources.Resources.DeleteDisplayTypeQuesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                    'IF CURRENT IS THE SAME AS WE ARE DELETING ...SWITCH TO A DIFF ONE...
                    If iCurrentDisplay = lstCurrentTypes.Items(lstCurrentTypes.SelectedIndex).value Then
                        ' Clearing bchanges keeps the tab GotFocus handlers from calling
                        ' btnSave_Click for the display being deleted.
                        bchanges = False
                    End If

                    'DELETE THE SELECTED DISPLAY TYPE AND REPOPULATE THE TWO COMBOS
                    With AbstractPlusMDI
                        ' The MDI parent shows a wait cursor and a marquee progress bar while the
                        ' delete runs; the block after the repopulate restores both.
                        .Cursor = Cursors.WaitCursor
                        .tsStatus.Text = My.Resources.Resources.StatusLabelDeletingDisplay
                        .ProgressBar.Style = ProgressBarStyle.Marquee
                        .ProgressBar.Visible = True
                    End With

                    GlobalVariables.objDisplayHandler.DeleteDisplay(CType(lstCurrentTypes.Items(lstCurrentTypes.SelectedIndex).value, Integer))

                    ' Both the combo and the list are refilled from the custom database so neither
                    ' still shows the deleted entry.
                    General.PopulateDisplayTypes(cboDisplay, 2, GlobalVariables.dbConnection.Custom, True, 0)
                    General.PopulateDisplayTypes(lstCurrentTypes, 2, GlobalVariables.dbConnection.Custom, True, 0)

                    With AbstractPlusMDI
                        .tsStatus.Text = My.Resources.Resources.StatusLabelDisplayDeleted
                        .ProgressBar.Style = ProgressBarStyle.Continuous
                        .ProgressBar.Visible = False
                        .Cursor = Cursors.Default
                    End With

                End If
            End If
        End If

        ' Reached after the confirmation prompt whether the user answered Yes or No; it is skipped
        ' only by the earlier Returns. The reset to the first display and the three reloads follow
        ' from that.
        AbstractPlusMDI.Cursor = Cursors.WaitCursor

        ' Index 0 assumes the repopulated combo holds at least one entry. The single-item guard
        ' above keeps one type from being deleted.
        cboDisplay.SelectedIndex = 0

        LoadAllFields()
        LoadSelectedCriticalFields()
        LoadEditsetConfig()

        AbstractPlusMDI.Cursor = Cursors.Default

    End Sub


#End Region

#Region "Define Fields"

    ''' <summary>
    ''' Moves every defined field out of lstSelectedDF after confirmation. Matching critical-field
    ''' entries are dropped from both critical lists first. Tab-prefixed entries go to lstSectionDF,
    ''' and the rest go to lstAvailableDF.
    ''' </summary>
    Private Sub btnClearDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearDF.Click

        Dim i As Int32
        Dim j As Int32
        Dim lSelectedItem As ListItem
        Dim tmpList As ListBox
        Dim lstDest As ListBox
        Dim tmpStr As String

        If MessageBox.Show(My.Resources.Resources.ClearFieldsWarning, My.Resources.Resources.ClearFieldsWarningTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = MsgBoxResult.Yes Then

            bchanges = True

            AbstractPlusMDI.Cursor = Cursors.WaitCursor

            'ensure all fields are selected in the left panel.
            For i = 0 To lstSelectedDF.Items.Count - 1
                ' Selecting every item first lets the loop below walk SelectedItems as the whole
                ' list.
                lstSelectedDF.SetSelected(i, True)
            Next

            For Each lSelectedItem In lstSelectedDF.SelectedItems

                'remove from the critical fields...
                For j = 0 To lstSelectedCF.Items.Count - 1
                    ' A critical field matches when its Value equals GetListItemsText of the
                    ' defined field's Value with "n". Exit For stops after the first removal,
                    ' because removing shifts the indexes the loop is counting.
                    If lstSelectedCF.Items(j).Value = GetListItemsText(lSelectedItem.Value, "n") Then
                        lstSelectedCF.Items.Remove(lstSelectedCF.Items(j))
                        Exit For
                    End If
                Next

                'remove from the available
                For j = 0 To lstAvailableCF.Items.Count - 1
                    If lstAvailableCF.Items(j).Value = GetListItemsText(lSelectedItem.Value, "n") Then
                        lstAvailableCF.Items.Remove(lstAvailableCF.Items(j))
                        Exit For
                    End If
                Next

            Next

            For j = 0 To lstSelectedDF.Items.Count - 1
                tmpStr = lstSelectedDF.Items(j).ToString()
                ' Entries whose display text starts with a tab are sent to lstSectionDF rather
                ' than lstAvailableDF.
                If tmpStr.Substring(0, 1) = vbTab Then
                    tmpList = lstSelectedDF
                    lstDest = lstSectionDF

                    AddRemoveListItems(tmpList, lstDest, False, False, False)

                    lstSectionDF = lstDest
                    lstSelectedDF = tmpList

                    ' Stops the walk once the list is emptied, since the upper bound was fixed
                    ' when the loop began.
                    If lstSelectedDF.Items.Count <= 0 Then
                        Exit For
                    End If
                End If
            Next

            tmpList = lstSelectedDF
            lstDest = lstAvailableDF

            ' Whatever is left in lstSelectedDF after the tab-prefixed pass goes to
            ' lstAvailableDF. This is the only call here that passes True as the last flag.
            AddRemoveListItems(tmpList, lstDest, False, False, True)

            lstAvailableDF = lstDest
            lstSelectedDF = tmpList

            AbstractPlusMDI.Cursor = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Clears the selected critical fields after confirmation by selecting all of them and handing
    ''' lstSelectedCF and lstAvailableCF to AddRemoveListItems.
    ''' </summary>
    Private Sub btnClearCF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearCF.Click

        Dim i As Int32
        Dim tmpList As ListBox
        Dim lstDest As ListBox

        If MessageBox.Show(My.Resources.Resources.ClearFieldsWarning, My.Resources.Resources.ClearFieldsWarningTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = MsgBoxResult.Yes Then

            bchanges = True

            AbstractPlusMDI.Cursor = Cursors.WaitCursor

            'ensure all fields are selected in the left panel.
            For i = 0 To lstSelectedCF.Items.Count - 1
                lstSelectedCF.SetSelected(i, True)
            Next

            tmpList = lstSelectedCF
            lstDest = lstAvailableCF

            AddRemoveListItems(tmpList, lstDest, False, False, False)

            lstAvailableCF = lstDest
            lstSelectedCF = tmpList

            AbstractPlusMDI.Cursor = Cursors.Default

        End If

    End Sub

#End Region

#Region "Edits Tab"

    ''' <summary>
    ''' Converts the Edits-tab check boxes and each grid row into option numbers and stores them on
    ''' the shared edit set. It then saves the options for iCurrentDisplay when a display is
    ''' selected. cboEDITSet must have a selection, because its SelectedIndex is used directly.
    ''' </summary>
    Private Sub SaveEditOptions()

        Dim i As Integer, j As String
        Dim iOption As Integer = 0
        Dim userOption As Integer
        Dim objEditException As Edit
        Dim lstEditException As New List(Of Edit)
        Dim iEDITSOptions As Integer
        Dim lSelectedItem As ListItem
        Dim sSelectedItem As String = String.Empty
        Dim objEditPref As EditsetPreference

        AbstractPlusMDI.Cursor = Cursors.WaitCursor

        'construct string of the selected critical fields list
        For Each lSelectedItem In lstSelectedCF.Items
            sSelectedItem = String.Format("{0}{1}|", sSelectedItem, lSelectedItem.Value)
        Next

        'FILL IN THE NEW 3 OPTIONS AND WRITE THAT TO THE DB....

        '1.Seer1977
        If chkSEER77.Checked = True Then
            ' iEDITSOptions is a bit mask: 1, 2 and 4 for the three check boxes, so all three
            ' checked gives 7 and none gives 0.
            iEDITSOptions = 1
        End If

        '2.Seer2000
        If chkSEER2000.Checked = True Then
            iEDITSOptions += 2
        End If

        '4.AJCC
        If chkAJCC.Checked = True Then
            iEDITSOptions += 4
        End If

        objEditPref = GlobalVariables.objEditsetPref
        ' These three take the full CheckState value, while the skip and suppress settings below
        ' take Boolean Checked.
        objEditPref.RunOnOpen = chkRunEditsOpen.CheckState
        objEditPref.RunOnSave = chkRunEditsSave.CheckState
        objEditPref.SuppressInit = chkSuppressInit.CheckState

        If chkEmpty.Checked = True Then
            iOption = 1
        End If
        If chkFailed.Checked = True Then
            iOption += 2
        End If

        '5.Warnings
        If chkWarnings.Checked = True Then
            iOption += 128
        End If

        objEditPref.SkipEmpty = chkEmpty.Checked
        objEditPref.SkipFail = chkFailed.Checked
        objEditPref.SuppressWarning = chkWarnings.Checked

        objEditPref.EditsetName = cboEDITSet.Items(cboEDITSet.SelectedIndex).Text


        With tblIndividualEDITS

            ' Grid columns: 0 is the edit name; 1 through 6 map to options 512, 8, skip-empty bit
            ' 1, skip-fail bit 2, warning bit 128, and 0. The later column checks overwrite
            ' earlier ones.
            For i = 0 To .RowCount - 1

                'reset the edit option
                iOption = 1

                userOption = 0

                'check if the edit is disabled
                If .Rows(i).Cells(1).Value = True Then
                    ' Column 2 is tested after column 1, so if both are True the row gets 8.
                    iOption = 512
                End If

                'check if the edit is to be suppressed
                If .Rows(i).Cells(2).Value = True Then
                    iOption = 8
                End If

                'check if the edit is to skip on empty
                If .Rows(i).Cells(3).Value = True Then
                    ' Columns 3 to 5 are ORed together, so skip-empty plus suppress-warning gives
                    ' userOption 1 Or 128 = 129.
                    userOption = userOption Or 1
                End If

                'check if the edit is to skip on fail
                If .Rows(i).Cells(4).Value = True Then
                    userOption = userOption Or 2
                End If

                'check if the edit is to suppress warning
                If .Rows(i).Cells(5).Value = True Then
                    userOption = userOption Or 128
                End If

                'if the edit is in "No Skip" mode, then iOption is zero
                If .Rows(i).Cells(6).Value = True Then
                    ' A True column 6 forces 0, which the check below then leaves untouched.
                    iOption = 0
                End If

                'Validate userOption
                If iOption <> 0 AndAlso userOption <> 0 Then
                    ' Any set user bit replaces the base option. For example, with column 1 and
                    ' column 3 both True, 512 becomes 1; with only column 1 True, userOption is 0
                    ' and 512 stays.
                    iOption = userOption
                End If

                ' The edit collection is walked by edit name. There is no Exit For, so every edit
                ' whose name matches the row gets the option.
                For Each j In GlobalVariables.objEdset.Edits.Keys

                    ' Matches the row to edits by comparing the column-0 text with EditName.
                    If .Rows(i).Cells(0).Value = GlobalVariables.objEdset.Edits(j).EditName Then

                        GlobalVariables.objEdset.Edits(j).EditOption = iOption

                        'If this is not disabled (512), then create an exception to be saved on DB
                        If iOption <> 512 Then
                            objEditException = New Edit
                            objEditException.EditName = GlobalVariables.objEdset.Edits(j).EditName
                            objEditException.EditOption = GlobalVariables.objEdset.Edits(j).EditOption
                            lstEditException.Add(objEditException)
                        End If

                    End If

                Next

            Next

        End With

        'Set the edit exception in EDITSET object
        GlobalVariables.objEdset.EditsetExceptions = lstEditException

        'WRITE EDITS OPTION TO REFERENCE DB for ALL RECORDS.
        If cboDisplay.SelectedIndex > -1 Then
            ' Saving depends on cboDisplay having a selection, but the display id passed is
            ' iCurrentDisplay, not the combo's value.
            GlobalVariables.objDisplayHandler.SaveEditsetOptions(iEDITSOptions, iCurrentDisplay, objEditPref, True, False, False)
        End If

        AbstractPlusMDI.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' For any column after the name column, two column changes are queued: first to the column on
    ''' the left, then back to the clicked one. Each change sets the current cell and starts
    ''' editing.
    ''' </summary>
    Private Sub tblIndividualEDITS_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tblIndividualEDITS.CellClick

        With tblIndividualEDITS
            If .CurrentCell.ColumnIndex > 0 Then
                ' Both calls read the same CurrentCell, because BeginInvoke defers the actual
                ' moves until this handler has returned.
                ChangeColumnIndex(.CurrentCell.ColumnIndex - 1)
                ChangeColumnIndex(.CurrentCell.ColumnIndex)
            End If
        End With

    End Sub

    Private Sub tblIndividualEDITS_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tblIndividualEDITS.SelectionChanged

        ' Enforces the grid's exclusivity rules on the current row. Columns 1, 2 and 6 each clear
        ' all other option columns. Columns 3 to 5 may combine, but they clear 1, 2 and 6.
        If bSetup = False Then bchanges = True

        With tblIndividualEDITS
            If .CurrentCell.ColumnIndex = 1 And .Rows(.CurrentRow.Index).Cells(1).Value = True Then
                .Rows(.CurrentRow.Index).Cells(2).Value = False
                .Rows(.CurrentRow.Index).Cells(3).Value = False
                .Rows(.CurrentRow.Index).Cells(4).Value = False
                .Rows(.CurrentRow.Index).Cells(5).Value = False
                .Rows(.CurrentRow.Index).Cells(6).Value = False
            ElseIf .CurrentCell.ColumnIndex = 2 And .Rows(.CurrentRow.Index).Cells(2).Value = True Then
                .Rows(.CurrentRow.Index).Cells(1).Value = False
                .Rows(.CurrentRow.Index).Cells(3).Value = False
                .Rows(.CurrentRow.Index).Cells(4).Value = False
                .Rows(.CurrentRow.Index).Cells(5).Value = False
                .Rows(.CurrentRow.Index).Cells(6).Value = False
            ElseIf (.CurrentCell.ColumnIndex = 3 Or .CurrentCell.ColumnIndex = 4 Or tblIndividualEDITS.CurrentCell.ColumnIndex = 5) And (.Rows(.CurrentRow.Index).Cells(3).Value = True Or .Rows(.CurrentRow.Index).Cells(4).Value = True Or .Rows(.CurrentRow.Index).Cells(5).Value = True) Then
                .Rows(.CurrentRow.Index).Cells(1).Value = False
                .Rows(.CurrentRow.Index).Cells(2).Value = False
                .Rows(.CurrentRow.Index).Cells(6).Value = False
            ElseIf .CurrentCell.ColumnIndex = 6 And .Rows(.CurrentRow.Index).Cells(6).Value = True Then
                .Rows(.CurrentRow.Index).Cells(1).Value = False
                .Rows(.CurrentRow.Index).Cells(2).Value = False
                .Rows(.CurrentRow.Index).Cells(3).Value = False
                .Rows(.CurrentRow.Index).Cells(4).Value = False
                .Rows(.CurrentRow.Index).Cells(5).Value = False
            End If

            ' A row left with every option column False falls back to column 1, so SaveEditOptions
            ' gives it 512.
            If .Rows(.CurrentRow.Index).Cells(2).Value = False AndAlso .Rows(.CurrentRow.Index).Cells(3).Value = False AndAlso .Rows(.CurrentRow.Index).Cells(4).Value = False AndAlso .Rows(.CurrentRow.Index).Cells(5).Value = False AndAlso .Rows(.CurrentRow.Index).Cells(6).Value = False AndAlso .Rows(.CurrentRow.Index).Cells(1).Value = False Then
                .Rows(.CurrentRow.Index).Cells(1).Value = True
            End If

            .Refresh()
        End With

    End Sub

    Public Delegate Sub SetColumnIndex(ByVal i As Integer)

    ''' <summary>
    ''' Nothing is queued while the current cell is in the last column. That includes a click on the
    ''' last column, which skips both queued moves from the CellClick handler.
    ''' </summary>
    Private Sub ChangeColumnIndex(ByRef iIndex As Integer)

        If tblIndividualEDITS.CurrentCell.ColumnIndex <> tblIndividualEDITS.Columns.Count - 1 Then

            Dim objdel As New SetColumnIndex(AddressOf Mymethod)

            ' BeginInvoke posts Mymethod to the grid's message queue, so the cell change runs
            ' after the current event finishes rather than inside it.
            tblIndividualEDITS.BeginInvoke(objdel, New Object() {iIndex})

        End If

    End Sub

    Private Sub Mymethod(ByVal columnIndex As Integer)

        ' Runs through the queued delegate: it moves the current cell within the current row and
        ' starts editing with the contents selected.
        tblIndividualEDITS.CurrentCell = tblIndividualEDITS.CurrentRow.Cells(columnIndex)
        tblIndividualEDITS.BeginEdit(True)

    End Sub

    ''' <summary>
    ''' Leaving the edit-set combo saves the options under the selected name and then reloads the
    ''' configuration. This is skipped during setup.
    ''' </summary>
    Private Sub cboEDITSet_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboEDITSet.LostFocus

        If bSetup = False Then
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            SaveEditOptions()
            LoadEditsetConfig()
            AbstractPlusMDI.Cursor = Cursors.Default
        End If

    End Sub

#End Region

#Region "Define Fields"

    Private Sub lstAvailableDF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAvailableDF.Click
        ' Clicking one source list clears the selection in the other, so only one list keeps
        ' selected items.
        lstSectionDF.SelectedItems.Clear()
    End Sub

    Private Sub lstSectionDF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSectionDF.Click
        lstAvailableDF.SelectedItems.Clear()
    End Sub

#End Region

#Region "EditPref Tab"

    Private Sub chkAJCC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAJCC.CheckedChanged
        ' Each of these check-box handlers only marks pending changes, unless bSetup shows the
        ' form is loading values.
        If bSetup = False Then bchanges = True
    End Sub

    Private Sub chkEmpty_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEmpty.CheckedChanged
        If bSetup = False Then bchanges = True
    End Sub

    Private Sub chkFailed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFailed.CheckedChanged
        If bSetup = False Then bchanges = True
    End Sub

    Private Sub chkRunEditsOpen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRunEditsOpen.CheckedChanged
        If bSetup = False Then bchanges = True
    End Sub

    Private Sub chkRunEditsSave_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRunEditsSave.CheckedChanged
        If bSetup = False Then bchanges = True
    End Sub

    Private Sub chkSEER2000_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSEER2000.CheckedChanged
        If bSetup = False Then bchanges = True
    End Sub

    Private Sub chkSEER77_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSEER77.CheckedChanged
        If bSetup = False Then bchanges = True
    End Sub

    Private Sub chkWarnings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWarnings.CheckedChanged
        If bSetup = False Then bchanges = True
    End Sub

    Private Sub TabIndvEdits_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabIndvEdits.TextChanged
        If bSetup = False Then bchanges = True
    End Sub

#End Region

#Region "Audit Tab"

    Private Sub chkAudit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAudit.CheckedChanged
        If bSetup = False Then bchanges = True
    End Sub

    Private Sub chkAuditText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAuditText.CheckedChanged
        If bSetup = False Then bchanges = True
    End Sub

#End Region

#Region "DataBase Functions"

    ''' <summary>
    ''' Closes an open audit connection, sets the full audit database name, and reopens through the
    ''' audit connection string. The name is set before the open call.
    ''' </summary>
    Private Sub connectToDB(ByVal sDBFileName As String)

        If GlobalVariables.dbConnection.Audit.State = ConnectionState.Open Then GlobalVariables.dbConnection.Audit.Close()

        ' IndexOf returns -1 when ".mdb" is absent, so "Audit" becomes "Audit.mdb" and "Audit.mdb"
        ' is kept. A name that starts with ".mdb" (index 0) also gets the suffix added.
        If sDBFileName.IndexOf(".mdb", 0) < 1 Then
            GlobalVariables.g_strAuditDBNameFull = sDBFileName & ".mdb"
        Else
            GlobalVariables.g_strAuditDBNameFull = sDBFileName
        End If

        GlobalVariables.objDatamanager.OpenDatabaseConnection(GlobalVariables.g_AuditConnString)

    End Sub

#End Region

#Region "Events"

    Private Sub TabCFields_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabCFields.GotFocus
        ' Entering any of these tabs autosaves through btnSave_Click when changes are pending.
        If bchanges = True Then btnSave_Click(sender, e)
    End Sub

    Private Sub TabDFields_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabDFields.GotFocus
        If bchanges = True Then btnSave_Click(sender, e)
    End Sub

    Private Sub TabEConfig_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabEConfig.GotFocus
        If bchanges = True Then btnSave_Click(sender, e)
    End Sub

    Private Sub TabDType_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabDType.GotFocus
        If bchanges = True Then btnSave_Click(sender, e)
    End Sub

    Private Sub TabEOptions_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabEOptions.GotFocus
        If bchanges = True Then btnSave_Click(sender, e)
    End Sub

#End Region

#Region "Individual EDIT Fixes"

    Private Sub chkSuppressInit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSuppressInit.CheckedChanged
        If bSetup = False Then bchanges = True
    End Sub

    Private Sub chkEDIT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEDIT.CheckedChanged

        ' The check boxes follow the same exclusivity as grid columns 1 to 6. Checking this box,
        ' the suppress box or the no-skip box clears all the others.
        If chkEDIT.CheckState = CheckState.Checked Then
            chkSuppressEDIT.CheckState = CheckState.Unchecked
            chkSkipEmpty.CheckState = CheckState.Unchecked
            chkSkipFail.CheckState = CheckState.Unchecked
            chkSupressWarning.CheckState = CheckState.Unchecked
            chkNoSkips.CheckState = CheckState.Unchecked
        End If

    End Sub

    Private Sub chkSuppressEDIT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSuppressEDIT.CheckedChanged

        If bSetup = False Then bchanges = True

        If chkSuppressEDIT.CheckState = CheckState.Checked Then
            chkEDIT.CheckState = CheckState.Unchecked
            chkSkipEmpty.CheckState = CheckState.Unchecked
            chkSkipFail.CheckState = CheckState.Unchecked
            chkSupressWarning.CheckState = CheckState.Unchecked
            chkNoSkips.CheckState = CheckState.Unchecked
        End If

    End Sub

    Private Sub chkSkipEmpty_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSkipEmpty.CheckedChanged

        If bSetup = False Then bchanges = True

        ' The three skip and warning boxes may be combined; each clears only the edit, suppress
        ' and no-skip boxes.
        If chkSkipEmpty.CheckState = CheckState.Checked Then
            chkEDIT.CheckState = CheckState.Unchecked
            chkSuppressEDIT.CheckState = CheckState.Unchecked
            chkNoSkips.CheckState = CheckState.Unchecked
        End If

    End Sub

    Private Sub chkSkipFail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSkipFail.CheckedChanged

        If bSetup = False Then bchanges = True

        If chkSkipFail.CheckState = CheckState.Checked Then
            chkEDIT.CheckState = CheckState.Unchecked
            chkSuppressEDIT.CheckState = CheckState.Unchecked
            chkNoSkips.CheckState = CheckState.Unchecked
        End If

    End Sub

    Private Sub chkSupressWarning_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSupressWarning.CheckedChanged

        If bSetup = False Then bchanges = True

        If chkSupressWarning.CheckState = CheckState.Checked Then
            chkEDIT.CheckState = CheckState.Unchecked
            chkSuppressEDIT.CheckState = CheckState.Unchecked
            chkNoSkips.CheckState = CheckState.Unchecked
        End If

    End Sub

    Private Sub chkNoSkips_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNoSkips.CheckedChanged

        If bSetup = False Then bchanges = True

        If chkNoSkips.CheckState = CheckState.Checked Then
            chkEDIT.CheckState = CheckState.Unchecked
            chkSuppressEDIT.CheckState = CheckState.Unchecked
            chkSkipEmpty.CheckState = CheckState.Unchecked
            chkSkipFail.CheckState = CheckState.Unchecked
            chkSupressWarning.CheckState = CheckState.Unchecked
        End If

    End Sub

    ''' <summary>
    ''' Requires at least one of the six check boxes to be checked, then copies all six states into
    ''' columns 1 to 6 of every row whose name cell is selected.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApply.Click

        Dim i As Integer
        Dim h As Boolean

        If (chkEDIT.CheckState <> CheckState.Checked AndAlso chkSuppressEDIT.CheckState <> CheckState.Checked AndAlso chkSkipEmpty.CheckState <> CheckState.Checked AndAlso chkSkipFail.CheckState <> CheckState.Checked AndAlso chkSupressWarning.CheckState <> CheckState.Checked AndAlso chkNoSkips.CheckState <> CheckState.Checked) Then
            h = False
        Else
            h = True
        End If

        If h = False Then
            MessageBox.Show(My.Resources.Resources.IndvEDITMessage, My.Resources.Resources.IndvEDITMessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        With tblIndividualEDITS
            For i = 0 To .RowCount - 1
                ' Only the column-0 cell's selection is tested, so a row selected only in other
                ' columns is not changed.
                If .Item(0, i).Selected = True Then
                    .Item(1, i).Value = chkEDIT.Checked
                    .Item(2, i).Value = chkSuppressEDIT.Checked
                    .Item(3, i).Value = chkSkipEmpty.Checked
                    .Item(4, i).Value = chkSkipFail.Checked
                    .Item(5, i).Value = chkSupressWarning.Checked
                    .Item(6, i).Value = chkNoSkips.Checked
                End If
            Next
        End With

    End Sub

#End Region

#Region " Help Files "

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens the help file configured on the shared help provider at topic id "116".
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "116")
    End Sub

#End Region

End Class
