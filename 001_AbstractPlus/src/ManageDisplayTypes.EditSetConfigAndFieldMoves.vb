' Loads the edit-set settings for a display type and handles the buttons that move data fields and
' critical fields between list boxes and that add or copy display types. LoadEditsetConfig reads
' stored options and per-edit exceptions through objDisplayHandler and the edit configuration
' through objEditHelper, then sets the checkboxes, the edit-set combo and the per-edit grid. The
' field-move handlers keep lstAvailableCF in step with the selected data fields by matching the
' "n" part of each item's value. They also set bchanges, so adding or copying a display first
' offers to save. Adding or copying puts one new ListItem in both cboDisplay and lstCurrentTypes
' and then reloads fields and edit settings; the copy path sets iCurrentDisplay first, which
' LoadEditsetConfig reads to fetch that display's exceptions.
Imports AbstractPlus.ShowMessages

Partial Public Class ManageDisplayTypes
    Inherits System.Windows.Forms.Form

#Region "Editsets and Edits"

    ''' <summary>
    ''' Fills cboEDITSet, the option checkboxes and tblIndividualEDITS for the display named in
    ''' cboDisplay. The steps run in a fixed order: stored options set the checkboxes and the chosen
    ''' edit set, the edit configuration is loaded into mobjEdset, the grid is filled from each
    ''' edit's option bits, and saved exceptions then overwrite grid cells. Any exception is logged
    ''' and shown, not raised.
    ''' </summary>
    Private Sub LoadEditsetConfig(Optional ByVal blnNewDisplay As Boolean = False)
        Try
            ' bSetup stays True while controls are set from stored data; it goes back to False
            ' only at the end of the Try block.
            bSetup = True

            'get all known edsets
            cboEDITSet.Items.Clear()

            Dim i As Integer

            ' Each name serves as both display text and value, so the FindString call further down
            ' matches on the edit-set name itself.
            Dim objList As Generic.List(Of String) = objEditHelper.GetEditsetNamesList

            'add them to the checklistbox 
            For i = 0 To objList.Count - 1
                Dim litem As New ListItem
                litem.Text = objList.Item(i) 'display
                litem.Value = objList.Item(i)  'name
                cboEDITSet.Items.Add(litem)
            Next i

            ' Setting Sorted after the items are added reorders them alphabetically, so combo
            ' indexes no longer follow the order of objList.
            cboEDITSet.Sorted = True

            Dim m As Integer
            ' Exceptions are read only when a display is selected in cboDisplay, keyed by
            ' iCurrentDisplay; a new display gets an empty table, which sends the grid code below
            ' to its default branch.
            Dim tblEditExceptions As DataTable
            Dim tblEDITsetOptions As DataTable

            'load up the edit configuration grid with all the defained edits and then remove the bad ones
            If cboDisplay.SelectedIndex > -1 Then
                'get the edits saved from before as exceptions
                tblEditExceptions = objDisplayHandler.GetEditExceptions(iCurrentDisplay)

            Else
                'when creating a new display then there wont be exceptions
                tblEditExceptions = New DataTable
            End If

            'get the options for this edit
            tblEDITsetOptions = objDisplayHandler.GetEditsetOptions(cboDisplay.Text, g_lDisplayType)

            ' g_lDisplayID is replaced here with the default display type, and the edit-set
            ' preference is read for that ID, not for the display being edited.
            g_lDisplayID = objEditHelper.DBManager.GetDefaultDisplayType()

            objEDITsetPref = objEditHelper.GetEditsetPreference(g_lDisplayID)

            ' When exactly one edit set exists, it becomes the default whatever the stored
            ' preference says; otherwise the preference's name is used.
            If objList.Count = 1 Then
                DefaultDispalySet = objList.Item(0)

            Else
                DefaultDispalySet = objEDITsetPref.EditsetName
            End If


            ' Each options row sets every control again, so when several rows come back the last
            ' one wins; with no rows the controls keep their current state.
            For Each MyRow As DataRow In tblEDITsetOptions.Rows
                ' CSCalculation acts as a bit set: 1 checks SEER77, 2 checks SEER2000 and 4 checks
                ' AJCC. For example, 5 = 1 + 4 checks SEER77 and AJCC and clears SEER2000. A value
                ' outside 0 to 7 matches no branch and leaves all three boxes as they were.
                Dim ceditset = MyRow("CSCalculation")

                If ceditset = 0 Then
                    chkSEER77.CheckState = CheckState.Unchecked
                    chkSEER2000.CheckState = CheckState.Unchecked
                    chkAJCC.CheckState = CheckState.Unchecked

                ElseIf ceditset = 1 Then
                    chkSEER77.CheckState = CheckState.Checked
                    chkSEER2000.CheckState = CheckState.Unchecked
                    chkAJCC.CheckState = CheckState.Unchecked

                ElseIf ceditset = 2 Then
                    chkSEER2000.CheckState = CheckState.Checked
                    chkSEER77.CheckState = CheckState.Unchecked
                    chkAJCC.CheckState = CheckState.Unchecked

                ElseIf ceditset = 3 Then
                    chkSEER77.CheckState = CheckState.Checked
                    chkSEER2000.CheckState = CheckState.Checked
                    chkAJCC.CheckState = CheckState.Unchecked

                ElseIf ceditset = 4 Then
                    chkAJCC.CheckState = CheckState.Checked
                    chkSEER77.CheckState = CheckState.Unchecked
                    chkSEER2000.CheckState = CheckState.Unchecked

                ElseIf ceditset = 5 Then
                    chkSEER77.CheckState = CheckState.Checked
                    chkAJCC.CheckState = CheckState.Checked
                    chkSEER2000.CheckState = CheckState.Unchecked
                ElseIf ceditset = 6 Then
                    chkSEER2000.CheckState = CheckState.Checked
                    chkAJCC.CheckState = CheckState.Checked
                    chkSEER77.CheckState = CheckState.Unchecked
                ElseIf ceditset = 7 Then
                    chkSEER77.CheckState = CheckState.Checked
                    chkSEER2000.CheckState = CheckState.Checked
                    chkAJCC.CheckState = CheckState.Checked
                End If

                ' The remaining flags map one to one onto checkboxes. Each column is used directly
                ' as a Boolean, so a DBNull value cannot convert and sends control to the Catch.
                If MyRow("SuppressInit") Then
                    chkSuppressInit.Checked = True
                Else
                    chkSuppressInit.Checked = False
                End If

                If MyRow("SkipEmpty") Then
                    chkEmpty.CheckState = CheckState.Checked
                Else
                    chkEmpty.CheckState = CheckState.Unchecked
                End If

                If MyRow("SkipFail") Then
                    chkFailed.CheckState = CheckState.Checked
                Else
                    chkFailed.CheckState = CheckState.Unchecked
                End If

                If MyRow("SuppressWarn") Then
                    chkWarnings.CheckState = CheckState.Checked
                Else
                    chkWarnings.CheckState = CheckState.Unchecked
                End If

                If MyRow("RunOnOpen") Then
                    chkRunEditsOpen.CheckState = CheckState.Checked
                Else
                    chkRunEditsOpen.CheckState = CheckState.Unchecked
                End If

                If MyRow("RunOnSave") Then
                    chkRunEditsSave.CheckState = CheckState.Checked
                Else
                    chkRunEditsSave.CheckState = CheckState.Unchecked
                End If


                ' FindString matches by prefix, ignoring case, and returns -1 when nothing
                ' matches, which leaves cboEDITSet with no selection.
                cboEDITSet.SelectedIndex = cboEDITSet.FindString(CStr(MyRow("EditSetName")))

            Next

            ' mrpEdits and objEditHelper point to the same helper until a failed load replaces
            ' objEditHelper below.
            mrpEdits = objEditHelper

            ' The configuration is loaded only when the display has stored options; otherwise
            ' mobjEdset keeps what it already held.
            If tblEDITsetOptions.Rows.Count > 0 Then
                ' If the first load fails, a new EditHelper is built from the old one's metafile
                ' name and record layout. It gets a new DataManager with all four connections,
                ' plus the display handler and dictNAACCRLayout, and the load is tried once more;
                ' the result of the second try is not checked.
                If Not mrpEdits.LoadConfiguration(Me.mobjEdset, objEDITsetPref, False) Then
                    objEditHelper = New EditHelper.EditHelper(objEditHelper.MetafileName, objEditHelper.EditRecordlayout)
                    objEditHelper.DBManager = New DAL.DataManager
                    objEditHelper.DBManager.conAbsPlus = dbConnection.AbsPlus
                    objEditHelper.DBManager.conMaster = dbConnection.Master
                    objEditHelper.DBManager.conCustom = dbConnection.Custom
                    objEditHelper.DBManager.conLocal = dbConnection.Local
                    objEditHelper.DisplayManager = objDisplayHandler
                    objEditHelper.Recordlayout = dictNAACCRLayout
                    mrpEdits = objEditHelper
                    mrpEdits.LoadConfiguration(Me.mobjEdset, objEDITsetPref, False)

                End If
            End If

            ' Shows the edit set's name and edit count; a set named X with 120 edits reads "X (120
            ' Edits)".
            lblEditSetIE.Text = String.Format("{0} ({1} Edits)", Me.mobjEdset.Name, Me.mobjEdset.Edits.Count)

            ' The grid is hidden while its rows are rebuilt and shown again once the exceptions
            ' have been applied.
            With Me.tblIndividualEDITS
                .Rows.Clear()
                .Visible = False
                For Each kvpEdit In Me.mobjEdset.Edits
                    Dim objEdit = kvpEdit.Value

                    ' Column 0 holds the edit name, and columns 1 to 6 each hold one EditOption
                    ' bit tested with And, in this order: EditMode, NeverEnabled,
                    ' SkipEditIfAnyFieldFails, SkipEditIfAnyFieldBlankOrFails,
                    ' SuppressWarningsIfEditFails, NoSkip. The exception code below depends on
                    ' these column positions.
                    m = Me.tblIndividualEDITS.Rows.Add(New Object() {objEdit.EditName,
                                                                     IIf(objEdit.EditOption And EDITS50Wrapper.EditOptions.EditMode, True, False),
                                                                     IIf(objEdit.EditOption And EDITS50Wrapper.EditOptions.NeverEnabled, True, False),
                                                                     IIf(objEdit.EditOption And EDITS50Wrapper.EditOptions.SkipEditIfAnyFieldFails, True, False),
                                                                     IIf(objEdit.EditOption And EDITS50Wrapper.EditOptions.SkipEditIfAnyFieldBlankOrFails, True, False),
                                                                     IIf(objEdit.EditOption And EDITS50Wrapper.EditOptions.SuppressWarningsIfEditFails, True, False),
                                                                     IIf(objEdit.EditOption And EDITS50Wrapper.EditOptions.NoSkip, True, False)})

                    objEdit = Nothing
                Next

                ' Each saved exception is matched to the first grid row with the same EditName,
                ' and its flags are applied in a fixed order so that later flags win. For example,
                ' with Suppress and SkipEmpty both True, column 2 is set first, then SkipEmpty
                ' clears it and sets column 3. Exceptions that name no grid row are ignored.
                If Not tblEditExceptions Is Nothing And tblEditExceptions.Rows.Count > 0 Then
                    For Each MyRow As DataRow In tblEditExceptions.Rows
                        For m = 0 To .RowCount - 1
                            If .Rows.Item(m).Cells(0).Value = MyRow("EditName") Then
                                ' Suppress keeps only column 2 and clears every other option
                                ' column.
                                If MyRow("Suppress") Then
                                    .Rows.Item(m).Cells(2).Value = True
                                    .Rows.Item(m).Cells(1).Value = False
                                    .Rows.Item(m).Cells(3).Value = False
                                    .Rows.Item(m).Cells(4).Value = False
                                    .Rows.Item(m).Cells(5).Value = False
                                    .Rows.Item(m).Cells(6).Value = False
                                End If
                                ' SkipEmpty, SkipFail and SuppressWarn each set their own column
                                ' and clear columns 1, 2 and 6 but not each other's, so any of the
                                ' three can be combined.
                                If MyRow("SkipEmpty") Then
                                    .Rows.Item(m).Cells(3).Value = True
                                    .Rows.Item(m).Cells(1).Value = False
                                    .Rows.Item(m).Cells(2).Value = False
                                    .Rows.Item(m).Cells(6).Value = False
                                End If
                                If MyRow("SkipFail") Then
                                    .Rows.Item(m).Cells(4).Value = True
                                    .Rows.Item(m).Cells(1).Value = False
                                    .Rows.Item(m).Cells(2).Value = False
                                    .Rows.Item(m).Cells(6).Value = False
                                End If
                                If MyRow("SuppressWarn") Then
                                    .Rows.Item(m).Cells(5).Value = True
                                    .Rows.Item(m).Cells(1).Value = False
                                    .Rows.Item(m).Cells(2).Value = False
                                    .Rows.Item(m).Cells(6).Value = False
                                End If
                                ' NoSkip runs last, so when it is True only column 6 is left set,
                                ' whatever the earlier flags did.
                                If MyRow("NoSkip") Then
                                    .Rows.Item(m).Cells(6).Value = True
                                    .Rows.Item(m).Cells(1).Value = False
                                    .Rows.Item(m).Cells(2).Value = False
                                    .Rows.Item(m).Cells(3).Value = False
                                    .Rows.Item(m).Cells(4).Value = False
                                    .Rows.Item(m).Cells(5).Value = False
                                End If
                                ' Exit For stops at the first matching row; a later grid row with
                                ' the same name is not updated.
                                Exit For
                            End If
                        Next
                    Next
                Else
                    ' Without exceptions, every row is reset to column 1 only, which replaces the
                    ' values read from EditOption above.
                    For m = 0 To .RowCount - 1
                        .Rows.Item(m).Cells(1).Value = True
                        .Rows.Item(m).Cells(2).Value = False
                        .Rows.Item(m).Cells(3).Value = False
                        .Rows.Item(m).Cells(4).Value = False
                        .Rows.Item(m).Cells(5).Value = False
                        .Rows.Item(m).Cells(6).Value = False
                    Next
                End If

                .Visible = True

            End With 'tblIndividualEdits

            bSetup = False
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.LoadEditsetConfig", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' The user can change cboDisplay only on the first tab; on other tabs the combo is disabled
    ''' and shows a no-entry cursor. Every tab change reloads all fields, the critical fields and
    ''' the edit configuration, in that order.
    ''' </summary>
    Private Sub tabManageDT_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        With cboDisplay
            If tabManageDT.SelectedIndex = 0 Then
                .Enabled = True
                .Cursor = Cursors.Default
            Else
                .Enabled = False
                .Cursor = Cursors.No
            End If
        End With

        LoadAllFields()
        LoadSelectedCriticalFields()
        LoadEditsetConfig()
    End Sub 'tabManageDT_SelectedIndexChanged
    ''' <summary>
    ''' Moves the selection into lstSelectedDF, from lstAvailableDF when it has a selection and
    ''' otherwise from lstSectionDF. A data field added this way also gets an entry at the top of
    ''' lstAvailableCF, whose value is the "n" part of the field's value.
    ''' </summary>
    Private Sub btnRightDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRightDF.Click
        Try
            If lstAvailableDF.SelectedItems.Count = 0 And lstSectionDF.SelectedItems.Count = 0 Then Exit Sub 'something must be selected to procced

            If lstAvailableDF.SelectedItems.Count > 0 Then
                Dim iItem As Integer

                'Need to check the item that was selected for a project
                'Validate project name
                Dim strSelection As String
                With lstAvailableDF
                    ' Text from the first "[" onward is dropped, along with the one character
                    ' before it; "Project12 Site [x]" becomes "Project12 Site". Only the item at
                    ' SelectedIndex is checked.
                    iItem = .Items.Item(.SelectedIndex).text.ToString.IndexOf("[")
                    If iItem >= 0 Then
                        strSelection = .Items.Item(.SelectedIndex).text.ToString.Trim.Substring(0, iItem - 1)
                    Else
                        strSelection = .Items.Item(.SelectedIndex).text.ToString.Trim
                    End If
                End With

                ' Any text containing "PROJECT", in any case, is treated as a project field. The
                ' number is read from position 7 up to the first space, so "Project12 Site" gives
                ' 12; text of another shape makes Substring or CInt throw, and the Catch reports
                ' it.
                If strSelection.ToUpper.IndexOf("PROJECT") >= 0 Then
                    Dim lProjectNum As Integer = CInt(strSelection.Substring(7, strSelection.IndexOf(" ") - 7))

                    Dim strProject As String = objDisplayHandler.GetProjectName(lProjectNum)
                    ' A project with no stored name stops the move entirely, and nothing is added
                    ' to any list.
                    If String.IsNullOrEmpty(strProject) Then
                        MessageBox.Show(String.Format("{0} - {1}", strSelection, My.Resources.AddProjectFieldError),
                                        "Add Project Field",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)

                        Exit Sub
                    Else
                        ' Otherwise the item's "l=" part is set to the project name and its "v="
                        ' part to 1 before the move.
                        SetListItemValues(lstAvailableDF, "l=", True, strProject)
                        SetListItemValues(lstAvailableDF, "v=", True, 1)
                    End If

                End If

                ' Exit For limits this to the first selected item, so when several items are
                ' selected only one critical-field entry is added.
                For Each litem As ListItem In lstAvailableDF.SelectedItems
                    Dim NewListItem As New ListItem
                    NewListItem.Text = litem.Text
                    NewListItem.Value = GetListItemsText(litem.Value, "n")
                    lstAvailableCF.Items.Insert(0, NewListItem)
                    Exit For
                Next

                AddRemoveListItems(lstAvailableDF, lstSelectedDF, True, False, False)
            ElseIf lstSectionDF.SelectedItems.Count > 0 Then
                AddRemoveListItems(lstSectionDF, lstSelectedDF, False, True, False)
            End If
            ' bchanges marks unsaved edits; the add and copy handlers check it and offer to save.
            bchanges = True

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.btnRightDF_Click", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selection out of lstSelectedDF. An entry whose string form starts with a tab goes
    ''' back to lstSectionDF. Otherwise, each selected data field first loses its critical-field
    ''' entry, matched by the "n" part of its value, from both lstSelectedCF and lstAvailableCF, and
    ''' then returns to lstAvailableDF.
    ''' </summary>
    Private Sub btnLeftDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeftDF.Click
        Try
            If lstSelectedDF.SelectedItems.Count = 0 Then Exit Sub

            If lstSelectedDF.SelectedItem.ToString.Substring(0, 1) = vbTab Then
                AddRemoveListItems(lstSelectedDF, lstSectionDF, False, False, False)
            Else
                For Each litem As ListItem In lstSelectedDF.SelectedItems
                    For i As Integer = 0 To lstSelectedCF.Items.Count - 1
                        If lstSelectedCF.Items(i).Value = GetListItemsText(litem.Value, "n") Then
                            ' Exit For follows the removal at once, so the shifted indexes are
                            ' never read; only the first match in each list is removed.
                            lstSelectedCF.Items.Remove(lstSelectedCF.Items(i))
                            Exit For
                        End If
                    Next

                    For i As Integer = 0 To lstAvailableCF.Items.Count - 1
                        If lstAvailableCF.Items(i).Value = GetListItemsText(litem.Value, "n") Then
                            lstAvailableCF.Items.Remove(lstAvailableCF.Items(i))
                            Exit For
                        End If
                    Next
                Next

                AddRemoveListItems(lstSelectedDF, lstAvailableDF, False, False, True)
            End If
            bchanges = True

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.btnLeftDF_Click", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' bchanges is set unconditionally, before the reorder runs; the Down button does the same.
    ''' </summary>
    Private Sub btnUpDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpDF.Click
        bchanges = True
        MoveListItemsUp(lstSelectedDF)
    End Sub

    Private Sub btnDownDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownDF.Click
        bchanges = True
        MoveListItemsDown(lstSelectedDF)
    End Sub
    ''' <summary>
    ''' Critical fields move between lstAvailableCF and lstSelectedCF; entries reach lstAvailableCF
    ''' when btnRightDF_Click adds a data field.
    ''' </summary>
    Private Sub btnRightCF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRightCF.Click
        AddRemoveListItems(lstAvailableCF, lstSelectedCF, False, False, False)
        bchanges = True
    End Sub

    Private Sub btnLeftCF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeftCF.Click
        AddRemoveListItems(lstSelectedCF, lstAvailableCF, False, False, False)
        bchanges = True
    End Sub


    ''' <summary>
    ''' Creates the display type named in txtDisplayTypeName. Pending changes are offered for saving
    ''' first; answering No clears bchanges without saving. The name must be non-empty and unique
    ''' according to objDisplayHandler.
    ''' </summary>
    Private Sub btnAddDT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDT.Click
        Try
            If bchanges Then
                'ask to save changes
                If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    btnSave_Click(sender, e)
                    g_bUpdateDBMwAbs = True
                End If
                bchanges = False
            End If

            If txtDisplayTypeName.Text.Length <= 0 Then
                MessageBox.Show(My.Resources.MissingDisplayNameNew, My.Resources.MissingDisplayNameNewTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            If objDisplayHandler.UniqueDisplayName(txtDisplayTypeName.Text) = False Then
                MessageBox.Show(My.Resources.UniqueDisplayName, My.Resources.UniqueDisplayNameTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            ' The new ID is kept in g_lDisplayID, though LoadEditsetConfig below replaces that
            ' value with the default display type.
            Dim dblDisplayID As Integer = objDisplayHandler.AddDisplay(txtDisplayTypeName.Text, 1)
            g_lDisplayID = dblDisplayID

            ' The same ListItem instance is added to lstCurrentTypes and cboDisplay, and each
            ' control's selection is found by the name read back from objDisplayHandler.
            Dim NewListItem As New ListItem
            NewListItem.Text = txtDisplayTypeName.Text
            NewListItem.Value = dblDisplayID
            lstCurrentTypes.Items.Add(NewListItem)
            lstCurrentTypes.SelectedIndex = lstCurrentTypes.FindString(objDisplayHandler.GetDisplayName(dblDisplayID))

            ' bSetup is raised while the run-on-open and run-on-save defaults are checked, the
            ' same guard LoadEditsetConfig uses while it fills controls.
            bSetup = True
            chkRunEditsOpen.CheckState = CheckState.Checked
            chkRunEditsSave.CheckState = CheckState.Checked
            bSetup = False

            cboDisplay.Items.Add(NewListItem)
            cboDisplay.SelectedIndex = cboDisplay.FindString(objDisplayHandler.GetDisplayName(dblDisplayID))

            txtDisplayTypeName.Text = ""

            ' Fields and edit settings are reloaded for the display just selected in cboDisplay.
            LoadAllFields()
            LoadEditsetConfig(True)
            AbstractPlusMDI.Cursor = Cursors.Default

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.btnAddDT_Click", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try
    End Sub 'btnAddDT_Click


    ''' <summary>
    ''' Copies the display selected in lstCurrentTypes under the name in txtDisplayTypeName, after
    ''' the same save prompt as btnAddDT_Click. Here the name is checked for uniqueness against the
    ''' names in lstCurrentTypes, not through objDisplayHandler.
    ''' </summary>
    Private Sub btnCopyDT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyDT.Click
        Try
            If bchanges Then
                'ask to save changes
                If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    btnSave_Click(sender, e)
                    g_bUpdateDBMwAbs = True
                End If
                bchanges = False
            End If

            If txtDisplayTypeName.Text.Length <= 0 Then
                MessageBox.Show(My.Resources.MissingDisplayNameCopy, My.Resources.MissingDisplayNameNewTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            For Each objList As ListItem In lstCurrentTypes.Items
                If objList.Text = txtDisplayTypeName.Text Then
                    MessageBox.Show(My.Resources.UniqueDisplayName, My.Resources.UniqueDisplayNameTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            Next

            If lstCurrentTypes.SelectedIndex < 0 Then
                MessageBox.Show(My.Resources.MissingDisplayTypeCopy, My.Resources.MissingDisplayNameNewTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If


            ' The copy runs only after the user confirms; answering No still falls through to the
            ' reloads below.
            If MessageBox.Show(String.Format("{0} {1}", My.Resources.CopyDisplayType, lstCurrentTypes.Items.Item(lstCurrentTypes.SelectedIndex).text), My.Resources.CopyDisplayTypeTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                With AbstractPlusMDI
                    .Cursor = Cursors.WaitCursor
                    .tsStatus.Text = My.Resources.StatusLabelCopyingDisplay
                    ' A marquee progress bar runs during CopyDisplay; it is reset below both on
                    ' success and in the Catch.
                    .ProgressBar.Style = ProgressBarStyle.Marquee
                    .ProgressBar.Visible = True
                End With

                ' The source display's ID is read from the selected item's value.
                Dim dblDisplayID As Integer = objDisplayHandler.CopyDisplay(txtDisplayTypeName.Text, CInt((lstCurrentTypes.Items.Item(lstCurrentTypes.SelectedIndex).value)), 1)

                Dim NewListItem As New ListItem
                NewListItem.Text = txtDisplayTypeName.Text
                NewListItem.Value = dblDisplayID

                ' iCurrentDisplay must be set before LoadEditsetConfig runs, because that method
                ' reads it to fetch the new display's edit exceptions.
                iCurrentDisplay = dblDisplayID

                cboDisplay.Items.Add(NewListItem)
                cboDisplay.SelectedIndex = cboDisplay.FindString(objDisplayHandler.GetDisplayName(dblDisplayID))

                lstCurrentTypes.Items.Add(NewListItem)
                lstCurrentTypes.SelectedIndex = lstCurrentTypes.FindString(objDisplayHandler.GetDisplayName(dblDisplayID))

                txtDisplayTypeName.Text = ""
                AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelDisplayCopied
            End If

            LoadAllFields()
            LoadSelectedCriticalFields()
            LoadEditsetConfig()

            With AbstractPlusMDI
                .ProgressBar.Style = ProgressBarStyle.Continuous
                .ProgressBar.Visible = False
                .Cursor = Cursors.Default
            End With
        Catch ex As Exception
            With AbstractPlusMDI
                .ProgressBar.Style = ProgressBarStyle.Continuous
                .ProgressBar.Visible = False
                .Cursor = Cursors.Default
            End With
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.btnCopyDT_Click", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try 'Try

    End Sub 'btnCopyDT_Click

End Class 'ManageDisplayTypes
