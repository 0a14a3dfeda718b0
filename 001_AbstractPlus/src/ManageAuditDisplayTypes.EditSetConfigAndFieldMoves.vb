' Backs a form that manages audit display types, covering edit set settings, which fields a
' display uses, which fields are critical, and creating displays new or by copying.
' LoadEditsetConfig is the shared refresh step: it reads the stored edit set options and per-edit
' exceptions and pushes them into the check boxes and the individual-edits grid. The add and copy
' handlers create a display through GlobalVariables.objDisplayHandler and add it to cboDisplay and
' lstCurrentTypes. They then call LoadAllFields, LoadSelectedCriticalFields and LoadEditsetConfig
' in that order. Every list move sets bchanges, which the add and copy handlers check so they can
' offer to save before switching.
Imports AbstractPlus.EditHelper
Imports AbstractPlus.EDITS50Wrapper
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class ManageAuditDisplayTypes
    Inherits System.Windows.Forms.Form

#Region "Editset stuff"

    ''' <summary>
    ''' Fills cboEDITSet, the option check boxes and tblIndividualEDITS for the current display.
    ''' Individual edit rows start from each edit's own EditOption flags, and stored exceptions for
    ''' the display are then laid over them. bSetup is True for the whole body and is reset only on
    ''' the last line.
    ''' </summary>
    Private Sub LoadEditsetConfig()

        bSetup = True
        Dim iIndex As Integer
        Dim dtOptions As System.Data.DataTable
        Dim dtExceptions As System.Data.DataTable
        Dim drCurrent As System.Data.DataRow

        ' The combo is rebuilt from scratch on each call, so repeated loads do not stack duplicate
        ' edit set names.
        cboEDITSet.Items.Clear()

        Dim sEditsets As List(Of String)
        Dim lNumItems As Integer
        Dim dr As Object
        Dim liEDITSet As ListItem
        Dim objEdset As Editset
        sEditsets = GlobalVariables.objEditHelper.GetEditsetNamesList()
        lNumItems = sEditsets.Count
        For iIndex = 0 To lNumItems - 1
            liEDITSet = New ListItem
            liEDITSet.Text = sEditsets(iIndex)
            liEDITSet.Value = sEditsets(iIndex)
            cboEDITSet.Items.Add(liEDITSet)
        Next
        ' Sorting is turned on only after the items are in, so the FindString lookup further down
        ' searches the sorted list.
        cboEDITSet.Sorted = True
        ' With no display selected, an empty table stands in for the exceptions, so the overlay
        ' loop near the end adds nothing.
        If cboDisplay.SelectedIndex > -1 Then
            dtExceptions = GlobalVariables.objDisplayHandler.GetEditExceptions(iCurrentDisplay)
        Else
            dtExceptions = New Data.DataTable
        End If

        ' Options are looked up by the display's text and the global display type, while
        ' exceptions above use iCurrentDisplay. The two sources are keyed differently.
        dtOptions = GlobalVariables.objDisplayHandler.GetEditsetOptions(cboDisplay.Text, GlobalVariables.g_lDisplayType)
        ' Each options row overwrites every control, so with several rows the last one wins. With
        ' no rows, the controls keep whatever state they already had.
        For Each drCurrent In dtOptions.Rows
            dr = drCurrent("CSCalculation")
            ' CSCalculation acts as a bit set: 1 checks SEER77, 2 checks SEER2000 and 4 checks
            ' AJCC. For example, 6 checks SEER2000 and AJCC and clears SEER77. A value outside 0
            ' to 7 matches no branch and leaves all three boxes as they were.
            If dr = 0 Then
                chkSEER77.CheckState = CheckState.Unchecked
                chkSEER2000.CheckState = CheckState.Unchecked
                chkAJCC.CheckState = CheckState.Unchecked
            ElseIf dr = 1 Then
                chkSEER77.CheckState = CheckState.Checked
                chkSEER2000.CheckState = CheckState.Unchecked
                chkAJCC.CheckState = CheckState.Unchecked
            ElseIf dr = 2 Then
                chkSEER2000.CheckState = CheckState.Checked
                chkSEER77.CheckState = CheckState.Unchecked
                chkAJCC.CheckState = CheckState.Unchecked
            ElseIf dr = 3 Then
                chkSEER77.CheckState = CheckState.Checked
                chkSEER2000.CheckState = CheckState.Checked
                chkAJCC.CheckState = CheckState.Unchecked
            ElseIf dr = 4 Then
                chkAJCC.CheckState = CheckState.Checked
                chkSEER77.CheckState = CheckState.Unchecked
                chkSEER2000.CheckState = CheckState.Unchecked
            ElseIf dr = 5 Then
                chkSEER77.CheckState = CheckState.Checked
                chkAJCC.CheckState = CheckState.Checked
                chkSEER2000.CheckState = CheckState.Unchecked
            ElseIf dr = 6 Then
                chkSEER2000.CheckState = CheckState.Checked
                chkAJCC.CheckState = CheckState.Checked
                chkSEER77.CheckState = CheckState.Unchecked
            ElseIf dr = 7 Then
                chkSEER77.CheckState = CheckState.Checked
                chkSEER2000.CheckState = CheckState.Checked
                chkAJCC.CheckState = CheckState.Checked

            End If
            ' These boolean columns are tested directly with If, so each stored value must convert
            ' to Boolean.
            If drCurrent("SuppressInit") Then
                chkSuppressInit.Checked = True
            Else
                chkSuppressInit.Checked = False
            End If


            If drCurrent("SkipEmpty") Then
                chkEmpty.CheckState = CheckState.Checked
            Else
                chkEmpty.CheckState = CheckState.Unchecked
            End If
            If drCurrent("SkipFail") Then
                chkFailed.CheckState = CheckState.Checked
            Else
                chkFailed.CheckState = CheckState.Unchecked
            End If
            If drCurrent("SuppressWarn") Then
                chkWarnings.CheckState = CheckState.Checked
            Else
                chkWarnings.CheckState = CheckState.Unchecked
            End If
            If drCurrent("RunOnOpen") Then
                chkRunEditsOpen.CheckState = CheckState.Checked
            Else
                chkRunEditsOpen.CheckState = CheckState.Unchecked
            End If
            If drCurrent("RunOnSave") Then
                chkRunEditsSave.CheckState = CheckState.Checked
            Else
                chkRunEditsSave.CheckState = CheckState.Unchecked
            End If
            If drCurrent("BlindAudit") Then
                chkAudit.CheckState = CheckState.Checked
            Else
                chkAudit.CheckState = CheckState.Unchecked
            End If
            If drCurrent("BlindAuditText") Then
                chkAuditText.CheckState = CheckState.Checked
            Else
                chkAuditText.CheckState = CheckState.Unchecked
            End If

            ' FindString returns the first item whose text starts with the name, ignoring case. If
            ' nothing matches it returns -1, which leaves the combo with no selection.
            cboEDITSet.SelectedIndex = cboEDITSet.FindString(drCurrent("EditSetName"))
        Next
        objEdset = New Editset

        ' The preference is stored in the shared GlobalVariables.objEditsetPref before it is
        ' handed to LoadConfiguration. The label and grid below are built from mobjEdset after
        ' this call.
        GlobalVariables.objEditsetPref = GlobalVariables.objEditHelper.GetEditsetPreference(GlobalVariables.g_lDisplayID)
        mrpEdits = GlobalVariables.objEditHelper
        mrpEdits.LoadConfiguration(mobjEdset, GlobalVariables.objEditsetPref, False)
        ' The save reads the individual edits' options from the program's edit set.
        GlobalVariables.objEdset = mobjEdset
        ' For an edit set named Std with 42 edits, the label reads "Std (42 Edits)".
        lblEditSetIE.Text = String.Format("{0} ({1} Edits)", mobjEdset.Name, mobjEdset.Edits.Count)
        With tblIndividualEDITS
            ' The grid is emptied and hidden while rows are added, and it is shown again only
            ' after the exception overlay is done.
            .Rows.Clear()
            .Visible = False

            Dim iNumEdits As Integer

            Dim rowIND As Integer
            iNumEdits = mobjEdset.NumEdits
            ' Edits holds the edit set's edits by name, each one a row.
            For Each objEdit As Edit In mobjEdset.Edits.Values
                rowIND = .Rows.Add()
                tblIndividualEDITS.Rows(rowIND).Cells(0).Value = objEdit.EditName
                ' EditOption is a bit set, so each And tests one flag. The grid columns are 1
                ' EditMode (edit set options), 2 Suppress, 3 SkipEmpty, 4 SkipFail, 5 SuppressWarn
                ' and 6 NOLOGIC. A cell is only ever set to True here, never cleared.
                If objEdit.EditOption And EditOptions.EditMode Then
                    tblIndividualEDITS.Rows(rowIND).Cells(1).Value = True
                End If
                If objEdit.EditOption And EditOptions.Suppress Then
                    tblIndividualEDITS.Rows(rowIND).Cells(2).Value = True
                End If
                If objEdit.EditOption And EditOptions.SkipEmpty Then
                    tblIndividualEDITS.Rows(rowIND).Cells(3).Value = True
                End If
                If objEdit.EditOption And EditOptions.SkipFail Then
                    tblIndividualEDITS.Rows(rowIND).Cells(4).Value = True
                End If
                If objEdit.EditOption And EditOptions.SuppressWarn Then
                    tblIndividualEDITS.Rows(rowIND).Cells(5).Value = True
                End If
                If objEdit.EditOption And EditOptions.NOLOGIC Then
                    tblIndividualEDITS.Rows(rowIND).Cells(6).Value = True
                End If

                objEdit = Nothing
            Next

            ' Each exception row is matched to the grid row whose column 0 holds the same edit
            ' name. Exception names with no row are skipped. Flags are applied in a fixed order:
            ' Suppress, SkipEmpty, SkipFail, SuppressWarn, NoSkip. A later flag clears the cells
            ' an earlier one set. For example, Suppress plus NoSkip leaves only column 6 True.
            ' SkipEmpty plus SkipFail leaves columns 3 and 4 True and columns 1, 2 and 6 False. A
            ' row with no flags leaves the grid row unchanged.
            If Not dtExceptions Is Nothing Then
                For Each drCurrent In dtExceptions.Rows
                    For iIndex = 0 To .RowCount - 1
                        If .Rows.Item(iIndex).Cells(0).Value = drCurrent("EditName") Then
                            ' Suppress clears every other column, so it stands alone unless a
                            ' later flag overrides it.
                            If drCurrent("Suppress") Then
                                .Rows(iIndex).Cells(2).Value = True
                                .Rows(iIndex).Cells(1).Value = False
                                .Rows(iIndex).Cells(3).Value = False
                                .Rows(iIndex).Cells(4).Value = False
                                .Rows(iIndex).Cells(5).Value = False
                                .Rows(iIndex).Cells(6).Value = False
                            End If
                            ' SkipEmpty, SkipFail and SuppressWarn each clear columns 1, 2 and 6
                            ' but not one another, so any mix of the three can be shown together.
                            If drCurrent("SkipEmpty") Then
                                .Rows(iIndex).Cells(3).Value = True
                                .Rows(iIndex).Cells(1).Value = False
                                .Rows(iIndex).Cells(2).Value = False
                                .Rows(iIndex).Cells(6).Value = False
                            End If
                            If drCurrent("SkipFail") Then
                                .Rows(iIndex).Cells(4).Value = True
                                .Rows(iIndex).Cells(1).Value = False
                                .Rows(iIndex).Cells(2).Value = False
                                .Rows(iIndex).Cells(6).Value = False
                            End If
                            If drCurrent("SuppressWarn") Then
                                .Rows(iIndex).Cells(5).Value = True
                                .Rows(iIndex).Cells(1).Value = False
                                .Rows(iIndex).Cells(2).Value = False
                                .Rows(iIndex).Cells(6).Value = False
                            End If
                            ' NoSkip is applied last and clears columns 1 to 5, so it overrides
                            ' every flag applied before it.
                            If drCurrent("NoSkip") Then
                                .Rows(iIndex).Cells(6).Value = True
                                .Rows(iIndex).Cells(1).Value = False
                                .Rows(iIndex).Cells(2).Value = False
                                .Rows(iIndex).Cells(3).Value = False
                                .Rows(iIndex).Cells(4).Value = False
                                .Rows(iIndex).Cells(5).Value = False
                            End If
                            ' This leaves only the inner row scan, so just the first grid row with
                            ' that name is changed before the next exception is handled.
                            Exit For
                        End If
                    Next
                Next
            End If

            .Visible = True
        End With
        bSetup = False
    End Sub

