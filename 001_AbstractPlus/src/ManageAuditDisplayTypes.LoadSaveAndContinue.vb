' Lets the user pick a display type, edit its fields, critical fields and edit options on a series
' of tabs, and save them. Load and cboDisplay_SelectedIndexChanged set iCurrentDisplay and
' objbuffer for the chosen display, then call LoadAllFields, LoadSelectedCriticalFields and
' LoadEditsetConfig to fill the list boxes. Three flags are shared: bchanges marks unsaved edits,
' bSetup silences the combo handler during Load, and g_bUpdateDBMwAbs records that changes were
' saved before the form closes. btnSave_Click turns the list items into pipe-delimited strings and
' writes them, copies the display tables into each audit database that uses this display, then
' reloads the lists. Each Continue button and each close path saves pending changes before it
' moves on.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.IO.Directory
Imports Microsoft.VisualBasic

Partial Public Class ManageAuditDisplayTypes
    Inherits System.Windows.Forms.Form

#Region "Manage Audit Display Types"

    '****************************************************************************
    '**	Subroutine: btnContinueDT_Click
    '**
    '**	Description: start tab to select field
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub btnContinueDT_Click(sender As Object, e As System.EventArgs) _
        Handles btnContinueDT.Click
        ' Pending edits are saved before the tab changes, but unlike the other Continue handlers
        ' this one switches tabs without checking whether the save cleared bchanges.
        If bchanges Then
            btnSave_Click(sender, e)
        End If
        
        
        tabManageDT.SelectedTab = TabDFields
    End Sub
    '****************************************************************************
    '**	Subroutine: btnContinueDF_Click
    '**
    '**	Description: move to critcal fields tab 
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub btnContinueDF_Click(sender As Object, e As System.EventArgs) _
        Handles btnContinueDF.Click
        If bchanges Then
            btnSave_Click(sender, e)
        End If
        ' btnSave_Click clears bchanges only when it runs to its end. When it stops because a
        ' display field comes before any section heading, bchanges stays True and the user is kept
        ' on this tab.
        If bchanges = False Then
            tabManageDT.SelectedTab = TabCFields
        End If
    End Sub
    '****************************************************************************
    '**	Subroutine: btnContinueCF_Click
    '**
    '**	Description: move to next tab
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub btnContinueCF_Click(sender As Object, e As System.EventArgs) _
        Handles btnContinueCF.Click
        ' Critical fields tab follows the same save-then-advance rule: a save that stops early
        ' leaves bchanges True, so the next tab is not shown.
        If bchanges Then
            btnSave_Click(sender, e)
        End If
        If bchanges = False Then
            tabManageDT.SelectedTab = TabEOptions
        End If
    End Sub
    '****************************************************************************
    '**	Subroutine: btnContinueEO_Click
    '**
    '**	Description: go to individual edits tab
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub btnContinueEO_Click(sender As Object, e As System.EventArgs) _
        Handles btnContinueEO.Click

        ' Edit options tab advances to individual edits only after pending changes have been
        ' saved.
        If bchanges Then

            btnSave_Click(sender, e)

        End If
        If bchanges = False Then

            tabManageDT.SelectedTab = TabIndvEdits

        End If

    End Sub

    '****************************************************************************
    '**	Subroutine: btnContinueIE_Click
    '**
    '**	Description: move to edit configuration tab (edit checks)
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub btnContinueIE_Click(sender As Object, e As System.EventArgs) _
        Handles btnContinueIE.Click

        ' Individual edits tab advances to the edit configuration tab only after pending changes
        ' have been saved.
        If bchanges Then

            btnSave_Click(sender, e)

        End If

        If bchanges = False Then

            tabManageDT.SelectedTab = TabEConfig

        End If

    End Sub

    '****************************************************************************
    '**	Subroutine: btnClose_Click
    '**
    '**	Description: 2014/05/29 add save changes to audit db question to close
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub btnClose_Click(sender As Object, e As System.EventArgs) _
        Handles btnClose.Click
        ' Yes saves and marks that saved changes exist. No discards the edits by clearing
        ' bchanges, so the form closes without saving.
        If bchanges Then
            If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                btnSave_Click(sender, e)
                g_bUpdateDBMwAbs = True
            Else
                bchanges = False
            End If
        End If
        ' If the save stopped at the section check, bchanges is still True and the form stays
        ' open. Otherwise Close raises FormClosing, which then sees bchanges False and does not
        ' ask again.
        If Not bchanges Then
            Me.Close()
        End If
    End Sub
    '****************************************************************************
    '**	Subroutine: ManageAuditDisplayTypes_FormClosed
    '**
    '**	Description:  reposition me
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub ManageAuditDisplayTypes_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) _
        Handles Me.FormClosed
        ' The form is disposed on close, and focus then returns to the MDI parent window.
        Dispose()
        'audit display types forms are instatiated not parent/child so are not disposed
        AbstractPlusMDI.Focus()
    End Sub


    '****************************************************************************
    '**	Subroutine: ManageAuditDisplayTypes_FormClosing
    '**
    '**	Description: 2014/05/29 add question for saving chanes to audit inspdi 
    '**  change on close
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub ManageAuditDisplayTypes_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) _
        Handles Me.FormClosing

        ' Repeats the save prompt for closes that do not go through btnClose, such as the title
        ' bar. A close from btnClose arrives with bchanges already False, so no second prompt
        ' appears.
        Me.Cursor = Cursors.WaitCursor
        If bchanges Then

            If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                btnSave_Click(sender, e)
                g_bUpdateDBMwAbs = True
            Else
                bchanges = False
            End If

        End If
        ' Cancelling keeps the form open when a requested save did not finish.
        If bchanges Then
            e.Cancel = True
        End If
        ' When changes were saved, either by this prompt or earlier by btnSave_Click, the edit set
        ' object's name is cleared.
        If g_bUpdateDBMwAbs Then
            objEdset.Name = String.Empty
        End If

        ' Resets the flag so the next session starts clear, and re-enables the MDI menu and
        ' toolbar that Load disabled.
        g_bUpdateDBMwAbs = False
        Main.EnableMDIToolbar()
        Main.EnableMDIMenu()

        Me.Cursor = Cursors.Default
    End Sub

    '****************************************************************************
    '**	Subroutine: ManageAuditDisplayTypes_Load
    '**
    '**	Description: 2014/05/20:  format as separate form
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub ManageAuditDisplayTypes_Load(sender As Object, e As System.EventArgs) _
        Handles MyBase.Load

        ' Disables the MDI menu and toolbar while this form is open. FormClosing turns them back
        ' on.
        Main.DisableMDIMenu()
        Main.DisableMDIToolbar()
        AbstractPlusMDI.Cursor = Cursors.WaitCursor

        ' While bSetup is True, cboDisplay_SelectedIndexChanged does nothing, so filling the combo
        ' and setting its index below does not load the lists a second time.
        bSetup = True
        'set global variable so correct display types are loaded for not audit
        g_lDisplayType = 2 'not audit
        'make sure that db connect to audit flag updated
        If dbConnection.Audit.State = Data.ConnectionState.Open Then

            ' Any open audit database connection is closed through the MDI window's own menu
            ' handler before loading.
            AbstractPlusMDI.MnuCloseAuditDB_Click(sender, e)

        End If

        ' The combo and the current-types list are filled with type 2, which matches
        ' g_lDisplayType. The available list uses type 1.
        PopulateDisplayTypes(cboDisplay, 2, dbConnection.Custom, True, 0)
        PopulateDisplayTypes(lstCurrentTypes, 2, dbConnection.Custom, True, 0)
        PopulateDisplayTypes(lstAvailable, 1, dbConnection.Custom, True, 0)

        ' The combo must contain at least one display type; setting index 0 on an empty combo
        ' throws.
        cboDisplay.SelectedIndex = 0
        If (cboDisplay.SelectedIndex > -1) Then

            objbuffer = objProxy.GetDataEntryTable(objNAACCRLayout, cboDisplay.Items(cboDisplay.SelectedIndex).value, dbConnection.Custom, g_UserInfo.Initials)
        End If

        ' iCurrentDisplay is the display id that LoadAllFields passes to the dictionary lookup and
        ' that btnSave_Click saves under.
        iCurrentDisplay = cboDisplay.Items(cboDisplay.SelectedIndex).value
        'load all of the fields in dataentry table
        LoadAllFields()
        'get critical fields currently defined
        LoadSelectedCriticalFields()
        'load to allow changes to be made to search and audit
        LoadEditsetConfig()
        ' bSetup is cleared only after every list is loaded. bchanges is reset because loading is
        ' not an edit.
        bSetup = False

        bchanges = False
        AbstractPlusMDI.Cursor = Cursors.Default

    End Sub
    '****************************************************************************
    '**	Subroutine: LoadSectionHeadings
    '**
    '**	Description: fill in the list of options for edit section headings
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Sub LoadSectionHeadings()

        ' Fills lstSectionDF with every defined section. Each value carries the same "%s=" prefix
        ' as the section rows in lstSelectedDF, and LoadAllFields then removes the sections the
        ' display already uses.
        Dim dts As DataTable = objDisplayHandler.GetSections.Tables(0)
        Dim drw As DataRow
        Dim oItem As ListItem
        'load data section info
        With Me.lstSectionDF

            .Items.Clear()
            For Each drw In dts.Rows

                oItem = New ListItem
                oItem.Text = CStr(drw.Item("sectionname"))
                oItem.Value = "%s=" & drw.Item("sectionname")
                .Items.Add(oItem)

            Next
            ' Leaves no section preselected.
            .SelectedIndex = -1
            .Refresh()
        End With
    End Sub
    '****************************************************************************
    '**	Subroutine: LoadAllFields
    '**
    '**	Description:
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    '2014/01/16 fixed display so shows proejct name
    Private Sub LoadAllFields()
        ' Rebuilds both field lists. Rows come back in display order, and a section heading is
        ' inserted each time the section name differs from the previous row. For example, sections
        ' A, A, B give: heading A, field, field, heading B, field. A section that appears again
        ' later, not next to its first rows, gets a second heading.
        Dim dtb As DataTable = objDisplayHandler.LoadDisplayFields(cboDisplay.Text, g_lDisplayType, objApp.DictionaryTable)
        Dim dtbDF As DataTable
        Dim dtrDisplay As DataRow
        Dim strDataFieldDesc As String = String.Empty
        Dim strItemNumber As String = String.Empty
        Dim lstbxDFItem As ListItem
        Dim lstbxDataField As ListItem
        Dim dtrDF As DataRow
        Dim strDF As String = String.Empty
        Dim strvalue As String
        'load section headings
        LoadSectionHeadings()
        ' The full dictionary for the current display supplies the candidates for lstAvailableDF.
        dtbDF = objNAACCRDict.GetDictionary(objApp.DictionaryTable, Me.iCurrentDisplay, dbConnection.Custom, False, True)
        'if display id is found, load the display name/%s= tag into selected display fields
        lstSelectedDF.Items.Clear()
        lstAvailableDF.Items.Clear()
        'list of all fields
        For Each dtrDisplay In dtb.Rows
            'if section is not found in the current defined list add it
            If strDF <> dtrDisplay("sectionname") Then

                ' Heading text starts with vbTab. btnProperties_Click uses that leading tab to
                ' tell section rows from field rows.
                lstbxDFItem = New ListItem
                lstbxDFItem.Text = vbTab & My.Resources.DisplayEditErrorsEditField2 & dtrDisplay("sectionname") & My.Resources.DisplayEditErrorsEditField2
                lstbxDFItem.Value = "%s=" & dtrDisplay("sectionname")
                lstSelectedDF.Items.Add(lstbxDFItem)
                strDF = dtrDisplay("sectionname")
                'remove from list of possible sections
                Dim index = Me.lstSectionDF.FindString(CStr(dtrDisplay("sectionname")))
                ' FindString matches the first item that begins with the text, ignoring case. A
                ' section whose name is a prefix of another can therefore remove the longer one if
                ' it comes first.
                If index <> -1 Then
                    Me.lstSectionDF.Items.RemoveAt(index)
                    Me.lstSectionDF.Refresh()
                End If
            End If

            strDataFieldDesc = dtrDisplay("description")
            lstbxDFItem = New ListItem
            strItemNumber = dtrDisplay("naaccr_item_no")
            ' The value encodes every field property as tags: n item number, p protected, i
            ' invisible, r AuditField, c AuditComments, d AuditDiscrepancy, v default value, l
            ' label. For example: "%n=390%p=False%i=False%r=True%c=False%d=False%v=%l= Name". This
            ' tag is written with a space after "%l=".
            strvalue = String.Format("%n={0}%p={1}%i={2}%r={3}", strItemNumber, dtrDisplay("protected"), dtrDisplay("invisible"), dtrDisplay("AuditField"))
            strvalue = String.Format("{0}%c={1}%d={2}", strvalue, dtrDisplay("AuditComments"), dtrDisplay("AuditDiscrepancy"))
            strvalue = String.Format("{0}%v={1}%l= {2}", strvalue, dtrDisplay("defaultval"), dtrDisplay("DisplayLabel"))
            lstbxDFItem.Value = strvalue
            lstbxDFItem.Text = String.Format("{0} [{1}]", strDataFieldDesc, strItemNumber)
            ' The display text is replaced by whatever SetListItemsText returns for the item.
            lstbxDFItem.Text = SetListItemsText(lstbxDFItem)
            'if item no is not there add it to d
            lstSelectedDF.Items.Add(lstbxDFItem)

        Next
        'complete list of items from data table
        For Each dtrDF In dtbDF.Rows
            lstbxDataField = New ListItem
            strDataFieldDesc = dtrDF("FieldDescription")

            ' Any description containing "PROJECT" is treated as a project field. Substring(7)
            ' expects the number to start at the eighth character, so "Project12" gives 12. A
            ' non-numeric remainder makes CInt throw.
            If strDataFieldDesc.ToUpper.IndexOf("PROJECT") >= 0 Then

                Dim intProNum As Integer
                Dim strProjName As String

                intProNum = CInt(strDataFieldDesc.Substring(7))
                strProjName = objDisplayHandler.GetProjectName(intProNum)

                ' A project with an empty name is skipped entirely and never offered as an
                ' available field.
                If strProjName.Length > 0 Then
                    strDataFieldDesc = String.Format("{0} -- {1}", strDataFieldDesc, strProjName)
                Else
                    Continue For
                End If
            End If
            strItemNumber = dtrDF("FieldNumber")
            lstbxDataField.Text = String.Format("{0} [{1}]", strDataFieldDesc, strItemNumber)
            ' A newly offered field takes its protected flag from the dictionary. All audit flags
            ' are False, and the default and label are empty.
            strvalue = String.Format("%n={0}%p={1}%i=False%r=False%c=False%d=False%v=%l=", strItemNumber, dtrDF("FieldProtected"))
            lstbxDataField.Value = strvalue

            ' A field is offered only if no item in the selected list begins with the same
            ' "description [item]" text.
            If lstSelectedDF.FindString(lstbxDataField.Text) = -1 Then
                lstAvailableDF.Items.Add(lstbxDataField)
            End If

            lstbxDataField = Nothing
        Next

    End Sub
    '****************************************************************************
    '**	Subroutine: LoadSelectedCriticalFields
    '**
    '**	Description:
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub LoadSelectedCriticalFields()
        ' Critical field values hold only the item number, not the tag string, because
        ' btnSave_Click joins them as "390|400|". Each description is looked up by item number in
        ' the layout.
        Dim dtb As DataTable = objDisplayHandler.LoadCriticalFields(cboDisplay.Text, g_lDisplayType)
        Dim dtbDF As DataTable = objDisplayHandler.LoadDisplayFields(cboDisplay.Text, g_lDisplayType, objApp.DictionaryTable)
        Dim lstbxDataField As ListItem
        Dim dtrDisplay As DataRow
        Dim strDataFieldDesc As String = String.Empty
        Dim strItemNumber As String = String.Empty
        lstAvailableCF.Items.Clear()
        'next load critical fields
        lstSelectedCF.Items.Clear()
        'currently selected critical fields
        For Each dtrDisplay In dtb.Rows
            lstbxDataField = New ListItem
            strDataFieldDesc = objNAACCRDict.GetFieldDescriptionByNAACCR_Item_no(CInt(dtrDisplay("naaccr_item_no")), objNAACCRLayout)
            strItemNumber = dtrDisplay("naaccr_item_no")
            lstbxDataField.Text = String.Format("{0} [{1}]", strDataFieldDesc, strItemNumber)
            lstbxDataField.Value = strItemNumber
            lstSelectedCF.Items.Add(lstbxDataField)
        Next
        ' Candidates come from the display's own fields, so only fields on the display can become
        ' critical. Any already selected is left out.
        For Each dtrDisplay In dtbDF.Rows
            lstbxDataField = New ListItem
            strDataFieldDesc = dtrDisplay("description")
            strItemNumber = dtrDisplay("naaccr_item_no")
            lstbxDataField.Text = String.Format("{0} [{1}]", strDataFieldDesc, strItemNumber)
            lstbxDataField.Value = strItemNumber
            'remove selected critical fields from list of all fields
            If lstSelectedCF.FindString(lstbxDataField.Text) = -1 Then 'does not exist add to listbox
                lstAvailableCF.Items.Add(lstbxDataField)
            End If

        Next
    End Sub
    '****************************************************************************
    '**	Subroutine: btnEditSec_Click
    '**
    '**	Description:
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub btnEditSec_Click(sender As Object, e As System.EventArgs) _
        Handles btnEditSec.Click

        ' After the dialog closes, LoadAllFields rebuilds lstSelectedDF from stored data, so
        ' unsaved changes to that list are replaced. bchanges is then set whatever the dialog did.
        SectionHeadings.ShowDialog(Me)
        LoadAllFields()
        bchanges = True

    End Sub

    '****************************************************************************
    '** Subroutine: BtnProjects_Click
    '**
    '**	Description: 
    '**
    '**	Parameters:
    '**
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub BtnProjects_Click(sender As Object, e As System.EventArgs) _
        Handles BtnProjects.Click

        ' Reloading picks up project names changed in the dialog, because LoadAllFields adds them
        ' to the project descriptions. Unsaved list changes are replaced here as in
        ' btnEditSec_Click.
        Projects.ShowDialog(Me)
        LoadAllFields()
        bchanges = True

    End Sub

    '****************************************************************************
    '**	Subroutine: btnProperties_Click
    '**
    '**	Description:
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub btnProperties_Click(sender As Object, e As System.EventArgs) _
        Handles btnProperties.Click

        With lstSelectedDF
            If .SelectedItems.Count = 0 Then
                MessageBox.Show(My.Resources.SelectDataItem, My.Resources.PropertiesTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' Section rows begin with vbTab, as set in LoadAllFields, so only field rows reach
                ' the properties dialog.
                If .SelectedItem.ToString.Substring(0, 1) <> vbTab Then
                    If .SelectedItems.Count = 1 Then
                        ' The index is taken on the untrimmed text and used on the trimmed text.
                        ' For "Name {x}", "{" is at 5, and Substring(0, 4) gives "Name", dropping
                        ' the space before the brace.
                        Dim nIndex As Integer = .Items(.SelectedIndex).text.ToString.IndexOf("{")

                        Dim strFieldName As String
                        If nIndex >= 0 Then

                            strFieldName = .Items(.SelectedIndex).text.ToString.Trim.Substring(0, nIndex - 1)

                        Else

                            strFieldName = .Items(.SelectedIndex).text.ToString.Trim

                        End If
                        With FieldProperties
                            ' The dialog receives the full tag string of the selected field.
                            ' g_bAudit is set before it opens, and bchanges is set after it closes
                            ' whatever the user chose.
                            .strItemVal = lstSelectedDF.Items(lstSelectedDF.SelectedIndex).value
                            .strFieldName = strFieldName
                            .Text = String.Format("{0} {1}", FieldProperties.Text, strFieldName)
                            g_bAudit = True
                            .ShowDialog(Me)
                            bchanges = True
                        End With
                    ElseIf .SelectedItems.Count > 1 Then
                        MessageBox.Show(My.Resources.FieldPropMultiError, My.Resources.PropertiesTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show(My.Resources.SectionPropError, My.Resources.PropertiesTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End With

    End Sub

    '****************************************************************************
    '**	Subroutine: BtnPrintDF_Click
    '**
    '**	Description: Preferencs display report
    '**
    '**	Parameters:
    '**
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub btnPrintDF_Click(sender As Object, e As System.EventArgs) _
        Handles btnPrintDF.Click

        With g_ReportsGenerator
            .bDBAudit = False
            .strReportName = String.Format("{0}\{1}", objAppConfig.ReportTempaltePath, My.Resources.ReportDisplayFields)
            .strFullReportName = My.Resources.ReportDisplayFields
            If objApp.DBType = My.Resources.DBTypeAccess Then
                ' Both branches join DisplayFields, the dictionary table and PREFERENCES on item
                ' number and DisplayID for the selected display. The only difference is that this
                ' one has no AS aliases on the first five columns.
                .strSQL = String.Format("Select DisplayFields.DefaultVal, DisplayFields.DisplayID, DisplayFields.FieldSequence, DisplayFields.Invisible, DisplayFields.NAACCR_Item_No, [DisplayFields.Protected] AS Pro, DisplayFields.Sectionname, DisplayFields.DisplayLabel, {0}.Description, {0}.FieldName, PREFERENCES.DisplayName " & _
                             "FROM DisplayFields, {0}, PREFERENCES " & _
                             "WHERE DisplayFields.NAACCR_Item_No = {0}.NAACCR_Item_No AND DisplayFields.DisplayID = PREFERENCES.DisplayID AND DisplayFields.DisplayID = {1}", objApp.DictionaryTable, CInt(cboDisplay.SelectedItem.Value))
            Else
                .strSQL = String.Format("Select DisplayFields.DefaultVal AS DefaultVal, DisplayFields.DisplayID AS DisplayID, DisplayFields.FieldSequence AS FieldSequence, DisplayFields.Invisible AS Invisible, DisplayFields.NAACCR_Item_No AS NAACCR_Item_No, [DisplayFields.Protected] AS Pro, DisplayFields.Sectionname, DisplayFields.DisplayLabel, {0}.Description, {0}.FieldName, PREFERENCES.DisplayName " & _
                "FROM DisplayFields, {0}, PREFERENCES " & _
                "WHERE DisplayFields.NAACCR_Item_No = {0}.NAACCR_Item_No AND DisplayFields.DisplayID = PREFERENCES.DisplayID AND DisplayFields.DisplayID = {1}", objApp.DictionaryTable, CInt(cboDisplay.SelectedItem.Value))
            End If
            .ConfigureReports()
        End With
    End Sub
    '****************************************************************************
    '**	Subroutine: btnRecode_Click
    '**
    '**	Description:
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub btnRecode_Click(sender As Object, e As System.EventArgs) _
        Handles btnRecode.Click

        ' "r=" is the AuditField tag in the encoding built by LoadAllFields. SetListItemValues is
        ' handed that tag and "True" for lstSelectedDF.
        Call SetListItemValues(lstSelectedDF, "r=", False, "True")

        bchanges = True

    End Sub
    '****************************************************************************
    '**	Subroutine: btnComments_Click
    '**
    '**	Description:
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub btnComments_Click(sender As Object, e As System.EventArgs) _
        Handles btnComments.Click

        ' "c=" is the AuditComments tag in the field value encoding.
        Call SetListItemValues(lstSelectedDF, "c=", False, "True")

        bchanges = True

    End Sub
    '****************************************************************************
    '**	Subroutine: btnOther_Click
    '**
    '**	Description: 
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub btnOther_Click(sender As Object, e As System.EventArgs) _
        Handles btnOther.Click

        ' "d=" is the AuditDiscrepancy tag in the field value encoding.
        Call SetListItemValues(lstSelectedDF, "d=", False, "True")

        bchanges = True

    End Sub
    '****************************************************************************
    '**	Subroutine: btnSave_Click
    '**
    '**	Description: add display to list
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub btnSave_Click(sender As Object, e As System.EventArgs) _
        Handles btnSave.Click

        ' Saves in this order: edit options, then critical fields, edit exceptions and edit set
        ' options, then display fields, then copies to audit databases. After that it reloads the
        ' lists. A display field found before any section stops the run after the first group has
        ' already been written.
        Dim strDF As String = String.Empty
        Dim fieldLengths As String = String.Empty
        Dim lstbxCriticalField As ListItem
        Dim lstbxDisplayField As ListItem
        Dim nEditSet As Integer
        Dim bAudit As Boolean
        Dim bAuditText As Boolean

        'set status bar
        With AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelSavingDisplay
            .ProgressBar.Style = ProgressBarStyle.Marquee
            .ProgressBar.Visible = True
        End With

        'find state of edit set checkboxes and add integer value
        'Get current fields np`
        For Each lstbxCriticalField In lstSelectedCF.Items
            ' Builds a string with a trailing pipe, for example "390|400|".
            strDF = String.Format("{0}{1}|", strDF, lstbxCriticalField.Value)
        Next
        ' Edit sets are packed as bit flags: SEER77 is 1, SEER2000 is 2, AJCC is 4. SEER77 with
        ' AJCC gives 5, and none checked gives 0.
        If chkSEER77.Checked Then
            nEditSet = 1
        End If
        If chkSEER2000.Checked Then
            nEditSet = nEditSet + 2
        End If
        If chkAJCC.Checked Then
            nEditSet += 4
        End If

        If chkAudit.Checked Then

            bAudit = True

        Else

            bAudit = False

        End If

        If chkAuditText.Checked Then

            bAuditText = True

        Else

            bAuditText = False

        End If
        'check for changes in which edit appear on dataentry screen
        SaveEditOptions()

        ' These are written before the display fields are validated below, so they stay saved even
        ' if that check stops the save.
        If cboDisplay.SelectedIndex > -1 Then

            objDisplayHandler.SaveCriticalFields(iCurrentDisplay, strDF)
            objProxy.SaveEditExceptions(objEdset, iCurrentDisplay, dbConnection.Custom)
            'save changes to edit checks, audit full and comments
            objDisplayHandler.SaveEditsetOptions(nEditSet, iCurrentDisplay, objEditsetPref, True, bAudit, bAuditText)

        End If
        ' strDF is reused to build the display field string.
        strDF = String.Empty
        'reset current display
        'add all the fields necessary for display
        For Each lstbxDisplayField In lstSelectedDF.Items

            ' strDF is empty only for the first item, so the list must begin with a section
            ' heading.
            If String.IsNullOrEmpty(strDF) AndAlso lstbxDisplayField.Value.Substring(0, 3) <> "%s=" Then

                MessageBox.Show(My.Resources.DisplayMissingSection, My.Resources.SaveDisplayTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelDisplayNotSaved
                ' Skips saving display fields, the audit copy, the reload and the reset of
                ' bchanges. Only the status bar is restored.
                GoTo ResetStatusBar

            End If
            ' Produces, for example, "%s=A|%n=390%p=False...|".
            strDF = String.Format("{0}{1}|", strDF, lstbxDisplayField.Value)

        Next

        If cboDisplay.SelectedIndex > -1 Then

            objDisplayHandler.AddDisplayFields(iCurrentDisplay, strDF)

        End If
        ' For each audit database that uses this display, connectToDB is called with its name. The
        ' display tables are then copied from the Custom connection into dbConnection.Audit.
        For Each dtrAudit As DataRow In objDBManager.AuditDisplayTypeInUse(iCurrentDisplay, dbConnection.Custom).Rows

            connectToDB(dtrAudit("AuditDBName"))
            objDBManager.CopyDisplayTablesToAudit(dbConnection.Custom, dbConnection.Audit, iCurrentDisplay)
        Next

        'if audit database is open then close it
        If dbConnection.Audit.State = Data.ConnectionState.Open Then

            ' After the loop the audit connection is closed if it is still open.
            dbConnection.Audit.Close()

        End If
        ' g_bUpdateDBMwAbs is set only when there were edits. Pressing Save with nothing changed
        ' does not set it.
        If bchanges Then
            g_bUpdateDBMwAbs = True
        End If
        AbstractPlusMDI.Cursor = Cursors.WaitCursor
        ' The lists are reloaded from storage so they show the saved state, including the order of
        ' section headings.
        LoadAllFields()
        LoadSelectedCriticalFields()
        LoadEditsetConfig()
        AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelDisplaySaved
        bchanges = False

ResetStatusBar:
        With AbstractPlusMDI
            .ProgressBar.Style = ProgressBarStyle.Continuous
            .ProgressBar.Visible = False
            .Cursor = Cursors.Default
        End With

    End Sub
    '****************************************************************************
    '**	Subroutine: cboDisplay_SelectedIndexChanged
    '**
    '**	Description: 
    '**
    '**	Parameters:
    '**
    '**	Returns: 
    '**
    '*****************************************************************************
    Private Sub cboDisplay_SelectedIndexChanged(sender As Object, e As System.EventArgs) _
        Handles cboDisplay.SelectedIndexChanged




        ' Does nothing while Load is filling the combo.
        If Not bSetup Then
            If bchanges Then
                ' bchanges is cleared in both branches, so the new display loads even if the save
                ' stopped at the section check.
                If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    btnSave_Click(sender, e)
                    g_bUpdateDBMwAbs = True
                    bchanges = False
                Else
                    bchanges = False
                End If

            End If
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            If cboDisplay.SelectedIndex > -1 Then

                ' The data entry table buffer is refreshed for the newly chosen display before the
                ' lists are reloaded.
                objbuffer = objProxy.GetDataEntryTable(objNAACCRLayout, cboDisplay.Items(cboDisplay.SelectedIndex).value, dbConnection.Custom, g_UserInfo.Initials)

            End If
            ' iCurrentDisplay must be updated before the reloads, because LoadAllFields uses it
            ' for the dictionary lookup.
            iCurrentDisplay = cboDisplay.Items(cboDisplay.SelectedIndex).value
            'load all of the fields in dataentry table
            LoadAllFields()
            'get critical fields currently defined
            LoadSelectedCriticalFields()
            'load to allow changes to be made to search and audit
            LoadEditsetConfig()
            AbstractPlusMDI.Cursor = Cursors.Default
        End If

    End Sub

#End Region

End Class
