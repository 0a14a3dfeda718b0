' Builds the abstract entry form at run time from the current display's field definitions. It
' resets the two split-container panels, loads the field rows, then walks them once, giving each
' field a label, at most one helper button and one input control. Ordinary visible fields go on
' the main panel under one header per section. Fields with prompting X go on the alternate panel
' as a text box with a progress bar. Two running Y positions (one per panel) and one tab index
' shared by both panels carry the layout from row to row, and this sub leaves both panels hidden,
' so the caller must show them afterwards.
Imports AbstractPlus.My.Resources
Imports AbstractPlus.Utility
Imports AbstractPlus.Common
Imports AbstractPlus.GlobalVariables
Imports AbstractPlus.RPCombobox
Imports AbstractPlus.Logger
Imports AbstractPlus.FieldChanged
Imports AbstractPlus.SVDWrapper

Partial Module Abstract

    ' One handler for the panel's Scroll event, so that RemoveHandler takes off the one added
    ' before (AddressOf RefreshPanel makes a new delegate each time, which RemoveHandler ignores).
    Private ReadOnly RefreshPanelOnScroll As ScrollEventHandler = Sub(sender, e) RefreshPanel()

    ''' <summary>
    ''' Rebuilds every field control for the current display; each call disposes the earlier
    ''' controls first, so it can be called repeatedly without stacking controls on the panels.
    ''' </summary>
    Public Sub CreateAbstractFields_Original()

        ' Running tab index shared by section headers and by the inputs on both panels; it starts
        ' at 0 and rises by one for each header or input, so tab order follows creation order
        ' across both panels.
        Dim di As Int32

        Dim strPrompting As String = ""
        Dim strPromptingValue As String = ""

        Try

            g_bClosing = False

            With AbstractPlusMain
                ' Both panels are sized 15 pixels narrower than their split-container halves, and
                ' the globals set here are the panels that the rest of this sub works with.
                .pnlAbstract.Width = .SplitContainer1.Panel1.Width - 15
                .pnlText.Width = .SplitContainer1.Panel2.Width - 15
                g_pnlMain = .pnlAbstract
                g_pnlAlternate = .pnlText
            End With

            ' Reset so that the first prompting-X text box created below is recorded again on each
            ' rebuild.
            g_strFirstTxtField = String.Empty

            RemoveHandler g_pnlMain.Scroll, RefreshPanelOnScroll
            AddHandler g_pnlMain.Scroll, RefreshPanelOnScroll

            With g_pnlMain
                ' The panel is hidden while it is rebuilt so it is not redrawn for each added
                ' control; nothing in this sub makes it visible again.
                .Visible = False
                ' Controls.Clear only detaches children without disposing them, so the old
                ' controls are disposed here before the collection is cleared.
                DisposeChildControls(g_pnlMain)
                .Controls.Clear()
                .AutoScroll = True
                ' Anchored on all four sides so the panel grows and shrinks with its
                ' split-container half.
                .Width = AbstractPlusMain.SplitContainer1.Panel1.Width - 15
                .Anchor = AnchorStyles.Top Or
                AnchorStyles.Bottom Or
                AnchorStyles.Left Or
                AnchorStyles.Right

                ' Scrolling is reset to the top because child Top values are client coordinates
                ' that shift with the scroll offset; otherwise the new rows would be placed
                ' relative to the old scroll position.
                .AutoScrollPosition = New System.Drawing.Point(1, 1)
                ' One arrow click on the scroll bar moves 20 pixels, a little less than one
                ' 28-pixel field row.
                .VerticalScroll.SmallChange = 20
            End With

            ' The alternate panel gets the same reset but keeps its existing Anchor.
            With g_pnlAlternate
                .Visible = False
                DisposeChildControls(g_pnlAlternate)
                .Controls.Clear()
                .AutoScroll = True
                .Width = AbstractPlusMain.SplitContainer1.Panel2.Width - 15
                .AutoScrollPosition = New System.Drawing.Point(1, 1)
            End With

            ' The returned rows drive the whole layout in their given order. Sections are expected
            ' to arrive grouped, because a header is added each time the section name changes, so
            ' a section split over non-adjacent rows would get two headers.
            If g_bCaseFind Then
                objSelectedAbstractfields = objDisplayHandler.LoadDisplayFields(objDisplayHandler.GetDisplayName(g_lDisplayID), g_lDisplayType, objApp.DictionaryTable)
            Else
                objSelectedAbstractfields = objDisplayHandler.LoadDisplayFields(objDisplayHandler.GetDisplayName(g_lDisplayID), g_lDisplayType, objApp.DictionaryTable)
            End If

            Dim txt1 As New TextBox
            Dim txt2 As New MaskedTextBox
            Dim cbo1 As New RPCombobox.RPCombobox
            Dim lbl1 As New Label
            Dim lbl2 As New Label
            Dim bt1 As New Button
            Dim pb1 As New ProgressBar

            ' Next free Top on the main panel (intY1) and on the alternate panel (intY2); each
            ' placed row advances only its own panel's value.
            Dim intY1 As Int32 = 1
            Dim intY2 As Int32 = 1

            ' Main panel columns: labels at x 5 and 160 wide (ending at 165), buttons at x 185 and
            ' 24 wide (ending at 209), and inputs starting at x 215.
            Dim intX1 As Int32 = 5
            Dim lngCBX As Int32 = 215
            Dim lngBtnX As Int32 = 185

            Dim strSection As String = String.Empty
            Dim strPrevSection As String = String.Empty
            ' One regular and one bold font are shared by every control created below.
            Dim cnFont As New Font(FontName, 9, FontStyle.Regular, GraphicsUnit.Point)
            Dim cnBoldFont As New Font(FontName, 9, FontStyle.Bold, GraphicsUnit.Point)

            ' Counts the visible, non-X fields seen so far in the current section; a section that
            ' ends with a count of zero is removed from the section dropdown.
            Dim intFieldCount As Int32 = 0

            '-- Clear the Section Combo Box selection
            With g_cboSections
                ' The combo box is reset only when its text is non-empty; both SelectedIndex and
                ' Text are cleared so no section still shows as selected.
                If Not String.IsNullOrEmpty(.Text) Then
                    .SelectedIndex = -1
                    .Text = String.Empty
                End If
            End With

            ' Load up the fields
            Dim intDataItemNo As Integer
            ' One pass per field row: section bookkeeping, then the label, then at most one
            ' button, then the input control.
            For Each iRow As DataRow In objSelectedAbstractfields.Rows
                Dim sectionIndex As Int32
                intDataItemNo = iRow("naaccr_item_no")

                With g_cboSections
                    'If the section is new and not the first section, 
                    If strPrevSection <> CStr(iRow("sectionname")) Then
                        If intFieldCount = 0 And String.IsNullOrEmpty(strPrevSection) = False Then
                            'remove section from dropdown because it has no fields
                            sectionIndex = .FindString(strPrevSection) 'find by description
                            If Not sectionIndex = -1 Then
                                .Items.RemoveAt(sectionIndex)
                                .Refresh()
                            End If
                        End If
                        intFieldCount = 0 'start over for next section
                        ' strPrevSection follows every section change regardless of visibility,
                        ' unlike strSection below.
                        strPrevSection = CStr(iRow("sectionname"))
                    End If
                End With

                ' String.Format with {0} turns a DBNull column into an empty string, so a null
                ' prompting counts as not X. Visible non-X rows get their header and label here,
                ' and invisible non-X rows are skipped entirely. Every X row, even an invisible
                ' one, falls through and is placed on the alternate panel.
                If Not CBool(iRow("invisible")) And String.Format("{0}", iRow("prompting")) <> "X" Then

                    ' strSection holds the last section that received a header, so headers are
                    ' drawn only for sections with at least one visible non-X field.
                    If strSection <> iRow("sectionname") Then
                        intFieldCount = 0 'start over for next section
                        '-- sub section label here --
                        lbl1 = New Label()
                        With lbl1
                            .Text = iRow("sectionname")
                            .AutoSize = False
                            .Name = iRow("sectionname")
                            .Left = intX1
                            .Height = 20
                            .Font = cnBoldFont
                            .ForeColor = Color.White
                            .BackColor = Color.MidnightBlue
                            ' The header spans the panel width at height 20; advancing intY1 by 28
                            ' leaves an 8-pixel gap before the first field row.
                            .Width = g_pnlMain.Width
                            .Top = intY1
                            .BorderStyle = BorderStyle.None
                            .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                            intY1 = intY1 + 28
                            .TabStop = False
                            ' The header is not a tab stop but still takes a tab index.
                            .TabIndex = di
                            di = di + 1
                        End With
                        g_pnlMain.Controls.Add(lbl1)

                        strSection = iRow("sectionname")

                    End If

                    intFieldCount = intFieldCount + 1

                    ' The field label uses DisplayLabel when it is non-empty and Description
                    ' otherwise. It is placed at intY1 without advancing it; the input created in
                    ' the second Select shares that row and adds the 28 pixels.
                    lbl1 = New Label()
                    With lbl1
                        .Font = cnFont
                        .AutoSize = False
                        .AutoEllipsis = True
                        .Width = 160
                        If String.IsNullOrEmpty(String.Format("{0}", iRow("DisplayLabel"))) Then
                            .Text = iRow("Description")
                        Else
                            .Text = iRow("DisplayLabel")
                        End If
                        .Name = String.Format("lbl{0}", iRow("naaccr_item_no"))
                        .Tag = iRow("naaccr_item_no")
                        .Height = 22
                        .Left = intX1
                        .Height = 22
                        .Top = intY1
                        .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                    End With
                    g_pnlMain.Controls.Add(lbl1)

                ElseIf String.Format("{0}", iRow("prompting")) <> "X" Then
                    Continue For
                End If

                ' do not display invisible fields (exclude X prompting)
                strPrompting = (String.Format("{0}", iRow("prompting"))).ToString
                strPromptingValue = (String.Format("{0}", iRow("PromptingValue"))).ToString

                Select Case strPrompting

                    ' For prompting F, a magnifier button sits at x 185 between the label and the
                    ' input, 2 pixels above the row top; the row's text box comes from Case Else
                    ' further down.
                    Case "F"
                        If Not CBool(iRow("invisible")) Then
                            '-- "date" magnifier otherwise with invisible field fill patid and doe into patient and accnum
                            bt1 = New Button()
                            With bt1
                                .Text = " "
                                .Font = cnFont
                                .Name = String.Format("btn{0}", iRow("naaccr_item_no"))
                                .Tag = iRow("naaccr_item_no")
                                .Image = My.Resources.magnifier
                                .Width = 24
                                .Height = 24
                                .Top = intY1 - 2
                                .Left = lngBtnX
                                .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                                ' Buttons stay out of the tab order and get no TabIndex, so di
                                ' counts only headers and inputs.
                                .TabStop = False
                                ' Protected is used directly as a Boolean; a protected field keeps
                                ' its button, but the button is disabled.
                                If iRow("Protected") Then
                                    .Enabled = False
                                End If
                                AddHandler .Click, AddressOf btnClick
                            End With
                            g_pnlMain.Controls.Add(bt1)
                        End If

                    Case "M"
                        If Not CBool(iRow("invisible")) Then
                            ' For prompting M, a button appears only when PromptingValue contains
                            ' the stage lookup call text; other M fields get no button.
                            If strPromptingValue.IndexOf("107|Stage2018Lookup(") >= 0 Then
                                '-- "M" magnifier otherwise with invisible field fill patid and doe into patient and accnum
                                bt1 = New Button()
                                With bt1
                                    .Text = " "
                                    .Font = cnFont
                                    .Name = String.Format("btn{0}", iRow("naaccr_item_no"))
                                    .Tag = iRow("naaccr_item_no")
                                    .Image = My.Resources.magnifier
                                    .Width = 24
                                    .Height = 24
                                    .Top = intY1 - 2
                                    .Left = lngBtnX
                                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                                    .TabStop = False
                                    If iRow("Protected") Then
                                        .Enabled = False
                                    End If
                                    AddHandler .Click, AddressOf btnClick
                                End With
                                g_pnlMain.Controls.Add(bt1)
                            End If
                        End If

                    ' Covers every prompting code other than F and M.
                    Case Else
                        If Not CBool(iRow("invisible")) Then
                            ' IsDerivedField receives the item number as a string.
                            Dim blnDerivedField As Boolean = IsDerivedField(CStr(iRow("naaccr_item_no")))
                            ' The item 230 button is added here only when AutoFillAge is 2;
                            ' otherwise item 230 still gets a button if IsDerivedField reports it
                            ' as derived.
                            If String.Format("{0}", iRow("naaccr_item_no")) = "230" And objApp.AutoFillAge = 2 Then

                                bt1 = New Button()
                                With bt1
                                    .Text = " "
                                    .Name = String.Format("btn{0}", iRow("naaccr_item_no"))
                                    .Tag = iRow("naaccr_item_no")
                                    .Image = My.Resources.calculator
                                    .Width = 24
                                    .Height = 24
                                    .Top = intY1 - 2
                                    .Left = lngBtnX
                                    .Font = cnFont
                                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                                    .TabStop = False
                                    If String.Format("{0}", iRow("naaccr_item_no")) = "230" Then
                                        AddHandler .Click, AddressOf General.GetAgeAtDx
                                    ElseIf String.Format("{0}", iRow("naaccr_item_no")) = "3650" Then
                                        ' clinical TNM button
                                        AddHandler .Click, AddressOf TNM7_Method.CalculateCliTNMStaging
                                    ElseIf String.Format("{0}", iRow("naaccr_item_no")) = "3655" Then
                                        ' pathologic TNM button
                                        AddHandler .Click, AddressOf TNM7_Method.CalculatePathTNMStaging
                                    Else
                                        AddHandler .Click, AddressOf csCalculateValues
                                    End If
                                End With
                                g_pnlMain.Controls.Add(bt1)

                            ElseIf blnDerivedField Then

                                bt1 = New Button()
                                With bt1
                                    .Text = " "
                                    .Name = String.Format("btn{0}", iRow("naaccr_item_no"))
                                    .Tag = iRow("naaccr_item_no")
                                    .Image = My.Resources.calculator
                                    .Width = 24
                                    .Height = 24
                                    .Top = intY1 - 2
                                    .Left = lngBtnX
                                    .Font = cnFont
                                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                                    .TabStop = False
                                    ' The click handler is chosen by item number, and
                                    ' csCalculateValues serves every derived field other than 230,
                                    ' 3650 and 3655.
                                    If String.Format("{0}", iRow("naaccr_item_no")) = "230" Then
                                        AddHandler .Click, AddressOf General.GetAgeAtDx
                                    ElseIf String.Format("{0}", iRow("naaccr_item_no")) = "3650" Then ' clinical TNM
                                        AddHandler .Click, AddressOf TNM7_Method.CalculateCliTNMStaging
                                    ElseIf String.Format("{0}", iRow("naaccr_item_no")) = "3655" Then ' pathologic TNM
                                        AddHandler .Click, AddressOf TNM7_Method.CalculatePathTNMStaging
                                    Else
                                        AddHandler .Click, AddressOf csCalculateValues
                                    End If
                                End With
                                g_pnlMain.Controls.Add(bt1)

                            End If

                        End If

                End Select

                '-------------------------------------
                '----- Field type specific code ------
                '-------------------------------------
                Select Case strPrompting
                    ' Prompting T gives a drop-down list filled from a lookup table for that item.
                    Case "T"
                        ' The item number is converted to Integer for GetLookup; a non-numeric
                        ' value throws and reaches the outer Catch.
                        Dim iNaaccrID As Integer = iRow("naaccr_item_no")
                        Dim dt As DataTable

                        If Not CBool(iRow("invisible")) Then

                            '----- Clear vars with ComboboxPlus and set Font ----
                            cbo1 = New RPCombobox.RPCombobox
                            With cbo1
                                ' The combo box is named by the bare item number and tagged with
                                ' it, like the text inputs.
                                .Name = iRow("naaccr_item_no")
                                .Tag = iRow("naaccr_item_no")
                                ' DropDownList style limits the field to the values in the list.
                                .DropDownStyle = ComboBoxStyle.DropDownList
                                .Font = cnFont

                                ' TFS# 234 Lesson #1 - added use of ListItem class to hold a combo box item.  The Text is the description and the Value is the code.

                                ' loading combo boxes
                                Try

                                    ' Debug.Write is compiled only into DEBUG builds.
                                    Debug.Write(vbCrLf + DateTime.Now + " CreateAbstractFields: PromptingValue " + iRow("PromptingValue").ToString())

                                    'conditions patient table drop down not displaying
                                    If iRow("PromptingValue").ToString.ToUpper = "HOSPCODES" Or iRow("PromptingValue").ToString.ToUpper = "DOCTORQUERY" Then
                                        dt = objLookupHandler.GetLookup(iNaaccrID, iRow("PromptingValue"))
                                    Else
                                        dt = objLookupHandler.GetLookup(iNaaccrID, iRow("PromptingValue"))
                                    End If

                                    ' Each lookup row becomes a ListItem whose text comes from the
                                    ' column named by the ColumnHeaderLabelField resource and
                                    ' whose value comes from the Value column; DBNull in either
                                    ' becomes an empty string.
                                    For Each iRow1 As DataRow In dt.Rows
                                        Dim objItem As New ListItem

                                        objItem.Text = String.Format("{0}", iRow1(My.Resources.ColumnHeaderLabelField))
                                        objItem.Value = String.Format("{0}", iRow1("Value"))

                                        ' add the item to the array list that holds ListItems
                                        cbo1.Items.Add(objItem)
                                    Next

                                Catch ex As System.Exception
                                    ' A missing or failing lookup does not stop the build: the
                                    ' user is told, the error is logged, and the combo box is
                                    ' still placed with whatever items were added before the
                                    ' failure.
                                    MessageBox.Show(String.Format("{0} {1}{2}{3}", _
                                                                  My.Resources.MissingTable,
                                                                  iRow("PromptingValue"), _
                                                                  vbCrLf, _
                                                                  My.Resources.MissingTable2), _
                                                 _
                                                 My.Resources.MissingTableTitle, _
                                                 MessageBoxButtons.OK, _
                                                 MessageBoxIcon.Error)
                                    Log.Write("AbstractPlus\Abstract.CreateAbstractFields ", ex.Message, True)
                                End Try
                                ' No item is preselected, and Sorted stays False so the lookup's
                                ' own order is kept.
                                .SelectedIndex = -1
                                .Sorted = False
                                ' The width leaves 275 pixels for the label, the button and the
                                ' right margin; on a 600-pixel panel the box runs from x 215 to
                                ' 540 and its list opens 675 wide.
                                .Width = g_pnlMain.Width - 275
                                .DropDownWidth = .Width + 350
                                .Top = intY1
                                .Left = lngCBX
                                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                                .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                                .AccessibleRole = AccessibleRole.ComboBox
                                .AutocompleteSource = AutoCompleteSource.ListItems
                                .AutocompleteMode = AutoCompleteMode.SuggestAppend
                                .TabStop = True
                                .TabIndex = di
                                di = di + 1

                                ' only assign event handler once, needed to add dropdown detail to field detail
                                AddHandler .SelectedValueChanged, AddressOf EventHandler_OnSelectedValueChanged
                                ' GotFocus, KeyUp and DropDown are wired only for combo boxes; the
                                ' text inputs below use a smaller set of handlers.
                                AddHandler .GotFocus, AddressOf GotFocus
                                AddHandler .Leave, AddressOf EventHandler_OnLeave
                                AddHandler .Enter, AddressOf EventHandler_OnEnter
                                AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown
                                AddHandler .KeyUp, AddressOf EventHandler_OnKeyUp
                                AddHandler .DropDown, AddressOf EventHandler_DropDown

                                '-- neeed to handle protected / disabled field
                                If iRow("Protected") Then
                                    .Enabled = False
                                End If

                            End With

                            g_pnlMain.Controls.Add(cbo1)
                            ' Advanced only for visible rows, matching the label already placed
                            ' for the same row.
                            intY1 = intY1 + 28
                        End If

                    ' Prompting X fields go down the alternate panel as three stacked parts: a
                    ' label, a text box and a progress bar.
                    Case "X"
                        lbl1 = New Label()
                        With lbl1
                            .Font = cnFont
                            .AutoSize = False
                            .AutoEllipsis = True
                            .Cursor = Cursors.No
                            If String.IsNullOrEmpty(String.Format("{0}", iRow("DisplayLabel"))) Then
                                .Text = String.Format("{0}", iRow("Description"))
                            Else
                                .Text = String.Format("{0}", iRow("DisplayLabel"))
                            End If
                            .Name = String.Format("lbl{0}", iRow("naaccr_item_no"))
                            .Tag = iRow("naaccr_item_no")
                            .Width = g_pnlAlternate.Width - 30
                            .Height = 16
                            .Left = 5
                            .Top = intY2
                            .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                            .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                        End With
                        g_pnlAlternate.Controls.Add(lbl1)
                        ' The label is 16 pixels high, and the text box starts 20 pixels below the
                        ' label's top.
                        intY2 = intY2 + 20

                        txt1 = New TextBox
                        With txt1
                            ' The text box is named by the bare item number like the other inputs,
                            ' while its label and bar carry the lbl and pb prefixes.
                            .Name = iRow("naaccr_item_no")
                            .MaxLength = iRow("FieldLength")
                            .Tag = iRow("naaccr_item_no")

                            ' Only the first X field's item number is recorded; later X fields
                            ' leave it as it is.
                            If String.IsNullOrEmpty(g_strFirstTxtField) Then
                                g_strFirstTxtField = iRow("naaccr_item_no")

                            End If

                            .CharacterCasing = CharacterCasing.Normal
                            .ScrollBars = ScrollBars.Vertical
                            .AcceptsReturn = False
                            .AcceptsTab = False
                            .WordWrap = True

                            .Width = g_pnlAlternate.Width - 30

                            ' Items 2580, 2590 and 2690 are single-line boxes 20 pixels high;
                            ' every other X field is a multiline box 70 pixels high with a
                            ' vertical scroll bar.
                            Select Case String.Format("{0}", iRow("naaccr_item_no"))
                                Case "2580", "2590", "2690"
                                    .Height = 20
                                    .Multiline = False
                                Case Else
                                    .Height = 70
                                    .Multiline = True
                            End Select

                            .Left = 5
                            .Top = intY2

                            .Font = cnFont
                            .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                            .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                            .TabStop = True
                            .TabIndex = di
                            di = di + 1
                            AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                            AddHandler .Enter, AddressOf EventHandler_OnEnter
                            AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                            AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                            AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown

                            ' Protected X fields are read-only rather than disabled, so their text
                            ' can still be selected and scrolled.
                            If iRow("Protected") Then
                                .ReadOnly = True

                            End If

                        End With
                        g_pnlAlternate.Controls.Add(txt1)
                        ' Example starting from intY2 = 1: the label takes 1 to 17 and intY2
                        ' becomes 21; a multiline box fills 21 to 91 and intY2 becomes 91; the bar
                        ' at 91 to 101 then leaves intY2 at 106. A single-line item ends with its
                        ' box at 21 to 41, its bar at 42 and intY2 at 57.
                        Select Case String.Format("{0}", iRow("naaccr_item_no"))
                            Case "2580", "2590", "2690"
                                intY2 = intY2 + 21
                            Case Else
                                intY2 = intY2 + 70
                        End Select

                        ' The bar runs from 0 to 100 in steps of 5, so twenty steps fill it; it
                        ' starts empty.
                        pb1 = New ProgressBar()
                        With pb1
                            .Name = String.Format("pb{0}", iRow("naaccr_item_no"))
                            .Cursor = Cursors.No
                            .Step = 5
                            .Style = ProgressBarStyle.Continuous
                            .MarqueeAnimationSpeed = 100
                            .Maximum = 100
                            .Minimum = 0
                            .Tag = iRow("naaccr_item_no")

                            ' The bar is half the text box width and right-aligned to the box's
                            ' right edge. A 370-wide box at x 5 ends at 375, so the bar is 185
                            ' wide at x 190. CInt rounds halves to even, so a 371-wide box gives a
                            ' bar 186 wide.
                            .Width = CInt(txt1.Width / 2)
                            .Height = 10
                            .Left = txt1.Right - pb1.Width
                            .Top = intY2
                            .Value = 0
                            ' Anchored top-right so the bar stays flush with the text box edge
                            ' when the panel is resized.
                            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
                        End With
                        g_pnlAlternate.Controls.Add(pb1)

                        intY2 = intY2 + 15

                    ' Prompting M gives one of three inputs: a txt-prefixed text box for stage
                    ' lookup fields, a masked box for the social field or D-justified fields, or a
                    ' plain text box.
                    Case "M"
                        If Not CBool(iRow("invisible")) Then
                            ' derived TNM lookup
                            If strPromptingValue.IndexOf("107|Stage2018Lookup(") >= 0 Then
                                txt1 = New TextBox
                                With txt1
                                    ' FieldLength is formatted as a string and converted back for
                                    ' MaxLength; a DBNull length gives an empty string, whose
                                    ' conversion throws into the outer Catch.
                                    .MaxLength = String.Format("{0}", iRow("FieldLength"))
                                    ' Only this input carries the txt prefix in its Name; the
                                    ' other inputs are named by the bare item number.
                                    .Name = String.Format("txt{0}", iRow("naaccr_item_no"))
                                    .Tag = iRow("naaccr_item_no")
                                    .Width = g_pnlMain.Width - 275
                                    .Top = intY1
                                    .Left = lngCBX
                                    .Font = cnFont
                                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                                    .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                                    If iRow("Protected") Then
                                        .Enabled = False
                                    End If
                                    .TabStop = True
                                    .TabIndex = di

                                    di = di + 1
                                    AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                    AddHandler .Leave, AddressOf EventHandler_OnLeave
                                    AddHandler .Enter, AddressOf EventHandler_OnEnter
                                    AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                    AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                    AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown
                                    ' EnabledChanged is wired for the plain text boxes but not for
                                    ' the masked boxes.
                                    AddHandler .EnabledChanged, AddressOf EnableChanged
                                End With
                                g_pnlMain.Controls.Add(txt1)
                                intY1 = intY1 + 28
                            Else
                                ' The social field, or any field with Justification D, gets a
                                ' masked box; the social mask is used when both apply.
                                If iRow("FieldName").ToString.ToUpper = SocialField Or iRow("Justification").ToString.ToUpper = "D" Then
                                    txt2 = New MaskedTextBox
                                    With txt2
                                        If iRow("FieldName").ToString.ToUpper = SocialField Then
                                            .Mask = "000-00-0000"
                                        Else
                                            .Mask = "0000/00/00"
                                        End If

                                        .Name = iRow("naaccr_item_no")
                                        .Tag = iRow("naaccr_item_no")
                                        .Width = g_pnlMain.Width - 275
                                        .Top = intY1
                                        .Left = lngCBX
                                        .Font = cnFont
                                        .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                                        .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                                        .TabStop = True
                                        ' With prompts and literals excluded, Text holds only the
                                        ' digits typed: nine for the social mask and eight for the
                                        ' date mask, without dashes or slashes.
                                        .TextMaskFormat = MaskFormat.ExcludePromptAndLiterals
                                        .TabIndex = di
                                        di = di + 1
                                        AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                        AddHandler .Leave, AddressOf EventHandler_OnLeave
                                        AddHandler .Enter, AddressOf EventHandler_OnEnter
                                        AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                        AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                        AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown
                                        If iRow("Protected") Then
                                            .Enabled = False
                                        End If
                                    End With
                                    g_pnlMain.Controls.Add(txt2)
                                    intY1 = intY1 + 28

                                Else
                                    '----- create textbox for the label ------
                                    txt1 = New TextBox
                                    With txt1
                                        .MaxLength = String.Format("{0}", iRow("FieldLength"))
                                        .Name = iRow("naaccr_item_no")
                                        .Tag = iRow("naaccr_item_no")
                                        .Width = g_pnlMain.Width - 275
                                        .Top = intY1
                                        .Left = lngCBX
                                        .Font = cnFont
                                        .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                                        .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                                        ' For PromptingValue 49, a protected box stays enabled but
                                        ' read-only with the control back colour, so it looks
                                        ' locked but can still be focused and its text selected;
                                        ' other protected boxes are disabled.
                                        If String.Format("{0}", iRow("PromptingValue")) = "49" Then
                                            .CharacterCasing = CharacterCasing.Normal
                                            If iRow("Protected") Then
                                                .Enabled = True
                                                .ReadOnly = True
                                                .BackColor = SystemColors.Control
                                            End If
                                        Else
                                            If iRow("Protected") Then
                                                .Enabled = False
                                            End If
                                        End If
                                        .TabStop = True
                                        .TabIndex = di
                                        di = di + 1
                                        AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                        AddHandler .Leave, AddressOf EventHandler_OnLeave
                                        AddHandler .Enter, AddressOf EventHandler_OnEnter
                                        AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                        AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                        AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown
                                        AddHandler .EnabledChanged, AddressOf EnableChanged
                                    End With
                                    g_pnlMain.Controls.Add(txt1)
                                    intY1 = intY1 + 28
                                End If
                            End If
                        End If

                    ' Every other prompting code, F included, gets a masked box or a text box
                    ' here, built the same way as in the M branch except for letter casing.
                    Case Else
                        If Not CBool(iRow("invisible")) Then

                            If iRow("FieldName").ToString.ToUpper = SocialField Or iRow("Justification").ToString.ToUpper = "D" Then
                                txt2 = New MaskedTextBox
                                With txt2
                                    If iRow("FieldName").ToString.ToUpper = SocialField Then
                                        .Mask = "000-00-0000"
                                    Else
                                        .Mask = "0000/00/00"
                                    End If

                                    .Name = iRow("naaccr_item_no")
                                    .Tag = iRow("naaccr_item_no")
                                    .Width = g_pnlMain.Width - 275
                                    .Top = intY1
                                    .Left = lngCBX
                                    .Font = cnFont
                                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                                    .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                                    .TabStop = True
                                    .TextMaskFormat = MaskFormat.ExcludePromptAndLiterals
                                    .TabIndex = di
                                    di = di + 1
                                    AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                    AddHandler .Leave, AddressOf EventHandler_OnLeave
                                    AddHandler .Enter, AddressOf EventHandler_OnEnter
                                    AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                    AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                    AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown
                                    If iRow("Protected") Then
                                        .Enabled = False
                                    End If
                                End With
                                g_pnlMain.Controls.Add(txt2)
                                intY1 = intY1 + 28

                            Else
                                '----- create textbox for the label ------
                                txt1 = New TextBox
                                With txt1
                                    .MaxLength = String.Format("{0}", iRow("FieldLength"))
                                    .Name = iRow("naaccr_item_no")
                                    .Tag = iRow("naaccr_item_no")
                                    .Width = g_pnlMain.Width - 275
                                    .Top = intY1
                                    .Left = lngCBX
                                    .Font = cnFont
                                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

                                    .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                                    If String.Format("{0}", iRow("PromptingValue")) = "49" Then
                                        .CharacterCasing = CharacterCasing.Normal
                                        If iRow("Protected") Then
                                            .Enabled = True
                                            .ReadOnly = True
                                            .BackColor = SystemColors.Control
                                        End If
                                    Else
                                        ' Unlike the M branch, ordinary text boxes here convert
                                        ' typed letters to upper case.
                                        .CharacterCasing = CharacterCasing.Upper
                                        ' This disabling happens before EnableChanged is attached
                                        ' below, so it does not go through that handler; the
                                        ' disabling of 3650 and 3655 further down comes after the
                                        ' handler is attached.
                                        If iRow("Protected") Then
                                            .Enabled = False
                                        End If
                                    End If
                                    .TabStop = True
                                    .TabIndex = di
                                    di = di + 1
                                    AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                    AddHandler .Leave, AddressOf EventHandler_OnLeave
                                    AddHandler .Enter, AddressOf EventHandler_OnEnter
                                    AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                    AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                    AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown
                                    AddHandler .EnabledChanged, AddressOf EnableChanged
                                    ' Items 3650 and 3655 are disabled here whatever Protected
                                    ' says; the comparison converts between the column value and
                                    ' the string.
                                    If iRow("naaccr_item_no") = "3650" Then
                                        .Enabled = False
                                    ElseIf iRow("naaccr_item_no") = "3655" Then
                                        .Enabled = False
                                    End If
                                End With
                                g_pnlMain.Controls.Add(txt1)
                                intY1 = intY1 + 28
                            End If
                        End If


                End Select

                ' TFS# clear the field prompting before getting the next field
                strPrompting = String.Empty
                strPromptingValue = String.Empty
            Next

        Catch ex As Exception
            ' The error is logged and rethrown to the caller; the panels stay hidden and keep
            ' whatever controls were added before the failure.
            Log.Write("AbstractPlus\Abstract.CreateAbstractFields", ex.Message, True)
            Throw ex ' forward
        End Try
    End Sub
End Module
