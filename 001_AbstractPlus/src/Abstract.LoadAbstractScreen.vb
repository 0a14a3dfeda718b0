' Loads the abstract-editing screen, copies values between its field controls and a row buffer,
' and shows edit errors on field labels. LoadAbstractPlusMain resets the error state and shows the
' main form, then picks a display ID from the case-find, audit or default mode. It then builds
' either the audit view (LoadAuditAbstractPlusMain) or the normal view (panels, fields and
' optional SSDI fields), sets which menus and toolbar buttons are enabled, and may run edits and
' open the errors window. SetErrorMessages turns colErrors and g_sMissingCritical into
' ErrorProvider tips on labels named "lbl" plus a field number. The methods share module globals
' such as g_pnlMain, g_pnlAlternate, objbuffer and the g_b* mode flags.
Imports System.Data.SqlClient
Imports System.Reflection
Imports AbstractPlus.BLL
Imports AbstractPlus.DAL
Imports AbstractPlus.Entities
Imports AbstractPlus.Utility
Imports AbstractPlus.Logger
Imports XMLExchangePlus
Imports TNM_Staging.TNM9_New
Imports TNM_Staging.TNM9_SSDI
Imports TNM_Staging.TNM9_TStages
Imports TNM_Staging.TNM9_MStages
Imports TNM_Staging.TNM9_NStages