#End Region

#Region "Display Type Settings box"

    ''' <summary>
    ''' The display combo can be used only on the first tab. On every other tab it is disabled and
    ''' shows the No cursor, so the display cannot be switched from there.
    ''' </summary>
    Private Sub tabManageDT_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabManageDT.SelectedIndexChanged
        'on tab change, enable/disable display combo
        If tabManageDT.SelectedIndex = 0 Then
            cboDisplay.Enabled = True
            cboDisplay.Cursor = Cursors.Default
        Else
            cboDisplay.Enabled = False
            cboDisplay.Cursor = Cursors.No
        End If
    End Sub

#End Region

#Region "Form Load"


#End Region

#Region "CopyAudit"

#End Region

#Region "Move (Raise/Lower) Fields in Display"
    ''' <summary>
    ''' Moves fields into lstSelectedDF. Items come from lstAvailableDF, or from lstSectionDF when
    ''' nothing in the available list is selected. bchanges is set even when neither list has a
    ''' selection.
    ''' </summary>
    Private Sub btnRightDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRightDF.Click
        Dim item As ListItem
        Dim sTemp As String
        If lstAvailableDF.SelectedItems.Count > 0 Then
            'is it a field or a project
            For Each item In lstAvailableDF.SelectedItems
                Dim liTemp As ListItem


                'create a new listitem
                liTemp = New ListItem
                liTemp.Text = item.Text
                liTemp.Value = Abstract.GetListItemsText(item.Value, "n")

                lstAvailableCF.Items.Insert(0, liTemp)
                Exit For
            Next
            'something in available list to remove
            Dim i As Integer = lstAvailableDF.Items(lstAvailableDF.SelectedIndex).text.ToString.IndexOf("[")
            If i >= 0 Then
                sTemp = lstAvailableDF.Items(lstAvailableDF.SelectedIndex).text.ToString.Trim.Substring(0, i - 1)
            Else
                sTemp = lstAvailableDF.Items(lstAvailableDF.SelectedIndex).text.ToString.Trim
            End If
            ' The test for PROJECT ignores case and matches anywhere in the text. The project
            ' number is the text from index 7 up to the first space, parsed with CInt.
            If sTemp.ToUpper.IndexOf("PROJECT") >= 0 Then
                Dim lProjNum As Integer
                lProjNum = CInt(sTemp.Substring(7, sTemp.IndexOf(" ") - 7))
                Dim sTemp1 As String
                sTemp1 = GlobalVariables.objDisplayHandler.GetProjectName(lProjNum)
                ' If the project has no display name, the handler warns and returns before the
                ' field is moved and before bchanges is set.
                If String.IsNullOrEmpty(sTemp1) Then
                    'this project database is missing the display name for this project.
                    MessageBox.Show(String.Format("{0} - {1}", sTemp, My.Resources.AddProjectFieldError), "Add Project Field", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' The looked-up project name and the value 1 are written into lstAvailableDF's
                ' item values before the move, so the moved item carries them.
                Abstract.SetListItemValues(lstAvailableDF, "l=", True, sTemp1)
                Abstract.SetListItemValues(lstAvailableDF, "v=", True, 1)
            End If
            Abstract.AddRemoveListItems(lstAvailableDF, lstSelectedDF, True, False, False)
        ElseIf lstSectionDF.SelectedItems.Count > 0 Then
            'copying something from Section to Selected
            Abstract.AddRemoveListItems(lstSectionDF, lstSelectedDF, False, True, False)
        End If
        bchanges = True
    End Sub


    ''' <summary>
    ''' Sends the selection back out of lstSelectedDF. An item whose string form starts with a tab
    ''' goes back to lstSectionDF as-is. Any other item is first removed from both critical field
    ''' lists, then moved to lstAvailableDF.
    ''' </summary>
    Private Sub btnLeftDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeftDF.Click
        Dim item As ListItem

        If lstSelectedDF.SelectedItems.Count = 0 Then Exit Sub

        If lstSelectedDF.SelectedItem.ToString.Substring(0, 1) = vbTab Then
            Abstract.AddRemoveListItems(lstSelectedDF, lstSectionDF, False, False, False)
        Else
            For Each item In lstSelectedDF.SelectedItems
                'check to see if the critical field needs to be removed
                Dim CFVal As Object
                Dim iIndex As Integer
                ' The match is on the field's "n" value from GetListItemsText. Only the first
                ' match in each list is removed. Exit For right after Remove keeps the index loop
                ' from running past the shortened list.
                For iIndex = 0 To lstSelectedCF.Items.Count - 1
                    CFVal = lstSelectedCF.Items(iIndex).Value
                    If CFVal = Abstract.GetListItemsText(item.Value, "n") Then
                        lstSelectedCF.Items.Remove(lstSelectedCF.Items(iIndex))
                        Exit For
                    End If
                Next
                For iIndex = 0 To lstAvailableCF.Items.Count - 1
                    CFVal = lstAvailableCF.Items(iIndex).Value
                    If CFVal = Abstract.GetListItemsText(item.Value, "n") Then
                        lstAvailableCF.Items.Remove(lstAvailableCF.Items(iIndex))
                        Exit For
                    End If
                Next

            Next
            Abstract.AddRemoveListItems(lstSelectedDF, lstAvailableDF, False, False, True)
        End If
        bchanges = True
    End Sub

    ''' <summary>
    ''' Copies the display type chosen in lstAvailable into a new display named in
    ''' txtDisplayTypeName. A name and a source must both be present, and the user must answer Yes,
    ''' before anything is created.
    ''' </summary>
    Private Sub btnRightDT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRightDT.Click
        'first, create the display if applicable
        If txtDisplayTypeName.Text.Length <= 0 Then
            MessageBox.Show(My.Resources.MissingDisplayNameCopy, My.Resources.MissingDisplayNameNewTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        ElseIf lstAvailable.SelectedIndex < 0 Then
            MessageBox.Show(My.Resources.MissingDisplayTypeCopy, My.Resources.MissingDisplayNameNewTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        ElseIf MessageBox.Show(String.Format("{0} {1}", My.Resources.CopyDisplayType, lstAvailable.Items(lstAvailable.SelectedIndex).text), My.Resources.CopyDisplayTypeTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            Dim iNewID As Integer
            iNewID = GlobalVariables.objDisplayHandler.CopyDisplay(txtDisplayTypeName.Text, lstAvailable.Items(lstAvailable.SelectedIndex).value, 2)

            'add new type to list
            Dim liNewID As New ListItem
            liNewID.Text = txtDisplayTypeName.Text
            liNewID.Value = CStr(iNewID)
            cboDisplay.Items.Add(liNewID)
            cboDisplay.SelectedIndex = cboDisplay.FindString(GlobalVariables.objDisplayHandler.GetDisplayName(iNewID))
            lstCurrentTypes.Items.Add(liNewID)
            lstCurrentTypes.SelectedIndex = lstCurrentTypes.FindString(GlobalVariables.objDisplayHandler.GetDisplayName(iNewID))
            txtDisplayTypeName.Text = String.Empty
            ' The audit boxes are set with bSetup raised. LoadEditsetConfig runs afterwards and
            ' overwrites them if the new display has stored options rows.
            bSetup = True
            chkAudit.CheckState = CheckState.Checked
            chkAuditText.CheckState = CheckState.Checked
            bSetup = False

            ' The reloads run in order: all fields, then critical fields, then edit set settings,
            ' which reads the display just selected in cboDisplay.
            LoadAllFields()
            LoadSelectedCriticalFields()

            LoadEditsetConfig()

            AbstractPlusMDI.Cursor = Cursors.Default
        End If
        MessageBox.Show(My.Resources.CopyAbsDT2AuditDT, My.Resources.CopyAbsDT2AuditDTTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
#End Region

#Region "Raise/Lower fields in Selected list"
    ''' <summary>
    ''' The flag is set before the move, so it is set even when nothing in the list is selected.
    ''' </summary>
    Private Sub btnUpDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpDF.Click
        bchanges = True
        Abstract.MoveListItemsUp(lstSelectedDF)
    End Sub

    Private Sub btnDownDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownDF.Click
        bchanges = True
        Abstract.MoveListItemsDown(lstSelectedDF)
    End Sub
