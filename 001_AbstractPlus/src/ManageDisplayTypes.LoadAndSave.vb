' Runs the window where the user picks a display and edits which fields it shows, in which
' sections and with which properties, along with its critical fields and edit options. Loading
' fills the display combo. LoadAllFields then builds the selected and available field lists and
' dtDF, which LoadSelectedCriticalFields reads, so that order must hold. Saving flattens the lists
' into pipe-separated strings, stores them under iCurrentDisplay and reloads the lists. The shared
' flags bchanges (unsaved edits) and bSetup (load in progress) drive the save prompts, while
' g_bUpdateDBMwAbs records that a save happened; the MDI menu and toolbar are disabled on load and
' re-enabled on closing.
Imports AbstractPlus.Logger

Partial Public Class ManageDisplayTypes
    Inherits System.Windows.Forms.Form

#Region "Menubar and ToolBar"
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Answering No discards the edits by clearing the flag. Answering Yes leaves the flag to
        ' btnSave_Click, which clears it only when the save succeeds, so a failed save keeps the
        ' form open.
        If bchanges = True Then
            If MessageBox.Show(My.Resources.Resources.SaveChanges, My.Resources.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Call btnSave_Click(sender, e)
                g_bUpdateDBMwAbs = True
            Else
                bchanges = False
            End If
        End If

        ' Close raises FormClosing, which finds bchanges already False and therefore does not
        ' prompt a second time.
        If bchanges = False Then Me.Close()
    End Sub
    Private Sub ManageDisplayTypes_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
        AbstractPlusMDI.Focus()
    End Sub
    ''' <summary>
    ''' Repeats the close prompt so that closing by the title bar or the system menu also offers to
    ''' save.
    ''' </summary>
    Private Sub ManageDisplayTypes_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Cursor = Cursors.WaitCursor

        If bchanges = True Then
            If MessageBox.Show(My.Resources.Resources.SaveChanges, My.Resources.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Call btnSave_Click(sender, e)
                g_bUpdateDBMwAbs = True
            Else
                bchanges = False
            End If
        End If

        ' The flag is still set only when the save stopped early or threw, so cancelling the close
        ' keeps the user's edits on screen.
        If bchanges = True Then
            e.Cancel = True
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' The edit set is cleared only when a save happened during this session: a new, unnamed
        ' one, as the one held is the edit helper's own, which its name must find again.
        If g_bUpdateDBMwAbs = True Then
            objEdset = New EDITS50Wrapper.Editset()
        End If

        ' Reset after its use above so the next session of this form starts without a pending-save
        ' mark.
        g_bUpdateDBMwAbs = False
        ' Pairs with the DisableMDIMenu and DisableMDIToolbar calls in the Load handler.
        Call EnableMDIToolbar()
        Call EnableMDIMenu()

        Me.Cursor = Cursors.Default
    End Sub

#End Region

    Private Sub UnlockFormObject()
        Try
            ' Reaches the tab controls by position, as the control at index 6 of the form's
            ' Controls collection, so reordering controls in the designer changes what gets
            ' enabled.
            For Each Tabctl As Control In Controls.Item(6).Controls
                For Each ctl As Control In Tabctl.Controls
                    ctl.Enabled = True
                Next
            Next

        Catch ex As Exception
            Write("AbstractPlus\ManageDisplayTypes.UnlockFormObject", ex.Message, True)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' The mirror of UnlockFormObject: it disables every control on every tab page of the same
    ''' control.
    ''' </summary>
    Private Sub LockFormObject()
        Try
            For Each Tabctl As Control In Controls.Item(6).Controls
                For Each ctl As Control In Tabctl.Controls
                    ctl.Enabled = False
                Next
            Next

        Catch ex As Exception
            Write("AbstractPlus\ManageDisplayTypes.LockFormObject", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub ManageDisplayTypes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call DisableMDIMenu()
            Call DisableMDIToolbar()

            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            My.Application.DoEvents()

            ' bSetup makes cboDisplay_SelectedIndexChanged return at once while the lists are
            ' filled and the default selection is set below, so no save prompt or extra reload
            ' fires during loading.
            bSetup = True
            g_lDisplayType = 1
            iDisplayDefault = objDisplayHandler.GetDefaultDisplayID(1)
            sDefaultDisplayName = objDisplayHandler.GetDisplayName(iDisplayDefault)

            Call PopulateDisplayTypes(cboDisplay, 1, dbConnection.Custom, True, 0)

            Call PopulateDisplayTypes(lstCurrentTypes, 1, dbConnection.Custom, True, 0)

            'display the display types
            Dim displayname As String = objDisplayHandler.GetDisplayName(iDisplayDefault)
            ' FindString matches by case-insensitive prefix, so it may land on another display
            ' whose name begins with the default's name. The value check below guards against
            ' that.
            cboDisplay.SelectedIndex = cboDisplay.FindString(displayname)

            If cboDisplay.SelectedIndex > -1 Then
                If cboDisplay.Items(cboDisplay.SelectedIndex).value = iDisplayDefault Then
                    lblDefault.Visible = True
                Else
                    lblDefault.Visible = False
                End If
            Else
                lblDefault.Visible = False
            End If

            'display the fields based on the selected display
            If cboDisplay.SelectedIndex > -1 Then
                objbuffer = objDisplayHandler.GetDataEntryTable(cboDisplay.Items(cboDisplay.SelectedIndex).value, g_UserInfo.Initials)
            End If

            ' If the default display is not found, iCurrentDisplay is left unchanged and nothing
            ' is selected.
            If cboDisplay.SelectedIndex > -1 Then iCurrentDisplay = cboDisplay.Items(cboDisplay.SelectedIndex).value

            ' LoadSelectedCriticalFields reads dtDF, which is filled by LoadAllFields, so these
            ' calls must stay in this order.
            LoadAllFields()
            LoadSelectedCriticalFields()
            LoadEditsetConfig(False)

            bSetup = False
            ' Cleared after the loaders so that the freshly loaded state counts as unchanged.
            bchanges = False

            AbstractPlusMDI.Cursor = Cursors.Default

            chkAutoCalculateUponSave.Checked = My.Settings.CSAutoCalculateUponSavingAbstracts

            'Dynamic No AJCC
            If cboDisplay.Text = "Dynamic v18 No AJCC" Then
                'disable
                Call LockFormObject()
            Else
                'enable
                Call UnlockFormObject()
            End If

        Catch ex As Exception
            Write("Problem occurred in ManageDisplayType.ManageDisplayTypes_Load", True)
            Throw ex
        End Try
    End Sub

    Public Sub LoadSectionHeadings()
        ' The sections are fetched before the Try block, so a failure in that call is not logged
        ' here.
        Dim dt As DataTable = objDisplayHandler.GetSections.Tables(0)
        Dim row As DataRow
        Dim Li As ListItem

        Try
            lstSectionDF.Items.Clear()

            For Each row In dt.Rows
                Li = New ListItem()
                ' The audit section is never offered. Every section entry carries the "%s="
                ' prefix, which is how saving and the other list code tell section lines from
                ' field lines.
                If row("sectionname") <> My.Resources.AuditSectionName Then
                    Li.Text = row("sectionname")
                    Li.Value = "%s=" & row("sectionname")
                    lstSectionDF.Items.Add(Li)
                End If
            Next
            ' If no section is left after the audit filter, the list is empty and setting index 0
            ' throws, which the catch logs and rethrows.
            lstSectionDF.SelectedIndex = 0
            lstSectionDF.Refresh()
        Catch ex As Exception
            Write("AbstractPlus\ManageDisplayTypes.LoadSectionHeadings", ex.Message, True)
            Throw ex
        End Try

    End Sub

    Private Sub LoadAllFields()
        Dim desc As String = ""
        Dim item_no As String = ""
        Dim Li As ListItem
        Dim row As DataRow
        Dim sLi As ListItem
        Dim srow As DataRow
        Dim prevHead As String = ""
        Dim value As String
        Dim projectName As String
        Dim projectNo As Integer

        Try
            ' dtDF holds the fields of the display named in cboDisplay.Text, and it is kept
            ' afterwards for LoadSelectedCriticalFields.
            dtDF = objDisplayHandler.LoadDisplayFields(cboDisplay.Text, g_lDisplayType, objApp.DictionaryTable)

            Call LoadSectionHeadings()

            lstSelectedDF.Items.Clear()
            lstAvailableDF.Items.Clear()

            For Each row In dtDF.Rows
                ' A header line is inserted each time the section name changes from the previous
                ' row. The rows are expected to arrive grouped by section, since a section that
                ' reappears later would get a second header.
                If prevHead <> row("sectionname") Then
                    sLi = New ListItem()
                    ' The leading tab marks the line as a header, which btnProperties_Click checks
                    ' to refuse properties on it.
                    sLi.Text = vbTab + My.Resources.DisplayEditErrorsEditField2 & row("sectionname") & My.Resources.DisplayEditErrorsEditField2
                    sLi.Value = "%s=" & row("sectionname")

                    lstSelectedDF.Items.Add(sLi)

                    prevHead = row("sectionname")
                    'Removes the already added section name from the list 
                    Dim SeckIndex As Integer
                    ' Removes the section from the section picker so only unused sections stay
                    ' offered. FindString matches by prefix, so the first name beginning with this
                    ' one is removed.
                    SeckIndex = lstSectionDF.FindString(row("sectionname"))

                    If SeckIndex <> -1 Then
                        lstSectionDF.Items.RemoveAt(SeckIndex)
                        lstSectionDF.Refresh()
                    End If
                End If

                ' adding fields to the gbx list
                Li = New ListItem()

                desc = row("Description")
                item_no = row("naaccr_item_no")
                ' The encoded value comes out as, for example, "%n=400%p=False%i=False%v=%l= Site"
                ' for item 400 with an empty default and label "Site". Note the space after "%l=".
                value = String.Format("%n={0}%p={1}%i={2}%v={3}%l= {4}", item_no, row("protected"), row("invisible"), row("defaultval"), row("DisplayLabel"))

                Li.Value = value
                Li.Text = String.Format("{0} [{1}]", desc, item_no)

                'Validates the text and Value associated with the Edit name in the Selected Display field section 
                Li.Text = SetListItemsText(Li)

                lstSelectedDF.Items.Add(Li)
            Next

            For Each srow In objNAACCRLayout.Rows
                Li = New ListItem()
                desc = srow("FieldDescription")

                ''Replace Project # by project name
                If desc.ToUpper.IndexOf("PROJECT") >= 0 Then
                    projectNo = desc.Substring(7)
                    projectName = objDisplayHandler.GetProjectName(projectNo)
                    If projectName.Length > 0 Then
                        desc = String.Format("{0} -- {1}", desc, projectName)
                    Else
                        ' Project slots that have no project name are left out of the available
                        ' list entirely.
                        Li = Nothing
                        Continue For
                    End If
                End If

                item_no = srow("FieldNumber")
                Li.Text = String.Format("{0} [{1}]", desc, item_no)
                ' Available items carry only the item number, the protected flag and a false
                ' invisible flag, without the %v and %l parts that displayed fields have.
                value = String.Format("%n={0}%p={1}%i=False", item_no, srow("FieldProtected"))
                Li.Value = value

                ' A field already shown on the display is not offered again, judged by a
                ' case-insensitive prefix match on the list text.
                If lstSelectedDF.FindString(Li.Text) = -1 Then
                    lstAvailableDF.Items.Add(Li)
                End If
            Next

        Catch ex As Exception
            Write("AbstractPlus\ManageDisplayTypes.LoadAllFields", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub LoadSelectedCriticalFields()
        Dim Li As ListItem
        Dim drow As DataRow
        Dim desc As String = ""
        Dim item_no As String = ""
        Dim Ilist As ListItem
        Dim dt As DataTable
        Dim row As DataRow

        Try
            dt = objDisplayHandler.LoadCriticalFields(cboDisplay.Text, g_lDisplayType)
            lstAvailableCF.Items.Clear()
            lstSelectedCF.Items.Clear()

            For Each drow In dt.Rows
                Li = New ListItem()
                ' Critical items store the bare item number as their value, unlike display-field
                ' items, and btnSave_Click joins these values directly.
                desc = objNAACCRDict.GetFieldDescriptionByNAACCR_Item_no(drow("naaccr_item_no"), objNAACCRLayout)
                item_no = drow("naaccr_item_no")
                Li.Text = String.Format("{0} [{1}]", desc, item_no)
                Li.Value = item_no
                lstSelectedCF.Items.Add(Li) ' for selected critical fields list
            Next
            ' The candidates come from dtDF, so only fields already on the display can be made
            ' critical.
            For Each row In dtDF.Rows
                Ilist = New ListItem()
                desc = row("description")
                item_no = row("naaccr_item_no")
                Ilist.Text = String.Format("{0} [{1}]", desc, item_no)
                Ilist.Value = item_no

                If lstSelectedCF.FindString(Ilist.Text) = -1 Then
                    lstAvailableCF.Items.Add(Ilist) ' Available Critical fields list
                End If

                Ilist = Nothing
            Next

        Catch ex As Exception
            ' Like the other loaders, this logs and rethrows.
            Write("AbstractPlus\ManageDisplayTypes.LoadSelectedCriticalFields", ex.Message, True)
            Throw ex
        End Try

    End Sub

    Private Sub btnProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProperties.Click
        Dim Ival As Integer
        Dim fieldname As String

        If lstSelectedDF.SelectedItems.Count = 0 Then
            MessageBox.Show(My.Resources.SelectDataItem, My.Resources.Resources.PropertiesTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' A leading tab marks a section header, and section headers have no field properties.
        If lstSelectedDF.SelectedItem.ToString.Substring(0, 1) <> vbTab Then


            If lstSelectedDF.SelectedItems.Count = 1 Then
                Ival = lstSelectedDF.Items(lstSelectedDF.SelectedIndex).text.ToString.IndexOf("{")

                ' The texts built in this form use square brackets, so a brace appears only if the
                ' text was otherwise altered. Without one, the whole trimmed text is taken as the
                ' field name. With one, the character before it is dropped as well.
                If Ival >= 0 Then fieldname = lstSelectedDF.Items(lstSelectedDF.SelectedIndex).text.ToString.Trim.Substring(0, Ival - 1) Else fieldname = lstSelectedDF.Items(lstSelectedDF.SelectedIndex).text.ToString.Trim
                With FieldProperties
                    .strItemVal = lstSelectedDF.Items(lstSelectedDF.SelectedIndex).value
                    .strFieldName = fieldname
                    .Text = String.Format("{0} {1}", FieldProperties.Text, fieldname)
                    .ShowDialog(Me)
                    ' Set whenever the dialog was shown, whatever the user did in it, so closing
                    ' afterwards always offers to save.
                    bchanges = True
                End With
            Else
                MessageBox.Show(My.Resources.Resources.FieldPropMultiError, My.Resources.Resources.PropertiesTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            MessageBox.Show(My.Resources.Resources.SectionPropError, My.Resources.Resources.PropertiesTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub btnPrintDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintDF.Click
        With g_ReportsGenerator
            .bDBAudit = False
            .strReportName = String.Format("{0}\{1}", objAppConfig.ReportTempaltePath, My.Resources.ReportDisplayFields)
            .strFullReportName = My.Resources.ReportDisplayFields
            ' The selected display's ID is placed directly into the SQL, which joins the display
            ' fields to the dictionary table and to PREFERENCES for the display name.
            .strSQL = String.Format("Select DisplayFields.DefaultVal, DisplayFields.DisplayID, DisplayFields.FieldSequence, DisplayFields.NAACCR_Item_No, DisplayFields.Protected AS Pro, " _
                                  & "DisplayFields.Invisible, DisplayFields.Sectionname, DisplayFields.DisplayLabel, {0}.Description, {0}.FieldName, PREFERENCES.DisplayName " _
                                  & "FROM DisplayFields, {0}, PREFERENCES " _
                                  & "WHERE DisplayFields.NAACCR_Item_No = {0}.NAACCR_Item_No " _
                                  & "AND DisplayFields.DisplayID = PREFERENCES.DisplayID " _
                                  & "AND DisplayFields.DisplayID = {1}" _
                                  , objApp.DictionaryTable, (cboDisplay.SelectedItem.value))
            .ConfigureReports()
        End With

    End Sub
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            With AbstractPlusMDI
                .Cursor = Cursors.WaitCursor
                .tsStatus.Text = My.Resources.StatusLabelSavingDisplay
                .ProgressBar.Style = ProgressBarStyle.Marquee
                .ProgressBar.Visible = True
            End With

            ' saving critical fields
            Dim Cfields As String
            Dim Li As ListItem
            Dim Ioptionslist As Integer
            Cfields = ""
            For Each Li In lstSelectedCF.Items

                ' Each value is followed by a pipe, including the last: items 400 and 410 give
                ' "400|410|", and an empty list gives "".
                Cfields = String.Format("{0}{1}|", Cfields, Li.Value)

            Next

            ' The edit options form a bit mask that starts at zero: SEER77 is 1, SEER2000 is 2 and
            ' AJCC is 4, so SEER77 together with AJCC gives 5.
            If chkSEER77.Checked = True Then
                Ioptionslist = 1
            End If

            If chkSEER2000.Checked = True Then
                Ioptionslist = Ioptionslist + 2
            End If


            If chkAJCC.Checked = True Then
                Ioptionslist = Ioptionslist + 4
            End If


            Call SaveEditOptions()
            ' Critical fields, edit exceptions and edit options are stored before the
            ' display-field check below, so they stay saved even when that check stops the save.
            If cboDisplay.SelectedIndex > -1 Then
                objDisplayHandler.SaveCriticalFields(iCurrentDisplay, Cfields)
                objProxy.SaveEditExceptions(objEditHelper.CurrentEditset, iCurrentDisplay, dbConnection.Custom)

                objDisplayHandler.SaveEditsetOptions(Ioptionslist, iCurrentDisplay, objEditsetPref, False, False, False)
            End If

            ' save displayfields
            Dim DFields As String = ""
            For Each Li In lstSelectedDF.Items
                ' Only the first item is checked, because DFields is empty only then. The display
                ' must begin with a section line, or nothing is saved and bchanges stays set.
                If String.IsNullOrEmpty(DFields) AndAlso Li.Value.Substring(0, 3) <> "%s=" Then
                    MessageBox.Show(My.Resources.DisplayMissingSection, My.Resources.SaveDisplayTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelDisplayNotSaved
                    GoTo ResetStatus
                End If
                ' Produces, for example, "%s=Demographics|%n=390%p=False%i=False%v=%l= Site|",
                ' with section and field entries in list order.
                DFields = String.Format("{0}{1}|", DFields, Li.Value)
            Next
            If cboDisplay.SelectedIndex > -1 Then
                objDisplayHandler.AddDisplayFields(iCurrentDisplay, DFields)
            End If
            If bchanges Then g_bUpdateDBMwAbs = True
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            LoadAllFields()
            LoadSelectedCriticalFields()
            LoadEditsetConfig(False)

            AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelDisplaySaved
            bchanges = False

' Both the successful path and the missing-section path reach this label. On the latter, the
' reload below replaces the unsaved list contents with the stored ones while bchanges stays True.
ResetStatus:
            With AbstractPlusMDI
                .ProgressBar.Style = ProgressBarStyle.Continuous
                .ProgressBar.Visible = False
                .Cursor = Cursors.Default
            End With

            LoadAllFields()
            LoadSelectedCriticalFields()
            LoadEditsetConfig(False)

            AbstractPlusMDI.Cursor = Cursors.Default
        Catch ex As Exception
            ' The error is shown rather than rethrown, so callers such as the close handlers find
            ' bchanges still True and keep the form open.
            Write("Problem occurred in ManageDispalyTypes" & ex.Message, True)
            MessageBox.Show(ex.Message, "Saving Display Type Setting", MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' The tab control's SelectedIndexChanged is wired here too, so switching tabs also prompts and
    ''' reloads.
    ''' </summary>
    Private Sub cboDisplay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDisplay.SelectedIndexChanged, tabManageDT.SelectedIndexChanged
        If bSetup = True Then
            Exit Sub
        End If

        If bchanges = True Then
            If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' This runs before iCurrentDisplay is reassigned, so the pending edits are saved
                ' to the display they were made on.
                Call btnSave_Click(sender, e)
                g_bUpdateDBMwAbs = True
            End If
            ' Unlike the close handlers, this clears the flag whatever the answer, so answering No
            ' discards the edits when the display changes.
            bchanges = False
        End If

        If cboDisplay.SelectedIndex > -1 Then
            If cboDisplay.Items(cboDisplay.SelectedIndex).value = iDisplayDefault Then
                lblDefault.Visible = True
            Else
                lblDefault.Visible = False
            End If
        Else
            lblDefault.Visible = False
        End If

        AbstractPlusMDI.Cursor = Cursors.WaitCursor

        iCurrentDisplay = cboDisplay.Items(cboDisplay.SelectedIndex).value
        g_lDisplayID = iCurrentDisplay

        If cboDisplay.SelectedIndex > -1 Then
            ' Here the data-entry table comes from objProxy with the NAACCR layout, whereas the
            ' Load handler gets it from objDisplayHandler.
            objbuffer = objProxy.GetDataEntryTable(objNAACCRLayout, cboDisplay.Items(cboDisplay.SelectedIndex).value, dbConnection.Custom, g_UserInfo.Initials)
        End If


        LoadAllFields()
        LoadSelectedCriticalFields()
        LoadEditsetConfig(False)

        AbstractPlusMDI.Cursor = Cursors.Default

        'Dynamic No AJCC
        If cboDisplay.SelectedItem.ToString = "Dynamic v18 No AJCC" Then
            'disable
            Call LockFormObject()
        Else
            'enable
            Call UnlockFormObject()
        End If

    End Sub
End Class
