' Builds the on-screen input controls for one section of an abstract form from a set of
' field-definition rows, and returns how many visible field labels it placed. Each row goes
' through two Select Case blocks keyed on its prompting type. The first adds an optional lookup or
' calculator button beside the row's label. The second adds the input control itself. Rows of type
' "X" are stacked on the shared g_pnlAlternate panel, and all other rows go into the section panel
' found by name under g_pnlMain, one 28-pixel row at a time. Lookup data, capitalization rules and
' settings come from module-level objects (objLookupHandler, fieldCapitalizationInfo, objApp).
Imports AbstractPlus.Logger

Partial Module Abstract
    ''' <summary>
    ''' Each row must carry the columns read below: prompting, PromptingValue, invisible,
    ''' DisplayLabel, Description, naaccr_item_no, FieldName, Justification, FieldLength and
    ''' Protected. A missing column or a failed conversion lands in the outer Catch, where it is
    ''' logged and thrown again to the caller. The returned count covers only labels added to the
    ''' section panel. It does not count the X-type captions on the alternate panel.
    ''' </summary>
    Private Function LoadDisplayField(ByVal dtSectionDispayFields As DataRow(), ByVal sectionName As String, ByVal enable2018StagingLibrary As Boolean) As Integer

        ' Not initialised, so it starts at 0. Each focusable input takes the next value in row
        ' order, which makes the tab order follow the rows. Buttons opt out with TabStop = False.
        Dim iTabIndex As Integer
        ' Incremented once per visible row, when its label is added; this is the function's
        ' result.
        Dim iFieldCount As Integer = 0
        ' Placeholder replaced by the real section panel when the lookup below finds it. If no
        ' panel of that name exists, every control is added to this unattached panel, and the
        ' method still returns normally.
        Dim pnlField As Panel = New Panel
        Dim str_PromptingType As String
        ' These shared variables are given a New instance for each control created in the loop.
        ' The instances made here are never shown unless no row reassigns them.
        Dim btnLookup As Button = New Button
        Dim str_PromptingValue As String
        Dim prossBar As ProgressBar = New ProgressBar

        Dim txtField As TextBox = New TextBox

        Dim lblField As Label = New Label
        Dim dtLookupValues As DataTable

        Dim drwlookupValues As DataRow
        Dim liListItem As ListItem

        Dim msktxtField As MaskedTextBox = New MaskedTextBox


        Dim CbxField As RPCombobox.RPCombobox = New RPCombobox.RPCombobox

        ' Left margin in pixels for section-panel labels.
        Dim lngSpacing As Integer = 5

        ' Horizontal layout of one section row: the label sits at x=5 with width 160 and ends at
        ' 165, the button sits at x=185 with width 24 and ends at 209, and the input starts at
        ' x=215.
        Dim iXComboboxStart As Integer = 215
        Dim iXlabelStart As Integer = 185
        ' iYStart is the vertical cursor for X rows on g_pnlAlternate. iYComboStart is the cursor
        ' for section-panel rows; it starts at 30 and moves 28 per input row, giving rows at 30,
        ' 58, 86 and so on.
        Dim iYStart As Integer = 1
        Dim iYComboStart As Integer = 30
        ' One 9-point font, named by a resource string, shared by every control created in this
        ' call.
        Dim myFont As New Font(My.Resources.FontName, 9, FontStyle.Regular, GraphicsUnit.Point)


        'This subroutine create abstract fields in process of building forms.

        Try

            ' searchAllChildren is True, so the section panel may be nested at any depth under
            ' g_pnlMain; the first match is used.
            If g_pnlMain.Controls.Find(sectionName, True).Length > 0 Then
                pnlField = g_pnlMain.Controls.Find(sectionName, True)(0)
            Else

                ' Only logged, not thrown; building continues against the placeholder panel.
                Log.Write("AbstractPlus\Abstract", "Section Panel " & sectionName & " could not find", True)

            End If

            For Each drwsectionField As DataRow In dtSectionDispayFields


                If drwsectionField(1) = 2520 Then
                End If


                ' Formatting with "{0}" turns a DBNull column into an empty string. A null
                ' prompting type therefore falls through to Case Else below instead of throwing.
                str_PromptingType = String.Format("{0}", drwsectionField("prompting")).ToString()

                str_PromptingValue = String.Format("{0}", drwsectionField("PromptingValue")).ToString

                ' Every visible row gets a section-panel label whatever its prompting type,
                ' including X rows, which also get a caption on the alternate panel further down.
                If Not CBool(drwsectionField("invisible")) Then

                    lblField = New Label
                    With lblField
                        .Font = myFont
                        .AutoSize = False
                        .AutoEllipsis = True
                        ' The fixed 160x22 size with AutoEllipsis cuts long text short with an
                        ' ellipsis, so the label never reaches the button column at x=185.
                        .Height = 22
                        .Width = 160
                        .Left = lngSpacing

                        ' The label shares its Top with the input control of the same row, since
                        ' both read iYComboStart before it is advanced.
                        .Top = iYComboStart


                        ' DisplayLabel wins when present; a DBNull or empty DisplayLabel falls
                        ' back to Description.
                        If String.IsNullOrEmpty(String.Format("{0}", drwsectionField("DisplayLabel"))) Then
                            .Text = CStr(drwsectionField("Description"))
                        Else
                            .Text = CStr(drwsectionField("DisplayLabel"))
                        End If

                        ' Naming convention: the companion controls use the prefixes lbl, btn and
                        ' pb plus the item number, while the input control is named with the bare
                        ' item number. For item 230 that gives lbl230, btn230 and 230.
                        .Name = String.Format("lbl{0}", drwsectionField("naaccr_item_no"))
                        .Tag = drwsectionField("naaccr_item_no")
                        .Anchor = AnchorStyles.Left Or AnchorStyles.Top

                    End With
                    pnlField.Controls.Add(lblField)
                    ' The only place the returned count rises.
                    iFieldCount += 1

                End If


                Dim strItemNo As String = drwsectionField("naaccr_item_no")

                If drwsectionField("naaccr_item_no") = "2520" Then
                End If


                ' This first Select only decides the companion button. The input control for the
                ' same row is built by the second Select further down. No button is created for an
                ' invisible row.
                Select Case str_PromptingType

                    ' Every visible F row gets a magnifier button wired to btnClick. Its input
                    ' control comes from the Case Else of the second Select, either a text box or
                    ' a masked box.
                    Case "F" 'field lookup
                        If Not CBool(drwsectionField("invisible")) Then
                            'a value look up button
                            btnLookup = New Button

                            With btnLookup
                                .Text = " "
                                .Font = myFont
                                .Name = String.Format("btn{0}", drwsectionField("naaccr_item_no"))
                                ' The Tag carries the item number, so a handler shared by many
                                ' buttons receives a sender that identifies the field.
                                .Tag = drwsectionField("naaccr_item_no")
                                .Image = My.Resources.magnifier
                                .Width = 24
                                .Height = 24
                                ' Raised by 2 pixels so the 24-pixel button ends where the
                                ' 22-pixel label ends (y-2+24 = y+22).
                                .Top = iYComboStart - 2
                                .Left = iXlabelStart
                                .Anchor = AnchorStyles.Left Or AnchorStyles.Top
                                ' Keeps buttons out of the tab order, so Tab moves from input to
                                ' input.
                                .TabStop = False
                                AddHandler .Click, AddressOf btnClick

                            End With
                            pnlField.Controls.Add(btnLookup)

                        End If

                    ' For M rows the button is chosen in priority order, and the first match wins.
                    ' The order is: item 230 when objApp.AutoFillAge is 2, then derived fields,
                    ' then 2018 staging prompts, then TNMLookup prompts 46 and 47. Other M rows
                    ' get no button.
                    Case "M"
                        If Not CBool(drwsectionField("invisible")) Then

                            ' Evaluated for every visible M row even when the age branch below is
                            ' taken.
                            Dim bIsDerivedField As Boolean = IsDerivedField(drwsectionField("naaccr_item_no"))

                            ' And, not AndAlso, so objApp.AutoFillAge is read even for other
                            ' items. Item 230 with AutoFillAge 1 skips this branch and gets a
                            ' calculator only if IsDerivedField returns True.
                            If String.Format("{0}", drwsectionField("naaccr_item_no")) = "230" And objApp.AutoFillAge = 2 Then
                                btnLookup = New Button
                                With btnLookup
                                    .Text = " "
                                    .Name = String.Format("btn{0}", drwsectionField("naaccr_item_no"))
                                    .Tag = drwsectionField("naaccr_item_no")
                                    .Image = My.Resources.calculator
                                    .Width = 24
                                    .Height = 24
                                    .Top = iYComboStart - 2
                                    .Left = iXlabelStart
                                    .Font = myFont
                                    .Anchor = AnchorStyles.Left Or AnchorStyles.Top
                                    .TabStop = False

                                    If String.Format("{0}", drwsectionField("naaccr_item_no")) = "230" Then
                                        ' Age-at-diagnosis calculation for item 230.
                                        AddHandler .Click, AddressOf GetAgeAtDx
                                    Else
                                        AddHandler .Click, AddressOf csCalculateValues
                                    End If

                                End With

                                pnlField.Controls.Add(btnLookup)

                            ElseIf bIsDerivedField Then
                                btnLookup = New Button
                                With btnLookup
                                    .Text = " "
                                    .Name = String.Format("btn{0}", drwsectionField("naaccr_item_no"))
                                    .Tag = drwsectionField("naaccr_item_no")
                                    .Image = My.Resources.calculator
                                    .Width = 24
                                    .Height = 24
                                    .Top = iYComboStart - 2
                                    .Left = iXlabelStart
                                    .Font = myFont
                                    .Anchor = AnchorStyles.Left Or AnchorStyles.Top
                                    .TabStop = False
                                    ' Derived items 3650 and 3655 go to the TNM7 clinical and
                                    ' pathological staging calculators. Every other derived item
                                    ' uses the shared csCalculateValues handler.
                                    If String.Format("{0}", drwsectionField("naaccr_item_no")) = "3650" Then
                                        AddHandler .Click, AddressOf TNM7_Method.CalculateCliTNMStaging
                                    ElseIf String.Format("{0}", drwsectionField("naaccr_item_no")) = "3655" Then
                                        AddHandler .Click, AddressOf TNM7_Method.CalculatePathTNMStaging
                                    Else
                                        AddHandler .Click, AddressOf csCalculateValues
                                    End If

                                End With

                                pnlField.Controls.Add(btnLookup)

                            ElseIf str_PromptingValue.IndexOf("107|Stage2018Lookup(") >= 0 Or str_PromptingValue.IndexOf("107|Stage2018Compute(") >= 0 Then

                                ' Reached when PromptingValue contains either 2018 staging marker.
                                ' The same test at the top of the second Select gives these rows a
                                ' plain text box.
                                btnLookup = New Button

                                ' Takes the three characters right after the first comma; for a
                                ' value ending "(x,TNM,...)" this yields "TNM". With no comma,
                                ' IndexOf returns -1 and the start is 0, giving "107". If fewer
                                ' than three characters follow the comma, Substring throws, and
                                ' the whole section build is logged and rethrown by the outer
                                ' Catch.
                                Dim calculationType As String = str_PromptingValue.Substring(str_PromptingValue.IndexOf(",") + 1, 3)

                                ' ToUpper makes the TNM/EOD test case-insensitive.
                                Dim otherThanTNMorEOD As Boolean = Not (calculationType.ToUpper = "TNM" OrElse calculationType.ToUpper = "EOD")


                                With btnLookup
                                    .Text = " "
                                    .Font = myFont
                                    .Name = String.Format("btn{0}", drwsectionField("naaccr_item_no"))
                                    .Tag = drwsectionField("naaccr_item_no")

                                    ' Lookup is tested before Compute, so a value holding both
                                    ' markers gets the value-lookup handler and magnifier.
                                    If str_PromptingValue.IndexOf("107|Stage2018Lookup(") > -1 Then

                                        AddHandler .Click, AddressOf TNM9_Method.ShowValueLookup_Click
                                        .Image = My.Resources.magnifier

                                    ElseIf str_PromptingValue.IndexOf("107|Stage2018Compute(") > -1 Then

                                        ' Compute buttons: item 995 finds the AJCC value and item
                                        ' 3800 finds the schema, both through TNM9_Method.
                                        If String.Format("{0}", drwsectionField("naaccr_item_no")) = "995" Then
                                            AddHandler .Click, AddressOf TNM9_Method.TNM9_FindAJCC
                                            .Image = My.Resources.calculator
                                        ElseIf String.Format("{0}", drwsectionField("naaccr_item_no")) = "3800" Then
                                            AddHandler .Click, AddressOf TNM9_Method.TNM9_FindSchema
                                            .Image = My.Resources.calculator
                                        End If

                                    Else

                                        .Image = My.Resources.magnifier
                                        AddHandler .Click, AddressOf btnClick
                                    End If

                                    .Width = 24
                                    .Height = 24
                                    .Top = iYComboStart - 2
                                    .Left = iXlabelStart
                                    .Anchor = AnchorStyles.Left Or AnchorStyles.Top
                                    .TabStop = False
                                End With

                                pnlField.Controls.Add(btnLookup)

                            ElseIf str_PromptingValue.IndexOf("46|TNMLookup(") > -1 Or str_PromptingValue.IndexOf("47|TNMLookup(") > -1 Then
                                Dim itemNumber As String = drwsectionField("naaccr_item_no")
                                btnLookup = New Button
                                With btnLookup
                                    .Text = " "
                                    .Font = myFont
                                    .Name = String.Format("btn{0}", drwsectionField("naaccr_item_no"))
                                    .Tag = drwsectionField("naaccr_item_no")
                                    .Width = 24
                                    .Height = 24
                                    .Top = iYComboStart - 2
                                    .Left = iXlabelStart
                                    .Anchor = AnchorStyles.Left Or AnchorStyles.Top
                                    .TabStop = False

                                    ' A protected (key) field gets a disabled button, so the
                                    ' lookup cannot be used on it.
                                    If CBool(drwsectionField("Protected")) Then
                                        .Enabled = False
                                    End If

                                    ' Items 3650 and 3655 get TNM7 staging calculators. Any other
                                    ' TNMLookup field gets a magnifier wired to TNM7_btnClick.
                                    If String.Format("{0}", drwsectionField("naaccr_item_no")) = "3650" Then
                                        AddHandler .Click, AddressOf TNM7_Method.CalculateCliTNMStaging
                                        .Image = My.Resources.calculator
                                    ElseIf String.Format("{0}", drwsectionField("naaccr_item_no")) = "3655" Then
                                        AddHandler .Click, AddressOf TNM7_Method.CalculatePathTNMStaging
                                        .Image = My.Resources.calculator
                                    Else
                                        .Image = My.Resources.magnifier
                                        AddHandler .Click, AddressOf TNM7_Method.TNM7_btnClick
                                    End If

                                End With

                                pnlField.Controls.Add(btnLookup)

                            End If
                        End If

                    ' Covers every prompting type other than F and M, including T, X and an empty
                    ' type. Here only the age field and derived fields receive a calculator
                    ' button.
                    Case Else

                        If Not CBool(drwsectionField("invisible")) Then

                            Dim bIsDerivedField As Boolean = IsDerivedField(drwsectionField("naaccr_item_no"))

                            ' Same age rule as in the M case: item 230 gets the GetAgeAtDx
                            ' calculator only when objApp.AutoFillAge is 2.
                            If String.Format("{0}", drwsectionField("naaccr_item_no")) = "230" And objApp.AutoFillAge = 2 Then
                                btnLookup = New Button

                                With btnLookup
                                    .Text = " "

                                    .Name = String.Format("btn{0}", drwsectionField("naaccr_item_no"))
                                    .Tag = drwsectionField("naaccr_item_no")
                                    .Image = My.Resources.calculator
                                    .Width = 24
                                    .Height = 24
                                    .Top = iYComboStart - 2
                                    .Left = iXlabelStart
                                    .Font = myFont
                                    .Anchor = AnchorStyles.Left Or AnchorStyles.Top
                                    .TabStop = False

                                    If String.Format("{0}", drwsectionField("naaccr_item_no")) = "230" Then
                                        AddHandler .Click, AddressOf GetAgeAtDx
                                    ElseIf String.Format("{0}", drwsectionField("naaccr_item_no")) = "3650" Then
                                        AddHandler .Click, AddressOf TNM7_Method.CalculateCliTNMStaging
                                    ElseIf String.Format("{0}", drwsectionField("naaccr_item_no")) = "3655" Then
                                        AddHandler .Click, AddressOf TNM7_Method.CalculatePathTNMStaging
                                    Else
                                        AddHandler .Click, AddressOf csCalculateValues
                                    End If

                                End With

                                pnlField.Controls.Add(btnLookup)

                            ElseIf bIsDerivedField Then
                                btnLookup = New Button

                                With btnLookup
                                    .Text = " "
                                    .Name = String.Format("btn{0}", drwsectionField("naaccr_item_no"))
                                    .Tag = drwsectionField("naaccr_item_no")
                                    .Image = My.Resources.calculator
                                    .Width = 24
                                    .Height = 24
                                    .Top = iYComboStart - 2
                                    .Left = iXlabelStart
                                    .Font = myFont
                                    .Anchor = AnchorStyles.Left Or AnchorStyles.Top
                                    .TabStop = False

                                    If String.Format("{0}", drwsectionField("naaccr_item_no")) = "230" Then
                                        AddHandler .Click, AddressOf GetAgeAtDx
                                    ElseIf String.Format("{0}", drwsectionField("naaccr_item_no")) = "3650" Then
                                        AddHandler .Click, AddressOf TNM7_Method.CalculateCliTNMStaging
                                    ElseIf String.Format("{0}", drwsectionField("naaccr_item_no")) = "3655" Then
                                        AddHandler .Click, AddressOf TNM7_Method.CalculatePathTNMStaging
                                    Else
                                        AddHandler .Click, AddressOf csCalculateValues
                                    End If

                                End With

                                pnlField.Controls.Add(btnLookup)

                            End If

                        End If

                End Select


                ' This second Select builds the input control. T and M rows leave early when
                ' invisible through Continue For. Case Else checks the flag around its whole body.
                ' X does not consult the invisible flag.
                Select Case str_PromptingType

                    Case "T"
                        ' Implicit conversion of the item number to Integer for GetLookup. A
                        ' non-numeric value throws outside the inner Try and reaches the outer
                        ' Catch.
                        Dim strItem As Integer = drwsectionField("naaccr_item_no")


                        If CBool(drwsectionField("invisible")) Then
                            Continue For
                        End If

                        CbxField = New RPCombobox.RPCombobox

                        With CbxField
                            .Name = drwsectionField("naaccr_item_no")
                            .Tag = drwsectionField("naaccr_item_no")
                            ' DropDownList allows only listed entries and no free text.
                            .DropDownStyle = ComboBoxStyle.DropDownList
                            .Font = myFont

                            Try

                                ' Debug.Write output appears only in debug builds.
                                System.Diagnostics.Debug.Write(vbCrLf & Now & " CreateAbstractFields: PromptingValue " & drwsectionField("PromptingValue").ToString())

                                If drwsectionField("PromptingValue").ToString.ToUpper = "HOSPCODES" Or drwsectionField("PromptingValue").ToString.ToUpper = "DOCTORQUERY" Then
                                    dtLookupValues = objLookupHandler.GetLookup(strItem, CStr(drwsectionField("PromptingValue")))
                                Else
                                    dtLookupValues = objLookupHandler.GetLookup(strItem, CStr(drwsectionField("PromptingValue")))
                                End If

                                Dim strInvalidValuedFirstLabel As String = String.Empty
                                Dim strInvalidValuedFirstValue As String = String.Empty

                                ' Each lookup row is sorted into one of three cases. A row with a
                                ' label but a blank Value is held aside. A row with a label is
                                ' added in table order. A row with a blank label is skipped. Each
                                ' held-aside row overwrites the previous one, so only the last
                                ' survives.
                                For Each drwlookupValues In dtLookupValues.Rows
                                    If drwlookupValues(My.Resources.ColumnHeaderLabelField).ToString.Trim <> "" And drwlookupValues("Value").ToString.Trim = "" Then
                                        'keep the entry without a value to add it at the end of the list
                                        strInvalidValuedFirstLabel = drwlookupValues(My.Resources.ColumnHeaderLabelField)
                                        ' Three spaces rather than an empty string keep the
                                        ' held-aside entry's value non-empty.
                                        strInvalidValuedFirstValue = "   "


                                    ElseIf drwlookupValues(My.Resources.ColumnHeaderLabelField).ToString.Trim <> "" Then
                                        liListItem = New ListItem
                                        liListItem.Text = String.Format("{0}", drwlookupValues(My.Resources.ColumnHeaderLabelField))
                                        liListItem.Value = String.Format("{0}", drwlookupValues("Value"))
                                        .Items.Add(liListItem)

                                    End If
                                Next

                                ' Appended after all valued entries so it sits last in the list;
                                ' Sorted = False below keeps that order.
                                If strInvalidValuedFirstLabel.Trim <> "" Then
                                    liListItem = New ListItem
                                    liListItem.Text = String.Format("{0}", strInvalidValuedFirstLabel)
                                    liListItem.Value = String.Format("{0}", strInvalidValuedFirstValue)
                                    .Items.Add(liListItem)

                                End If

                            Catch ex As Exception

                                ' Any failure while fetching or reading the lookup shows the
                                ' missing-table message and logs. A Nothing table also fails here,
                                ' when its Rows are read. The combobox is still configured and
                                ' added, holding whatever items were added before the failure.
                                System.Windows.Forms.MessageBox.Show(String.Format("{0} {1}{2}{3}", My.Resources.MissingTable, drwsectionField("PromptingValue"), vbCrLf, My.Resources.MissingTable2), My.Resources.MissingTableTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

                                Log.Write("AbstractPlus\Abstract.CreateAbstractFields ", ex.Message, True)
                            End Try

                            ' Set before the event handlers are attached further down, so this
                            ' initial state does not reach EventHandler_OnSelectedValueChanged.
                            .SelectedIndex = -1
                            .Sorted = False
                            ' Width follows the panel: a 500-pixel panel gives a 225-pixel box
                            ' with its right edge at 440, and a 575-pixel drop-down list.
                            ' Anchoring Right keeps that 60-pixel gap when the panel resizes.
                            .Width = pnlField.Width - 275
                            .DropDownWidth = .Width + 350
                            .Top = iYComboStart
                            .Left = iXComboboxStart
                            .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                            ' The right-click menu is shared from the main form by every input
                            ' built here.
                            .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                            .AccessibleRole = AccessibleRole.ComboBox
                            .AutocompleteSource = AutoCompleteSource.ListItems
                            .AutocompleteMode = AutoCompleteMode.SuggestAppend
                            .TabStop = True
                            ' Takes the next tab position and advances the counter for the
                            ' following input.
                            .TabIndex = iTabIndex
                            iTabIndex += 1

                        End With
                        ' Combobox selection changes and text-box TextChanged events all go to the
                        ' same EventHandler_OnSelectedValueChanged.
                        AddHandler CbxField.SelectedValueChanged, AddressOf EventHandler_OnSelectedValueChanged
                        AddHandler CbxField.GotFocus, AddressOf GotFocus
                        AddHandler CbxField.Leave, AddressOf EventHandler_OnLeave
                        AddHandler CbxField.Enter, AddressOf EventHandler_OnEnter
                        AddHandler CbxField.HelpRequested, AddressOf EventHandler_HelpRequested
                        AddHandler CbxField.KeyDown, AddressOf EventHandler_OnKeyDown

                        AddHandler CbxField.MouseDown, AddressOf EventHandler_OnMouseDown
                        AddHandler CbxField.KeyUp, AddressOf EventHandler_OnKeyUp
                        AddHandler CbxField.DropDown, AddressOf EventHandler_DropDown
                        If CBool(drwsectionField("Protected")) Then  'Key Field check. If true then lock it.
                            CbxField.Enabled = False
                        End If

                        pnlField.Controls.Add(CbxField)


                        ' One 28-pixel row per T field; Continue For skips nothing further because
                        ' no code follows this Select.
                        iYComboStart += 28
                        Continue For

                    ' An X row places three controls on g_pnlAlternate, one under another: a
                    ' 16-pixel caption, a text box and a progress bar. Only iYStart advances here;
                    ' iYComboStart is left unchanged for X rows.
                    Case "X"

                        lblField = New Label

                        With lblField
                            .Font = myFont
                            .AutoSize = False
                            .AutoEllipsis = True
                            ' The No cursor shows over the caption.
                            .Cursor = Cursors.No

                            If String.IsNullOrEmpty(String.Format("{0}", drwsectionField("DisplayLabel"))) Then
                                .Text = String.Format("{0}", drwsectionField("Description"))
                            Else
                                .Text = String.Format("{0}", drwsectionField("DisplayLabel"))
                            End If

                            .Name = String.Format("lbl{0}", drwsectionField("naaccr_item_no"))
                            .Tag = drwsectionField("naaccr_item_no")
                            ' Caption and text box both span the alternate panel's width minus 30,
                            ' starting at x=5.
                            .Width = g_pnlAlternate.Width - 30
                            .Height = 16
                            .Left = 5
                            .Top = iYStart
                            .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                            .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                        End With
                        g_pnlAlternate.Controls.Add(lblField)

                        ' Starting from iYStart = 1, the caption covers 1 to 17 and the text box
                        ' begins at 21.
                        iYStart += 20

                        txtField = New TextBox
                        With txtField
                            .Name = drwsectionField("naaccr_item_no")
                            ' FieldLength is converted implicitly to the Integer MaxLength.
                            .MaxLength = drwsectionField("FieldLength")
                            .Tag = drwsectionField("naaccr_item_no")

                            ' Only the first X field seen while g_strFirstTxtField is empty is
                            ' recorded; later calls keep that value until something else clears
                            ' it.
                            If String.IsNullOrEmpty(g_strFirstTxtField) Then g_strFirstTxtField = drwsectionField("naaccr_item_no")

                            ' The DataTable filter is built by concatenation with the item number
                            ' as a bare value. For item 2520 it becomes "NAACCR_ITEM_NO= 2520 AND
                            ' Capitalization ='Upper'". Any matching row forces upper case.
                            If fieldCapitalizationInfo.Select("NAACCR_ITEM_NO= " + drwsectionField("naaccr_item_no") + " AND Capitalization ='Upper'").Count >= 1 Then
                                .CharacterCasing = CharacterCasing.Upper
                            Else
                                .CharacterCasing = CharacterCasing.Normal
                            End If

                            .ScrollBars = ScrollBars.Vertical
                            ' With both False, Enter and Tab keep their form-level meaning even in
                            ' a multiline box, so Tab still moves focus.
                            .AcceptsReturn = False
                            .AcceptsTab = False
                            .WordWrap = True
                            .Width = g_pnlAlternate.Width - 30

                            Select Case String.Format("{0}", drwsectionField("naaccr_item_no"))
                                ' Items 2580, 2590 and 2690 are single-line boxes 20 pixels high.
                                ' Every other X field is a 70-pixel multiline box.
                                Case "2580", "2590", "2690"
                                    .Height = 20
                                    .Multiline = False
                                Case Else
                                    .Height = 70
                                    .Multiline = True
                            End Select

                            .Left = 5
                            .Top = iYStart
                            .Font = myFont
                            .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                            .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right

                            .TabStop = True
                            .TabIndex = iTabIndex
                            iTabIndex += 1

                            ' Unlike the M and Else text boxes, this one gets neither a Leave nor
                            ' an EnabledChanged handler.
                            AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                            AddHandler .Enter, AddressOf EventHandler_OnEnter
                            AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                            AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                            AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown

                            ' ReadOnly rather than Enabled = False keeps a protected multiline box
                            ' scrollable and its text selectable.
                            If CBool(drwsectionField("Protected")) Then  'Key Field check. If true then lock it.
                                .ReadOnly = True
                            End If
                        End With

                        g_pnlAlternate.Controls.Add(txtField)

                        ' Mirrors the heights chosen above: 20+1 or 70. A 70-pixel box at 21 moves
                        ' iYStart to 91, where the progress bar goes.
                        Select Case String.Format("{0}", drwsectionField("naaccr_item_no"))
                            Case "2580", "2590", "2690"
                                iYStart += 21
                            Case Else
                                iYStart += 70
                        End Select

                        prossBar = New ProgressBar

                        With prossBar
                            .Name = String.Format("pb{0}", drwsectionField("naaccr_item_no"))
                            .Cursor = Cursors.No
                            ' The bar starts empty at 0 of 100, and each PerformStep adds 5.
                            .Step = 5
                            .Style = ProgressBarStyle.Continuous
                            .MarqueeAnimationSpeed = 100
                            .Maximum = 100
                            .Minimum = 0
                            .Tag = drwsectionField("naaccr_item_no")
                            ' Half the box width, right-aligned under it. With a 370-pixel box,
                            ' the bar is 185 wide and its Left is 5+370-185 = 190. Anchoring Right
                            ' and Top keeps it under the box's right edge.
                            .Width = txtField.Width / 2
                            .Height = 10
                            .Left = txtField.Right - .Width
                            .Top = iYStart
                            .Value = 0
                            .Anchor = AnchorStyles.Right Or AnchorStyles.Top
                        End With
                        g_pnlAlternate.Controls.Add(prossBar)

                        ' A 10-pixel bar plus a 5-pixel gap; in the trace above the next caption
                        ' starts at 106.
                        iYStart += 15

                    ' An M row gets one of three inputs. A 2018 staging prompt gets a plain text
                    ' box. A FieldName matching SocialField, or Justification "D", gets a masked
                    ' box. Anything else gets a text box.
                    Case "M"

                        If CBool(drwsectionField("invisible")) Then
                            Continue For
                        End If

                        If str_PromptingValue.IndexOf("107|Stage2018Lookup(") >= 0 Or str_PromptingValue.IndexOf("107|Stage2018Compute(") >= 0 Then
                            txtField = New TextBox

                            With txtField
                                ' The String.Format result is converted implicitly to Integer, so
                                ' a DBNull FieldLength becomes "" and fails that conversion,
                                ' reaching the outer Catch.
                                .MaxLength = String.Format("{0}", drwsectionField("FieldLength"))
                                .Name = drwsectionField("naaccr_item_no")
                                .Tag = drwsectionField("naaccr_item_no")
                                .Width = pnlField.Width - 275
                                .Top = iYComboStart
                                .Left = iXComboboxStart
                                .Font = myFont
                                .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                                .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick

                                'Check whether the field are upper case or lower case
                                If fieldCapitalizationInfo.Select("NAACCR_ITEM_NO= " + drwsectionField("naaccr_item_no") + " AND Capitalization ='Upper'").Count >= 1 Then
                                    .CharacterCasing = CharacterCasing.Upper
                                Else
                                    .CharacterCasing = CharacterCasing.Normal
                                End If

                                ' The disable happens before EnableChanged is attached below, so
                                ' that handler is not yet subscribed at this change.
                                If CBool(drwsectionField("Protected")) Then  'Key Field check. If true then lock it.
                                    .Enabled = False
                                End If

                                .TabStop = True
                                .TabIndex = iTabIndex
                                iTabIndex += 1

                                AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                AddHandler .Leave, AddressOf EventHandler_OnLeave
                                AddHandler .Enter, AddressOf EventHandler_OnEnter

                                AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown

                                AddHandler .EnabledChanged, AddressOf EnableChanged

                            End With

                            pnlField.Controls.Add(txtField)

                            iYComboStart += 28


                        Else

                            ' FieldName is upper-cased before the comparison, so it only matches
                            ' when the SocialField resource text is itself upper case.
                            If drwsectionField("FieldName").ToString.ToUpper = My.Resources.SocialField Or drwsectionField("Justification").ToString.ToUpper = "D" Then
                                msktxtField = New MaskedTextBox

                                With msktxtField
                                    If drwsectionField("FieldName").ToString.ToUpper = My.Resources.SocialField Then
                                        ' Nine digits in a 3-2-4 group. The date mask below takes
                                        ' eight digits shown as 1234/56/78.
                                        .Mask = "000-00-0000"
                                    Else 'the field is a date field
                                        .Mask = "0000/00/00"
                                    End If

                                    .Name = drwsectionField("naaccr_item_no")
                                    .Tag = drwsectionField("naaccr_item_no")
                                    .Width = pnlField.Width - 275
                                    .Top = iYComboStart
                                    .Left = iXComboboxStart
                                    .Font = myFont
                                    .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                                    .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick

                                    .TabStop = True
                                    ' ExcludePromptAndLiterals makes Text return only the typed
                                    ' digits, for example "12345678" for 1234/56/78, without
                                    ' dashes, slashes or prompt characters.
                                    .TextMaskFormat = MaskFormat.ExcludePromptAndLiterals
                                    .TabIndex = iTabIndex
                                    iTabIndex += 1

                                    AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                    AddHandler .Leave, AddressOf EventHandler_OnLeave
                                    AddHandler .Enter, AddressOf EventHandler_OnEnter

                                    AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                    AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                    AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown

                                    ' The masked box has no EnabledChanged handler, unlike the
                                    ' plain text boxes.
                                    If CBool(drwsectionField("Protected")) Then  'Key Field check. If true then lock it.
                                        .Enabled = False
                                    End If

                                End With


                                pnlField.Controls.Add(msktxtField)

                                iYComboStart += 28

                            Else

                                txtField = New TextBox

                                With txtField
                                    .MaxLength = String.Format("{0}", drwsectionField("FieldLength"))
                                    .Name = drwsectionField("naaccr_item_no")
                                    .Tag = drwsectionField("naaccr_item_no")

                                    .Width = pnlField.Width - 275
                                    .Top = iYComboStart
                                    .Left = iXComboboxStart
                                    .Font = myFont
                                    .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                                    .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick

                                    ' A field whose PromptingValue is exactly "49" is locked
                                    ' differently when protected. It stays Enabled but becomes
                                    ' ReadOnly with a Control-grey background, so its text can
                                    ' still be selected and copied. Other protected fields are
                                    ' disabled outright.
                                    If String.Format("{0}", drwsectionField("PromptingValue")) = "49" Then

                                        .CharacterCasing = CharacterCasing.Normal

                                        If CBool(drwsectionField("Protected")) Then

                                            .Enabled = True
                                            .ReadOnly = True
                                            .BackColor = System.Drawing.SystemColors.Control
                                        End If
                                    Else

                                        If IsDerivedField(drwsectionField("naaccr_item_no")) Then
                                            .CharacterCasing = CharacterCasing.Normal
                                        End If


                                        If CBool(drwsectionField("Protected")) Then  'Key Field check. If true then lock it.
                                            ' Disabled before EnableChanged is attached at the end
                                            ' of this block.
                                            .Enabled = False

                                        End If

                                    End If


                                    ' Runs after the 49 and derived-field branches, so the casing
                                    ' that ends up on the box always comes from this lookup.
                                    If fieldCapitalizationInfo.Select("NAACCR_ITEM_NO= " + drwsectionField("naaccr_item_no") + " AND Capitalization ='Upper'").Count >= 1 Then   ' Check DB whether to ensure the field is upper case. 
                                        .CharacterCasing = CharacterCasing.Upper
                                    Else
                                        .CharacterCasing = CharacterCasing.Normal
                                    End If

                                    .TabStop = True
                                    .TabIndex = iTabIndex
                                    iTabIndex += 1

                                    AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                    AddHandler .Leave, AddressOf EventHandler_OnLeave
                                    AddHandler .Enter, AddressOf EventHandler_OnEnter

                                    AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                    AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                    AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown

                                    AddHandler .EnabledChanged, AddressOf EnableChanged

                                End With


                                pnlField.Controls.Add(txtField)

                                ' Advance to the next 28-pixel section row.
                                iYComboStart += 28

                            End If
                        End If
                    ' Everything except T, X and M ends up here, including F rows whose magnifier
                    ' button was added in the first Select.
                    Case Else

                        If Not CBool(drwsectionField("invisible")) Then 'checks for the setting in the templates table for indicating whether invisible.

                            ' Same rule as the M case: a SocialField name gives the 3-2-4 mask and
                            ' Justification "D" gives the date mask.
                            If drwsectionField("FieldName").ToString.ToUpper = My.Resources.SocialField Or drwsectionField("Justification").ToString.ToUpper = "D" Then
                                msktxtField = New MaskedTextBox

                                With msktxtField
                                    If drwsectionField("FieldName").ToString.ToUpper = My.Resources.SocialField Then
                                        .Mask = "000-00-0000"
                                    Else 'the field appears to be a Date field
                                        .Mask = "0000/00/00"
                                    End If

                                    .Name = drwsectionField("naaccr_item_no")
                                    .Tag = drwsectionField("naaccr_item_no")
                                    .Width = pnlField.Width - 275
                                    .Top = iYComboStart
                                    .Left = iXComboboxStart
                                    .Font = myFont
                                    .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                                    .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick

                                    .TabStop = True
                                    ' Text again yields only the typed digits.
                                    .TextMaskFormat = MaskFormat.ExcludePromptAndLiterals
                                    .TabIndex = iTabIndex
                                    iTabIndex += 1

                                    AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                    AddHandler .Leave, AddressOf EventHandler_OnLeave
                                    AddHandler .Enter, AddressOf EventHandler_OnEnter
                                    AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                    AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                    AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown

                                    If CBool(drwsectionField("Protected")) Then  'Key Field check. If true then lock it.
                                        .Enabled = False
                                    End If

                                End With

                                pnlField.Controls.Add(msktxtField)

                                iYComboStart += 28
                            Else

                                txtField = New TextBox

                                With txtField
                                    .MaxLength = String.Format("{0}", drwsectionField("FieldLength"))
                                    .Name = drwsectionField("naaccr_item_no")
                                    .Tag = drwsectionField("naaccr_item_no")

                                    .Width = pnlField.Width - 275
                                    .Top = iYComboStart
                                    .Left = iXComboboxStart
                                    .Font = myFont
                                    .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                                    .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick

                                    ' Same "49" handling as in the M case: protected means
                                    ' read-only and grey, not disabled.
                                    If String.Format("{0}", drwsectionField("PromptingValue")) = "49" Then

                                        .CharacterCasing = CharacterCasing.Normal

                                        If CBool(drwsectionField("Protected")) Then

                                            .Enabled = True
                                            .ReadOnly = True
                                            .BackColor = System.Drawing.SystemColors.Control
                                        End If

                                    Else

                                        ' In this branch the capitalization lookup only applies to
                                        ' fields whose PromptingValue is not "49".
                                        If fieldCapitalizationInfo.Select("NAACCR_ITEM_NO= " + drwsectionField("naaccr_item_no") + " AND Capitalization ='Upper'").Count >= 1 Then ' check DB for the field should be upper case
                                            .CharacterCasing = CharacterCasing.Upper
                                        Else
                                            .CharacterCasing = CharacterCasing.Normal
                                        End If

                                        'Lock any Key fields
                                        If CBool(drwsectionField("Protected")) Then  'Key Field check. If true then lock it.
                                            .Enabled = False
                                        End If

                                    End If


                                    .TabStop = True
                                    .TabIndex = iTabIndex
                                    iTabIndex += 1

                                    AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                    AddHandler .Leave, AddressOf EventHandler_OnLeave
                                    AddHandler .Enter, AddressOf EventHandler_OnEnter

                                    AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                    AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                    AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown

                                    AddHandler .EnabledChanged, AddressOf EnableChanged

                                    ' Items 3650 and 3655 are always disabled here, even when not
                                    ' protected. The EnabledChanged handler is already attached at
                                    ' this point, so EnableChanged is subscribed when this change
                                    ' is made.
                                    If drwsectionField("naaccr_item_no") = "3650" Then
                                        .Enabled = False
                                    ElseIf drwsectionField("naaccr_item_no") = "3655" Then
                                        .Enabled = False
                                    End If

                                End With


                                pnlField.Controls.Add(txtField)

                                ' Only the plain text box and masked box paths reach these row
                                ' advances; an invisible row adds nothing and moves nothing.
                                iYComboStart += 28

                            End If

                        End If

                End Select

            Next
            ' Height and Tag both receive the bottom of the last row plus 40 pixels of padding.
            ' Three input rows end at 30+3*28 = 114, giving 154. The Tag keeps the computed height
            ' as a number next to Height.
            pnlField.Tag = iYComboStart + 40

            pnlField.Height = iYComboStart + 40
            ' Returns the number of visible section labels, not the number of input controls.
            Return iFieldCount

        Catch ex As Exception
            ' Logged under a different tag from the inner lookup handler and passed on. Controls
            ' added before the failure remain on the panels.
            Log.Write("AbstractPlus\Abstract.BuildField", ex.Message, True)
            Throw ex
        End Try
    End Function

End Module