#End Region

#Region "Critical Field Movement"

    ''' <summary>
    ''' Critical fields move freely between the two lists here. Removing a display field in
    ''' btnLeftDF_Click also drops its critical field entries.
    ''' </summary>
    Private Sub btnRightCF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRightCF.Click
        Abstract.AddRemoveListItems(lstAvailableCF, lstSelectedCF, False, False, False)
        bchanges = True
    End Sub


    Private Sub btnLeftCF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeftCF.Click
        Abstract.AddRemoveListItems(lstSelectedCF, lstAvailableCF, False, False, False)
        bchanges = True
    End Sub
#End Region

#Region "CopyDisplay"

    ''' <summary>
    ''' Creates an empty display type. Any unsaved change is offered for saving first. bchanges is
    ''' cleared whatever the answer, so declining drops the pending changes flag. g_bUpdateDBMwAbs
    ''' is set only when the save runs.
    ''' </summary>
    Private Sub btnAddDT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDT.Click
        'adds a new Audit DT
        'first, save any changes to critical fields

        If bchanges Then
            If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                btnSave_Click(sender, e)
                GlobalVariables.g_bUpdateDBMwAbs = True
            End If
            bchanges = False
        End If
        If txtDisplayTypeName.Text.Length <= 0 Then
            MessageBox.Show(My.Resources.MissingDisplayNameNew, My.Resources.MissingDisplayNameNewTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        ElseIf Not GlobalVariables.objDisplayHandler.UniqueDisplayName(txtDisplayTypeName.Text) Then
            MessageBox.Show(My.Resources.UniqueDisplayName, My.Resources.UniqueDisplayNameTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        AbstractPlusMDI.Cursor = Cursors.WaitCursor
        Dim iNewID As Integer
        iNewID = GlobalVariables.objDisplayHandler.AddDisplay(txtDisplayTypeName.Text, 2)

        'add new type to list
        Dim liNewID As New ListItem
        liNewID.Text = txtDisplayTypeName.Text
        liNewID.Value = CStr(iNewID)
        lstCurrentTypes.Items.Add(liNewID)
        lstCurrentTypes.SelectedIndex = lstCurrentTypes.FindString(GlobalVariables.objDisplayHandler.GetDisplayName(iNewID))

        'default to all options on
        bSetup = True
        chkRunEditsOpen.CheckState = CheckState.Checked
        chkRunEditsSave.CheckState = CheckState.Checked
        chkAudit.CheckState = CheckState.Checked
        chkAuditText.CheckState = CheckState.Checked
        bSetup = False

        ' The display is added to cboDisplay and selected only after the defaults are set, then
        ' the reloads run in the same order as in the other create paths.
        cboDisplay.Items.Add(liNewID)
        cboDisplay.SelectedIndex = cboDisplay.FindString(GlobalVariables.objDisplayHandler.GetDisplayName(iNewID))
        txtDisplayTypeName.Text = String.Empty

        LoadAllFields()
        LoadSelectedCriticalFields()

        LoadEditsetConfig()

        AbstractPlusMDI.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Copies the display selected in lstCurrentTypes to a new name. It has the same save prompt as
    ''' btnAddDT_Click, then checks the name, checks it is not already in lstCurrentTypes, checks
    ''' there is a source, and asks for confirmation. The MDI status bar shows a marquee progress
    ''' bar while the copy runs.
    ''' </summary>
    Private Sub btnCopyDT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyDT.Click
        'adds a new Audit DT
        'first, save any changes to critical fields

        If bchanges Then
            If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                btnSave_Click(sender, e)
                GlobalVariables.g_bUpdateDBMwAbs = True
            End If
            bchanges = False
        End If

        If txtDisplayTypeName.Text.Length <= 0 Then
            MessageBox.Show(My.Resources.MissingDisplayNameCopy, My.Resources.MissingDisplayNameNewTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        'make sure it isn't already there.
        Dim item As ListItem
        ' The name is compared against each existing item's text with plain string equality, so
        ' only an exact duplicate is rejected.
        For Each item In lstCurrentTypes.Items
            If item.Text = txtDisplayTypeName.Text Then
                MessageBox.Show(My.Resources.UniqueDisplayName, My.Resources.UniqueDisplayNameTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        Next
        If lstCurrentTypes.SelectedIndex < 0 Then
            MessageBox.Show(My.Resources.MissingDisplayTypeCopy, My.Resources.MissingDisplayNameNewTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Exit Sub
        End If
        If MessageBox.Show(String.Format("{0} {1}", My.Resources.CopyDisplayType, lstCurrentTypes.Items(lstCurrentTypes.SelectedIndex).text),
        My.Resources.CopyDisplayTypeTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
            Exit Sub
        End If
        With AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelCopyingDisplay
            .ProgressBar.Style = ProgressBarStyle.Marquee
            .ProgressBar.Visible = True
        End With

        Dim iNewID As Integer
        iNewID = GlobalVariables.objDisplayHandler.CopyDisplay(txtDisplayTypeName.Text, lstCurrentTypes.Items(lstCurrentTypes.SelectedIndex).value, 2)

        'add new type to list
        Dim liNewID As New ListItem
        liNewID.Text = txtDisplayTypeName.Text
        liNewID.Value = CStr(iNewID)
        ' iCurrentDisplay is set to the new ID before the reloads, so LoadEditsetConfig fetches
        ' edit exceptions for the copy and not for the source.
        iCurrentDisplay = iNewID
        cboDisplay.Items.Add(liNewID)
        cboDisplay.SelectedIndex = cboDisplay.FindString(GlobalVariables.objDisplayHandler.GetDisplayName(iNewID))
        lstCurrentTypes.Items.Add(liNewID)
        lstCurrentTypes.SelectedIndex = lstCurrentTypes.FindString(GlobalVariables.objDisplayHandler.GetDisplayName(iNewID))
        txtDisplayTypeName.Text = String.Empty


        LoadAllFields()
        LoadSelectedCriticalFields()

        LoadEditsetConfig()
        ' The status text, progress bar and cursor are restored only after all three reloads
        ' finish.
        With AbstractPlusMDI
            .tsStatus.Text = My.Resources.StatusLabelDisplayCopied
            .ProgressBar.Style = ProgressBarStyle.Continuous
            .ProgressBar.Visible = False
            .Cursor = Cursors.Default
        End With

    End Sub

#End Region

End Class