Partial Module Abstract

    ''' <summary>
    ''' Each error field's label is looked up in the main panel first, then the alternate panel. A
    ''' label hit by several errors keeps its existing tip and gets each new edit name and message
    ''' added below it.
    ''' </summary>
    Public Sub SetErrorMessages()
        Dim err As Windows.Forms.Control = Nothing
        Dim ErrorFieldNum As String
        Dim FieldLoop As Integer
        Dim ErrorLoop As Integer
        Dim sTip As String = String.Empty

        Try

            ' The merge below reads GetError back into the new tip, so clearing first stops tips
            ' from an earlier run from being copied in again.
            g_ErrorProvider.Clear()

            ' The loops count from 1 over zero-based lists, which is why every index subtracts 1.
            For ErrorLoop = 1 To colErrors.Count
                Dim objError = colErrors(ErrorLoop - 1)
                Dim objErrorFields As List(Of EDITS50Wrapper.ErrorField) = objError.ErrorFields
                For FieldLoop = 1 To objErrorFields.Count
                    ErrorFieldNum = objErrorFields(FieldLoop - 1).FieldNumber

                    'Set error label
                    If g_pnlMain.Controls.Find("lbl" & ErrorFieldNum, True).Length > 0 Then
                        ' Find with True searches nested containers too, and the first match is
                        ' used.
                        err = g_pnlMain.Controls.Find("lbl" & ErrorFieldNum, True)(0)
                    ElseIf g_pnlAlternate.Controls.Find("lbl" & ErrorFieldNum, True).Length > 0 Then
                        err = g_pnlAlternate.Controls.Find("lbl" & ErrorFieldNum, True)(0)
                    End If

                    ' err is set back to Nothing after each use, so a field with no label in
                    ' either panel is skipped instead of writing to the previous label.
                    If Not err Is Nothing Then
                        ' sTip is empty at the start of each field, so it is seeded with the
                        ' label's current tip and a line break. For example, a label already
                        ' showing edit A's block gets edit B's block added under it.
                        If String.IsNullOrEmpty(sTip) Then
                            If g_ErrorProvider.GetError(err).Length > 0 Then
                                sTip = String.Format("{0}{1}", g_ErrorProvider.GetError(err), vbCrLf)
                            End If
                        End If

                        ' The edit block is added only when IndexOf returns -1 or 0. Once a block
                        ' is present, its message sits after the "Edit:" line at an index of 1 or
                        ' more, so a message already on the label is not listed twice.
                        If sTip.IndexOf(colErrors(ErrorLoop - 1).Message.Trim) < 1 Then
                            sTip = String.Format("{0}Edit: {1}{2}", sTip, colErrors(ErrorLoop - 1).EditName.ToString().Trim(), vbCrLf)
                            sTip = String.Format("{0}Error: {1}{2}", sTip, colErrors(ErrorLoop - 1).Message.Trim(), vbCrLf)
                        End If

                        g_ErrorProvider.SetError(err, sTip)
                        ' Cleared so that the next field starts from its own label's existing tip.
                        sTip = String.Empty
                        err = Nothing

                    End If
                Next
            Next

            ' After ReDim g_sMissingCritical(0), UBound is 0 and this loop does not run.
            ' Otherwise it reads slots 1 through UBound, where CheckCriticalFields puts them.
            For FieldLoop = 1 To UBound(g_sMissingCritical)

                'Set error label
                If g_pnlMain.Controls.Find("lbl" & objNAACCRDict.GetNAACCRNumberByFieldName(g_sMissingCritical(FieldLoop)), True).Length > 0 Then
                    ' Entries in g_sMissingCritical are field names, so objNAACCRDict turns each
                    ' one into the NAACCR number that forms the label name.
                    err = g_pnlMain.Controls.Find("lbl" & objNAACCRDict.GetNAACCRNumberByFieldName(g_sMissingCritical(FieldLoop)), True)(0)
                ElseIf g_pnlAlternate.Controls.Find("lbl" & objNAACCRDict.GetNAACCRNumberByFieldName(g_sMissingCritical(FieldLoop)), True).Length > 0 Then
                    err = g_pnlAlternate.Controls.Find("lbl" & objNAACCRDict.GetNAACCRNumberByFieldName(g_sMissingCritical(FieldLoop)), True)(0)
                End If

                If Not err Is Nothing Then
                    If String.IsNullOrEmpty(sTip) Then
                        If g_ErrorProvider.GetError(err).Length > 0 Then
                            sTip = String.Format("{0}{1}", g_ErrorProvider.GetError(err), vbCrLf)
                        End If
                    End If

                    ' Only the resource title is added, with no field-specific text. It goes after
                    ' any edit errors set on the same label by the first loop.
                    sTip = String.Format("{0}{1}{2}", sTip, My.Resources.MissingCriticalFieldTitle, vbCrLf)
                    g_ErrorProvider.SetError(err, sTip)
                    sTip = String.Empty
                    err = Nothing
                End If
            Next
        Catch ex As Exception
            ' The failure is logged here and rethrown so the caller still sees it.
            Log.Write("AbstractPlus\Abstract.SetErrorMessages", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Rows.Find searches dtControl's primary key using the item number as a string. When no row
    ''' matches, Label becomes empty, length becomes 0 and PromptingValue is left as passed in.
    ''' Integer.Parse throws if FieldLength is not numeric.
    ''' </summary>
    Private Sub GetNAACCRItemProperty(ItemNo As Integer, ByRef Label As String, ByRef length As Integer, ByRef PromptingValue As String)

        Dim drNAACCR As DataRow = dtControl.Rows.Find(ItemNo.ToString)

        If Not drNAACCR Is Nothing Then
            Label = drNAACCR("Description").ToString

            length = Integer.Parse(drNAACCR("FieldLength").ToString)
            PromptingValue = drNAACCR("PromptingValue").ToString

        Else
            Label = ""
            length = 0
        End If
    End Sub

    Public Sub LoadAbstractPlusMain()

        ' The edit error count, error list and missing-critical list are reset before anything
        ' else loads. ReDim to (0) makes the missing-critical loop in SetErrorMessages run zero
        ' times until that list is filled again.
        g_iEDITSErrorCount = 0
        colErrors.Clear()
        ReDim g_sMissingCritical(0)

        Try

            ' This flag and bSetup are cleared at the end of the load, and also before an
            ' exception is rethrown.
            g_bLoadingAbstract = True

            'setup main form
            With AbstractPlusMDI
                .Cursor = Cursors.WaitCursor
                .tsStatus.Text = My.Resources.LoadAbs
                .ToolStrip.Enabled = True
                .MenuStrip.Enabled = True
            End With

            With AbstractPlusMain
                ' LoadDeriveField runs before the form enters setup mode and before other forms
                ' are closed.
                General.LoadDeriveField()
                .Text = String.Empty
                ' bSetup stays True while controls are built. It is cleared at the end of the load
                ' and also in the Catch block.
                .bSetup = True
                General.CloseOpenForms()

                .MdiParent = AbstractPlusMDI
                ' The form is shown before g_pnlMain is taken from its pnlAbstract, which the
                ' later field-building calls use.
                .Show()
                g_pnlMain = .pnlAbstract
                ' The split container stays hidden while fields are created and is shown again
                ' after the menus are set.
                .SplitContainer1.Visible = False
                DisposeChildControls(AbstractPlusMain.pnlText)
                .pnlText.Controls.Clear()
                .cboDisplayTypes.Visible = True
                .cboDisplayTypes.Enabled = True
                .lblDisplayTypes.Visible = True
                ' DoEvents lets the form repaint before the slower loading work starts.
                My.Application.DoEvents()

                ' Case-find and audit both take GetAuditDisplayID(2). Case-find hides the
                ' display-type picker, while audit only disables it. Otherwise the default display
                ' for g_lDisplayType is used.
                If g_bCaseFind Then
                    g_lDisplayID = objDisplayHandler.GetAuditDisplayID(2)
                    .cboDisplayTypes.Visible = False
                    .lblDisplayTypes.Visible = False
                ElseIf g_bAudit Then
                    g_lDisplayID = objDisplayHandler.GetAuditDisplayID(2)
                    .cboDisplayTypes.Enabled = False
                Else
                    g_lDisplayID = objDisplayHandler.GetDefaultDisplayID(g_lDisplayType)
                End If

                ' The edit-set preference is keyed by display ID. Its ExeOption goes to the
                ' current edit set here, and its RunOnOpen decides below whether edits run once
                ' the load finishes.
                objEditsetPref = objEditHelper.GetEditsetPreference(g_lDisplayID)
                objEditHelper.CurrentEditset.ExecuteOption = objEditsetPref.ExeOption
                ' Section headings are filled before the branch, because both the audit and normal
                ' paths use this combo.
                PopulateSectionHeadings(.cboAbstractSections, g_lDisplayID)

                If g_bAudit Then
                    LoadAuditAbstractPlusMain()
                Else
                    ' The normal path lists display types from the Custom connection and selects
                    ' the current one by matching its display name.
                    General.PopulateDisplayTypes(.cboDisplayTypes, 1, dbConnection.Custom, True, 0)
                    .cboDisplayTypes.SelectedIndex = .cboDisplayTypes.FindString(objDisplayHandler.GetDisplayName(g_lDisplayID))
                    .cboDisplayTypes.Refresh()
                    ' The audit path sets g_cboSections inside LoadAuditAbstractPlusMain instead.
                    g_cboSections = .cboAbstractSections

                    If g_bCaseFind Then
                        SetEditSet(g_lDisplayID, dbConnection.Custom, True)
                    Else
                        SetEditSet(g_lDisplayID, dbConnection.Custom, True)
                    End If

                    ' Panels are loaded and fields initialised first; SSDI fields are added only
                    ' after that, when the 2018 staging library is enabled.
                    LoadPanel()
                    InitAbstractFields()
                    ' when initializing is done, loop through all SSDI fields and add them to the schema object for future computation
                    If enable2018StagingLibrary Then
                        InitSSDI(tnm9_SchemaAJCCObj)
                    End If

                    RepositionControls("")

                    ' If building the fields marked the abstract as changed, it is saved once. The
                    ' flag is then cleared so the fresh load does not count as a user edit.
                    If g_bAbstractChanged Then
                        SaveAbstracts(True)
                    End If
                    g_bAbstractChanged = False
                End If
            End With

            With AbstractPlusMDI
                ' While an abstract is open, opening, creating, importing and exporting are turned
                ' off, and saving, closing, printing and edit re-checks are turned on.
                .AuditorMenu.Enabled = False
                .AdminMenu.Enabled = False
                .ReportMenu.Enabled = False
                .MnuOpenAbstract.Enabled = False
                .MnuNewAbstract.Enabled = False
                .MnuImportAbstracts.Enabled = False
                .MnuExtractAbstracts.Enabled = False
                .TsbNewAbstract.Enabled = False
                .MnuSaveAbstracts.Enabled = True
                .MnuCloseAbstract.Enabled = True
                .MnuPrintCurrent.Enabled = True
                .TsbOpenFindAbstract.Enabled = False
                .TsbPrintCurrent.Enabled = True
                .TsbImport.Enabled = False
                .TsbExport.Enabled = False
                .TsbCloseAbstract.Enabled = True
                .TsbSave.Enabled = True
                .TsbReCheckEDITS.Enabled = True

                ' Copying is allowed only for an existing abstract that is opened outside audit
                ' and case-find modes.
                If (g_bNew Or g_bAudit Or g_bCaseFind) Then
                    .MnuCopyAbstract.Enabled = False
                    .TsbCopy.Enabled = False
                Else
                    .MnuCopyAbstract.Enabled = True
                    .TsbCopy.Enabled = True
                End If

                ' Audit and case-find override the print settings above and also turn off reports.
                If (g_bAudit Or g_bCaseFind) Then
                    .ReportMenu.Enabled = False
                    .MnuPrintAll.Enabled = False
                    .MnuPrintCurrent.Enabled = False
                    .TsbPrintCurrent.Enabled = False
                End If
            End With

            My.Application.DoEvents()

            ' Both panels and the split container are revealed only after all controls exist.
            g_pnlMain.Visible = True
            g_pnlAlternate.Visible = True
            AbstractPlusMain.SplitContainer1.Visible = True

            My.Application.DoEvents()

            ' Edits run on open only when the preference asks for it and an abstract is selected.
            ' The result is stored in g_iEDITSErrorCount.
            If objEditsetPref.RunOnOpen And g_iSelectedAbstract > 0 Then
                If g_iSelectedAbstract > 0 Then
                    g_iEDITSErrorCount = RunEdit(True)
                End If


                With DisplayEditErrors
                    ' The errors window is docked on the right side of the MDI frame. For example,
                    ' a frame 1600 wide gives a width of CInt(1600/2.21+25) = 749 and a Left of
                    ' 1600-749-10 = 841.
                    .Width = CInt(AbstractPlusMDI.Width / 2.21 + 25)
                    .Left = AbstractPlusMDI.Width - DisplayEditErrors.Width - 10
                    .Top = 25
                    .Height = AbstractPlusMDI.Height - 35
                    .WindowState = FormWindowState.Normal
                    .sField = String.Empty
                    .Show(AbstractPlusMDI)
                End With
            End If


            ' Schema validation and UpdateDisplay run after every field has been loaded, since
            ' both follow field creation.
            General.ValidateSchemaNumber()
            UpdateDisplay()

            WindowMenus.DisableWindowsMenus_ButtonsExceptClose(AbstractPlusMain)

            With AbstractPlusMDI
                .Cursor = Cursors.Default
                .tsStatus.Text = My.Resources.StatusLabelReady
            End With

            ' Both flags are cleared last, so handlers checking them treat the whole load as
            ' setup.
            AbstractPlusMain.bSetup = False
            g_bLoadingAbstract = False

        Catch ex As Exception
            ' Clearing the flags before rethrowing keeps a failed load from leaving the form in
            ' setup mode.
            AbstractPlusMain.bSetup = False
            g_bLoadingAbstract = False
            Log.Write("AbstractPlus\Abstract.LoadAbstractPlusMain", ex.Message, True)
            Throw ex
        End Try
    End Sub

    '<summary>
    'Initialize/load all SSDI variable to show on the abstract.
    '</summary>
    Private Function InitSSDI(ByRef schemaAJCCObj As TNM9_SchemaAJCC) As Integer
        ' Returns -1 after a message when no SSDI panel exists. Otherwise it returns the number of
        ' SSDI items loaded, which is 0 when the schema is not ready or its SchemaID is blank.
        Dim iCount As Integer = 0
        Dim iSSDICount As Integer = 0
        Dim ssdiPanel As New Panel
        Try
            ' IsSSDIPanelExists receives ssdiPanel; that same panel is the one named in the
            ' message and used as the container for the SSDI fields.
            If Not TNM9_Method.IsSSDIPanelExists(ssdiPanel) Then
                MessageBox.Show(ssdiPanel.Name + " section doesn't exists in Abstract Display")
                Return -1
            End If

            If TNM9_Method.TNM9_IsReadyForBasicSchema(schemaAJCCObj, iCount) Then
                If Not schemaAJCCObj.SchemaID Is Nothing AndAlso schemaAJCCObj.SchemaID.Trim <> "" Then
                    Dim ssdiValues As List(Of TNM9_Staging.DataItem) = schemaAJCCObj.SSDIField

                    'build SSDI value + order data buffer
                    objSSDIBuffer = TNM9_Method.GetSSDIBuffer(ssdiValues, g_lDisplayID)

                    '' load SSDI field on User Defined Field (OldMisc Panel)
                    If enable2018StagingLibrary Then
                        If Not (ssdiValues Is Nothing And enable2018StagingLibrary) Then
                            If enable2018StagingLibrary Then
                                ' The SSDI controls are created in the panel first and then
                                ' filled, so the values have controls to go into. The returned
                                ' count is the number of SSDI items.
                                TNM9_Method.CreateSSDIFields(ssdiPanel, schemaAJCCObj)

                                'load SSDI value
                                LoadSSDIValues(ssdiPanel, ssdiValues)
                                iSSDICount = ssdiValues.Count
                            End If
                        End If
                    End If
                End If
            End If
            Return iSSDICount

        Catch ex As Exception
            Log.Write(" ThenAbstractPlus\TNM9_Method.InitSSDI", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Fills the combo with ListItems from GetDistinctSections for the display. Sections HIDDEN,
    ''' SYSTEM FIELDS and TEXT FIELDS are left out, and the list is left with no selection before
    ''' the change handler is attached.
    ''' </summary>
    Public Sub PopulateSectionHeadings(ByRef cbo As ComboBox, iDisplayID As Integer)
        Dim dt As DataTable
        Dim dr As DataRow
        Dim li As ListItem
        Dim connection As OleDbConnection

        Try
            If g_bAudit Or g_bCaseFind Then
                connection = dbConnection.Audit
            Else
                connection = dbConnection.Custom
            End If

            dt = objLookupHandler.GetDistinctSections(CShort(iDisplayID)).Tables(0)

            With cbo
                .Items.Clear()

                For Each dr In dt.Rows
                    li = New ListItem
                    li.Text = dr("sectionname")
                    li.Value = dr("sectionID")

                    ' The section names are upper-cased before comparing, so the excluded names
                    ' match in any letter case.
                    If dr("sectionname").ToString.ToUpper <> "HIDDEN" And dr("sectionname").ToString.ToUpper <> "SYSTEM FIELDS" And _
                        dr("sectionname").ToString.ToUpper <> "TEXT FIELDS" Then
                        .Items.Add(li)
                    End If
                Next dr

                ' The selection is cleared before AddHandler runs, so this reset does not call
                ' g_cboSections_Changed when the handler is first attached.
                .SelectedIndex = -1
                .Refresh()

                AddHandler .SelectedValueChanged, AddressOf g_cboSections_Changed

            End With

        Catch ex As Exception
            Log.Write("Problem occurred In General.PopulateSectionHeadings", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Audit view: display types and the edit set come from the Audit connection. g_bNew takes the
    ''' result of CheckForAuditRecord, and the status and blind flags are read for the selected
    ''' display before the audit fields are created and initialised.
    ''' </summary>
    Public Sub LoadAuditAbstractPlusMain()
        Dim bAuditCheck As Boolean


        Try
            With AbstractPlusMain
                g_cboSections = .cboAbstractSections
                General.PopulateDisplayTypes(.cboDisplayTypes, 2, dbConnection.Audit, False, g_lDisplayID)
                .cboDisplayTypes.SelectedIndex = .cboDisplayTypes.FindString(objDisplayHandler.GetDisplayName(g_lDisplayID))
                .cboDisplayTypes.Refresh()
                SetEditSet(g_lDisplayID, dbConnection.Audit, True)
                bAuditCheck = objDBManager.CheckForAuditRecord(g_iSelectedAbstract)
                g_bNew = bAuditCheck
                g_iStatus = objDBManager.GetAuditAbstractStatus(g_iSelectedAbstract)
                g_bBlind = objDisplayHandler.GetBlindState(.cboDisplayTypes.Items(.cboDisplayTypes.SelectedIndex).Text, g_lDisplayType)
                g_bBlindText = objDisplayHandler.GetBlindTextState(.cboDisplayTypes.Items(.cboDisplayTypes.SelectedIndex).Text, g_lDisplayType)

                ' An audit counts as complete only when there are no edit errors and the status is
                ' neither 0 nor 2. A complete audit also turns off both blind flags.
                If g_iEDITSErrorCount > 0 Or g_iStatus = 0 Or g_iStatus = 2 Then
                    g_bAuditComplete = False
                Else
                    g_bAuditComplete = True
                    g_bBlind = False
                    g_bBlindText = False
                End If

                ' Fields are created, DoEvents lets the screen repaint, and only then are the
                ' fields initialised.
                CreateAuditAbstractFields()
                My.Application.DoEvents()
                InitAuditAbstractFields()
            End With

        Catch ex As Exception
            ' The user sees the contact-support warning first; the error is then logged and
            ' rethrown.
            MessageBox.Show(My.Resources.ContactSupportMsg, My.Resources.ContactSupportTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Log.Write("AbstractPlus\Abstract.LoadAuditAbstractPlusMain " & ex.Message, True)
            Throw ex
        End Try
    End Sub

    Public Sub RefreshPanel()
        g_pnlMain.Refresh()
    End Sub


    ''' <summary>
    ''' Shows a disabled TextBox with the system control colour and an enabled one with white. The
    ''' cast throws if the sender is not a TextBox.
    ''' </summary>
    Public Sub EnableChanged(sender As Object, a As EventArgs)
        Dim nextTB As TextBox = CType(sender, TextBox)
        If nextTB.Enabled = False Then
            nextTB.BackColor = Color.FromKnownColor(KnownColor.Control)
        Else
            nextTB.BackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Writes each buffer row's FieldValue from the control whose name equals its FieldNumber. The
    ''' search looks at the main panel's direct children first (Find with False), then the alternate
    ''' panel's. Rows with no matching control keep their current value.
    ''' </summary>
    Public Sub LoadAbstractDataBufferFromUI()
        Dim ctl As Windows.Forms.Control
        Dim sFieldValue As String
        Dim cbo As RPCombobox.RPCombobox

        Try
            For Each dr As DataRow In objbuffer.Rows
                If g_pnlMain.Controls.Find(dr("FieldNumber"), False).Length > 0 Then
                    ctl = g_pnlMain.Controls.Find(dr("FieldNumber"), False)(0)
                ElseIf g_pnlAlternate.Controls.Find(dr("FieldNumber"), False).Length > 0 Then
                    ctl = g_pnlAlternate.Controls.Find(dr("FieldNumber"), False)(0)
                Else
                    ctl = Nothing
                End If

                sFieldValue = String.Empty

                If Not ctl Is Nothing Then
                    ' The type check compares full type names, so only exact RPCombobox instances
                    ' take the selected item's Value. Any other control gives its Text.
                    If ctl.GetType.FullName = GetType(RPCombobox.RPCombobox).FullName Then
                        cbo = ctl
                        ' A combobox with nothing selected writes an empty string.
                        If cbo.SelectedIndex <> -1 Then
                            sFieldValue = cbo.SelectedItem.Value
                        End If
                    Else
                        sFieldValue = ctl.Text
                    End If

                    dr("FieldValue") = sFieldValue
                End If
            Next dr
        Catch ex As Exception
            Log.Write("AbstractPlus\Abstract.LoadAbstractDataBufferFromUI", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    '''  Get copy to clipboard data and save fixed value to appropriate field
    ''' </summary>
    ''' <param name="strNew">copy clipboard data</param>
    ''' <param name="strFieldNum">field# to search</param>
    ''' <param name="bSetFocus">Optional: True to set focus on current searched field; False otherwise</param>
    ''' <param name="bAuditComment">Optional: False (Default) don't show the audit comment user input form bAuditComment = True then will fire the User Input form</param>
    ''' <remarks>
    ''' </remarks>
    Sub CopyDataItemValu(ByVal strNew As String, ByVal strFieldNum As String, Optional bSetFocus As Boolean = True, Optional bAuditComment As Boolean = False, Optional ByVal sField As String = "")
        ' Setup Variables for searching through the Abstract
        Dim actl As Windows.Forms.Control = Nothing
        Dim i As Integer = 0
        Dim sNewTemp As String = strNew

        Dim cboCtl As RPCombobox.RPCombobox
        Dim cboItem As ListItem
        Try
            ' Non-ASCII characters are replaced using ChrW(0). The result is compared with the
            ' original copy only to decide whether to log.
            strNew = ReplaceNonASCII(strNew, ChrW(0))

            If strNew <> sNewTemp Then
                Log.Write("AbstractPlus\Abstract.UpdateAbstractFieldData " & vbCrLf & "Non ASCIII characters were found In NAACCR Item No " & strFieldNum, True)
            End If

            ' The field is searched for in the main panel first and then in pnlText, both through
            ' nested containers. The alternate panel is not searched.
            With g_pnlMain
                If .Controls.Find(strFieldNum, True).Length > 0 Then
                    'This reads the Name and not the Text values
                    '       which fixes a problem if the data value coincidentally matches
                    '       the Numbers Only, Letters Only or First Letter Upper Case
                    actl = .Controls.Find(strFieldNum, True)(0)

                ElseIf AbstractPlusMain.pnlText.Controls.Find(strFieldNum, True).Length > 0 Then
                    actl = AbstractPlusMain.pnlText.Controls.Find(strFieldNum, True)(0)
                End If
            End With

            If Not actl Is Nothing Then

                ' An empty value clears text controls but leaves a combobox's selection unchanged.
                If strNew = "" Then
                    If actl.GetType.FullName <> GetType(RPCombobox.RPCombobox).FullName Then
                        actl.Text = strNew
                    End If
                Else
                    If actl.GetType.FullName = GetType(RPCombobox.RPCombobox).FullName Then
                        cboCtl = actl
                        i = 0
                        ' Selects the first item whose Value equals the new value, using i as its
                        ' position. For example, with item values "1", "2" and "9", a value of "9"
                        ' selects index 2. When nothing matches, the selection stays as it was.
                        For Each cboItem In cboCtl.Items
                            If cboItem.Value = strNew Then
                                CType(actl, RPCombobox.RPCombobox).SelectedIndex = i
                                Exit For
                            End If
                            i += 1
                        Next

                    Else
                        actl.Text = strNew
                    End If
                End If
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus\Abstract.UpdateAbstractFieldData", ex.Message, True)
            Throw ex
        End Try
    End Sub

End Module
