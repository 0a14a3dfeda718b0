' Builds the audit view of an abstract. It clears and resizes the two split panels, then walks the
' field rows loaded for the current display in order. For each coded field it adds one row of
' controls to the main panel. For each no-prompt (X) field it adds a stacked text block to the
' alternate panel. A coded row holds a label, an optional lookup or calculator button, two copies
' of the entry control and then the audit columns to the right. Two running positions drive the
' layout, c for the main panel and intUserPosition for the alternate panel, and one TabIndex
' counter sets tab order in creation order. Globals written here include g_pnlMain,
' g_pnlAlternate, objSelectedAbstractfields and g_strFirstTxtField, and g_cboSections entries are
' removed for sections that drew no coded rows.
Option Explicit On
Option Infer On

Imports System.ComponentModel
Imports Stimulsoft.Report
Imports AbstractPlus.Common
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports AbstractPlus.Utility
Imports AbstractPlus.Neoadjuvant
Imports AbstractPlus.Logger
Imports AbstractPlus.DAL
Imports AbstractPlus.NAACCRLayout
Imports AbstractPlus.RPCombobox

Partial Module Abstract
    ''' <summary>
    ''' Takes no arguments and returns nothing. Its inputs are global state: g_lDisplayID and
    ''' g_lDisplayType pick the field list, the flags g_bBlind, g_bBlindText and g_bAuditComplete
    ''' decide which copies and audit columns show, and objApp settings turn on optional buttons and
    ''' handlers. Its result is the set of controls left in the two panels. Both panels stay hidden
    ''' on exit, because nothing in this method sets their Visible back to True.
    ''' </summary>
    Public Sub CreateAuditAbstractFields()

        Dim intRow As Integer = 0
        ' These locals hold the control currently being built. Each one is reassigned to a fresh
        ' control before it is configured and added, so the instances created on these
        ' declarations are never placed on a panel.
        Dim txt As New TextBox
        Dim mtxt As New MaskedTextBox
        Dim cbo As New RPCombobox.RPCombobox
        Dim lbl As New Label
        Dim btn As New Button
        Dim chk As New CheckBox
        Dim pb As New ProgressBar
        ' Tab order counter starting at 0. It is bumped after every control that is given a
        ' TabIndex, so tabbing follows creation order: divider, first copy, second copy, check
        ' box, comments, recode comments, classification, discrepancy, type. The same counter
        ' feeds both panels, although WinForms compares TabIndex only among controls with the same
        ' parent.
        Dim TabIndex As Integer
        ' Next Top inside the alternate panel. It starts at 1 and only grows in the X case, so the
        ' alternate panel stacks its blocks independently of the main panel's rows.
        Dim intUserPosition As Integer = 1
        ' d is the left edge (5) of the section divider and the field label. c is the Top of the
        ' current main-panel row, starting at 5. It grows by 25 after a divider and by 28 after
        ' each coded row, so every control of a row shares the same c.
        Dim d As Integer = 5
        Dim c As Integer = 5
        ' Left edges of the main-panel columns. With the label at 5 and 160 wide (ending at 165),
        ' the button sits at 185 to 209, the first copy at 215 to 365 and the second copy at 370
        ' to 520 (150 wide, leaving a 5 px gap). The check box sits at 600. From 680 on, each
        ' audit column is 150 wide and starts 155 after the previous one: 680, 835, 990, 1145,
        ' 1300.
        Dim lngIndex As Integer = 215
        Dim rbtnCoord As Integer = 185
        Dim cboIndex As Integer = 370
        Dim srtCheck As Integer = 600
        Dim strAdt As Integer = 680
        Dim strRec As Integer = 835
        Dim strCls As Integer = 990
        Dim strDis As Integer = 1145
        Dim strType As Integer = 1300
        ' Prompting code of the current row as text. "F" adds a lookup button, "T" builds
        ' drop-down lists, "X" builds the alternate-panel block, and anything else builds text or
        ' masked text boxes.
        Dim strPrompt As String

        ' Section name of the rows already processed. Because it starts empty, the first row
        ' always counts as a section change, and the empty-name test below keeps that first change
        ' from removing anything from g_cboSections.
        Dim strSectionName As String

        ' Both fonts are 9 point in the face named by the resource. The regular one is used for
        ' labels and entry controls, and the bold one only for the section divider.
        Dim objLabelFont As New System.Drawing.Font(My.Resources.FontName, 9, FontStyle.Regular, GraphicsUnit.Point)
        Dim objColumnLabelFont As New System.Drawing.Font(My.Resources.FontName, 9, FontStyle.Bold, GraphicsUnit.Point)
        strSectionName = String.Empty

        Dim dr As DataRow
        Dim objListItem As ListItem
        Dim objLookups As New DataTable
        Dim dRow As DataRow

        ' Number of visible coded rows drawn so far in the current section. While it is 0, the
        ' next visible coded row first draws the section divider and column headings.
        Dim intDisplayCounter As Integer = 0

        Try

            With AbstractPlusMain
                ' The split panels' sizes are taken from the splitter and the container, as the
                ' container is hidden here (Mono gives a hidden container's panels no size).
                .pnlAbstract.Width = .SplitContainer1.SplitterDistance - 15
                ' Worked example: with a ClientSize width of 1200, a SplitterDistance of 600 and a
                ' 4 px splitter, SplitterRectangle.Right is 604. pnlAbstract then gets 600 - 15 =
                ' 585 and pnlText gets 1200 - 604 - 15 = 581, leaving 15 px on each panel's right.
                .pnlText.Width = .SplitContainer1.ClientSize.Width - .SplitContainer1.SplitterRectangle.Right - 15
                ' Height runs from the panel's Top to 6 px short of the container's bottom. For a
                ' client height of 700 and a Top of 30 that gives 664, and pnlText is given the
                ' same height so both panels end level.
                .pnlAbstract.Height = .SplitContainer1.ClientSize.Height - .pnlAbstract.Top - 6
                .pnlText.Height = .pnlAbstract.Height

                ' Every control below is added through these two globals. Any other code that
                ' reads g_pnlMain or g_pnlAlternate therefore sees the controls built here.
                g_pnlMain = .pnlAbstract
                g_pnlAlternate = .pnlText
            End With

            ' Cleared before each rebuild. It is set again further down to the item number of the
            ' first recode text box created, so it never keeps a value from a previous display.
            g_strFirstTxtField = String.Empty

            With g_pnlMain
                ' The panel is hidden before its children are thrown away and stays hidden while
                ' all the new controls are added.
                .Visible = False
                DisposeChildControls(g_pnlMain)
                ' Controls.Clear only detaches controls and does not dispose them. It runs after
                ' DisposeChildControls, so the collection is empty before the first new control is
                ' added.
                .Controls.Clear()
                .AutoScroll = True
                .Width = AbstractPlusMain.SplitContainer1.SplitterDistance - 15
                .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                ' Scrolls the panel back to its start before adding controls. WinForms places a
                ' child's Top relative to the current scrolled view, so adding controls while the
                ' panel was still scrolled would shift every row by the old scroll offset.
                .AutoScrollPosition = New Point(1, 1)

            End With

            With g_pnlAlternate
                .Visible = False
                DisposeChildControls(g_pnlAlternate)
                .Controls.Clear()
                .AutoScroll = True
                ' Reapplies the same width formula used above for pnlText, after the clear and
                ' with AutoScroll now on.
                .Width = AbstractPlusMain.SplitContainer1.ClientSize.Width - AbstractPlusMain.SplitContainer1.SplitterRectangle.Right - 15
                .AutoScrollPosition = New Point(1, 1)
            End With

            'load the fields for the selected display to be used for the abstract section
            objSelectedAbstractfields = objDisplayHandler.LoadDisplayFields(objDisplayHandler.GetDisplayName(g_lDisplayID), g_lDisplayType, objApp.DictionaryTable)


            For Each dr In objSelectedAbstractfields.Rows

                ' The item number as an Integer is only used for the field lookup of "T" rows. A
                ' value that cannot convert throws here and ends the whole build through the outer
                ' Catch.
                Dim iFieldNumber As Integer = CType(dr("naaccr_item_no"), Integer)

                With g_cboSections

                    ' Rows with prompting "X" never raise intDisplayCounter, and invisible coded
                    ' rows leave the loop before it is raised. So a section made only of such rows
                    ' still counts as empty when the next section begins.
                    If strSectionName <> dr("sectionname") Then

                        ' When the section changes and the previous section showed no visible
                        ' coded rows, the g_cboSections entry that FindString finds for that
                        ' previous section name is removed. strSectionName is then advanced in
                        ' either case, and the divider below is drawn for the first visible row
                        ' of the new section. FindString matches
                        ' the first item starting with the given text, ignoring case, and returns
                        ' -1 when none does.
                        If intDisplayCounter = 0 And Not String.IsNullOrEmpty(strSectionName) Then

                            ' Worked example: section "A" holds only X rows and section "B"
                            ' follows. At B's first row strSectionName is "A" and the counter is
                            ' 0, so the entry found for "A" is removed. The counter stays 0, so
                            ' B's first visible coded row still draws its divider.
                            Dim intIndex As Integer = .FindString(strSectionName)

                            If Not intIndex = -1 Then
                                .Items.RemoveAt(intIndex)
                                .Refresh()
                            End If
                        Else
                            ' Otherwise the counter restarts for the new section.
                            intDisplayCounter = 0

                        End If
                        strSectionName = CType(dr("sectionname"), String)

                    End If

                End With


                ' Three cases. A visible coded row gets a label, plus a divider when it is first
                ' in its section. An invisible coded row is skipped entirely. A row with prompting
                ' "X", visible or not, falls through with no main-panel label and no count, and
                ' builds its block in the alternate panel below.
                If Not CType(dr("invisible"), Boolean) And Not String.Format("{0}", dr("prompting")) = "X" Then

                    ' A TextBox serves as the section divider: white bold text on MidnightBlue,
                    ' 205 wide, named after the section. It takes a TabIndex slot but has TabStop
                    ' off, so tabbing passes over it.
                    If intDisplayCounter = 0 Then
                        'add section divider
                        txt = New TextBox
                        txt.Text = CType(dr("sectionname"), String)
                        txt.AutoSize = False
                        txt.TextAlign = HorizontalAlignment.Left
                        txt.Name = CType(dr("sectionname"), String)
                        txt.Left = d
                        txt.Height = 20
                        txt.Font = objColumnLabelFont
                        txt.ForeColor = Color.White

                        txt.BackColor = Color.MidnightBlue
                        txt.Width = 205
                        txt.Top = c
                        txt.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                        txt.TabStop = False
                        txt.TabIndex = TabIndex
                        TabIndex += 1

                        g_pnlMain.Controls.Add(txt)
                        ' Column headings are drawn at the same c as the divider, before c moves
                        ' on. The first row of the first section therefore has its divider and
                        ' headings at Top 5 and its controls at Top 30.
                        CreateAuditAbstractColumnLabels(objLabelFont, c)

                        c = c + 25

                        strSectionName = CType(dr("sectionname"), String)
                    End If


                    ' Counted after the divider check, so only the first visible coded row of each
                    ' section triggers a divider.
                    intDisplayCounter += 1

                    'create labels
                    lbl = New Label
                    With lbl
                        .Font = objLabelFont
                        .AutoSize = False
                        .AutoEllipsis = True
                        .Name = String.Format("lbl{0}", dr("naaccr_item_no"))
                        ' The fixed 160 px width with AutoEllipsis cuts long labels with an
                        ' ellipsis instead of letting them run into the button column at 185.
                        .Width = 160
                        ' Label text is DisplayLabel, unless it is null or empty, in which case
                        ' Description is used. A null Description would make the cast throw and
                        ' end the build.
                        If IsDBNull(dr("DisplayLabel")) Then
                            .Text = CType(dr("Description"), String)
                        ElseIf String.IsNullOrEmpty(CType(dr("DisplayLabel"), String)) Then
                            .Text = CType(dr("Description"), String)
                        Else
                            .Text = CType(dr("DisplayLabel"), String)
                        End If
                        ' Each control for a field carries the item number in Tag. Names follow a
                        ' prefix scheme on the same number: lbl, btn, bare number (first copy),
                        ' cbo or txt (second copy), chk, adt, rec, cls, dis and typ in the main
                        ' panel, and lbl, bare number, pb, rlbl, txt and rpb in the alternate
                        ' panel.
                        .Tag = dr("naaccr_item_no")
                        .Height = 22
                        .Left = d
                        .Height = 22
                        .Top = c
                        .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                        .TextAlign = ContentAlignment.MiddleLeft
                    End With
                    g_pnlMain.Controls.Add(lbl)
                ElseIf Not String.Format("{0}", dr("prompting")) = "X" Then
                    Continue For
                End If


                ' String.Format turns a null prompting value into an empty string, which matches
                ' none of the named cases and so builds text boxes.
                strPrompt = String.Format("{0}", dr("prompting"))
                If strPrompt = "F" Then
                    ' The lookup button is added only for visible rows whose upper-cased section
                    ' name differs from the audit section resource. Rows inside the audit section
                    ' get no button.
                    If Not CType(dr("invisible"), Boolean) And Not dr("sectionname").ToString.ToUpper = My.Resources.AuditSectionName Then

                        'Add magnifying glass to field that has lookup buttons
                        btn = New Button
                        With btn
                            .Text = " "
                            .Name = String.Format("btn{0}", dr("naaccr_item_no"))

                            .Tag = dr("naaccr_item_no")
                            .Image = My.Resources.magnifier
                            .Width = 24
                            .Height = 24
                            ' The 24 px button starts 2 px above the row's Top, so it lines up
                            ' with the 22 px label and the entry controls on the same row.
                            .Top = c - 2
                            .Left = rbtnCoord
                            .Font = objLabelFont
                            .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                            .TabStop = False
                            ' A protected field keeps its button, but the button is disabled and
                            ' cannot open the lookup.
                            If CType(dr("Protected"), Boolean) Then
                                .Enabled = False
                            End If
                            ' One handler serves every lookup button. The clicked button's Tag
                            ' carries the item number that identifies the field.
                            AddHandler .Click, AddressOf btnClick
                            ' The hover and Enter handlers are attached only when ShowFieldMsg is
                            ' on when the screen is built. Changing the setting later does not
                            ' affect buttons that already exist.
                            If objApp.ShowFieldMsg Then
                                AddHandler .MouseHover, AddressOf EventHandler_OnEnter
                                AddHandler .Enter, AddressOf EventHandler_OnEnter
                            End If
                        End With
                        g_pnlMain.Controls.Add(btn)
                    End If

                Else
                    ' For non-"F" rows, including "X" rows, a calculator button may be added at
                    ' the button column, on the same visibility and audit-section test as the
                    ' lookup button.
                    If Not CType(dr("invisible"), Boolean) And Not dr("sectionname").ToString.ToUpper = My.Resources.AuditSectionName Then


                        'try to add button to cells that can calculate a value
                        Dim blnIsDerived As Boolean = IsDerivedField(CType(dr("naaccr_item_no"), String))

                        ' Item "230" gets a calculator wired to GetAgeAtDx when AutoFillAge is 2,
                        ' whether or not it is a derived field. With any other AutoFillAge value
                        ' it only gets a button if IsDerivedField reports it as derived.
                        If String.Format("{0}", dr("naaccr_item_no")) = "230" And objApp.AutoFillAge = 2 Then
                            btn = New Button
                            With btn
                                .Text = " "
                                .Name = String.Format("btn{0}", dr("naaccr_item_no"))

                                .Tag = dr("naaccr_item_no")
                                .Image = My.Resources.calculator
                                .Width = 24
                                .Height = 24
                                .Top = c - 2
                                .Left = rbtnCoord
                                .Font = objLabelFont
                                .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                                .TabStop = False
                                If CType(dr("Protected"), Boolean) Then
                                    .Enabled = False
                                End If
                                If String.Format("{0}", dr("naaccr_item_no")) = "230" Then
                                    AddHandler .Click, AddressOf GetAgeAtDx
                                Else
                                    AddHandler .Click, AddressOf csCalculateValues
                                End If

                                If objApp.ShowFieldMsg Then
                                    AddHandler .MouseHover, AddressOf EventHandler_OnEnter
                                    AddHandler .Enter, AddressOf EventHandler_OnEnter
                                End If
                            End With
                            g_pnlMain.Controls.Add(btn)
                        ElseIf blnIsDerived Then

                            'insert a calculator button next to the textbox to allow
                            'auto calculation of the values
                            btn = New Button
                            With btn
                                .Text = " "
                                .Name = String.Format("btn{0}", dr("naaccr_item_no"))

                                .Tag = dr("naaccr_item_no")
                                .Image = My.Resources.calculator
                                .Width = 24
                                .Height = 24
                                .Top = c - 2
                                .Left = rbtnCoord
                                .Font = objLabelFont
                                .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                                .TabStop = False
                                If CType(dr("Protected"), Boolean) Then
                                    .Enabled = False
                                End If

                                ' Worked trace: item "230" with AutoFillAge 1 and IsDerivedField
                                ' True reaches this branch and is still wired to GetAgeAtDx. Every
                                ' other derived item is wired to csCalculateValues.
                                If String.Format("{0}", dr("naaccr_item_no")) = "230" Then
                                    AddHandler .Click, AddressOf GetAgeAtDx
                                Else
                                    AddHandler .Click, AddressOf csCalculateValues
                                End If

                                If objApp.ShowFieldMsg Then
                                    AddHandler .MouseHover, AddressOf EventHandler_OnEnter
                                    AddHandler .Enter, AddressOf EventHandler_OnEnter
                                End If
                            End With
                            g_pnlMain.Controls.Add(btn)

                        End If

                    End If

                End If

                ' Each field is built twice. Pass 1 is the first copy at 215, named by the bare
                ' item number and never a tab stop. Pass 2 is the second copy at 370, named with a
                ' cbo or txt prefix and a tab stop. The "X" case uses only pass 2.
                For i As Integer = 1 To 2
                    Select Case strPrompt

                        Case "T"
                            'textbox
                            cbo = New RPCombobox.RPCombobox
                            ' Despite the earlier note, "T" builds a drop-down list combo filled
                            ' from the field's lookup table, so the user can only pick listed
                            ' values.
                            With cbo
                                .DropDownStyle = ComboBoxStyle.DropDownList
                                Try
                                    ' A null PromptingValue makes the string cast throw inside
                                    ' this Try. That case therefore takes the same message-and-log
                                    ' path as a missing lookup table.
                                    objLookups = objLookupHandler.GetLookup(iFieldNumber, CType(dr("PromptingValue"), String))
                                    For Each dRow In objLookups.Rows
                                        objListItem = New ListItem
                                        ' The item text comes from the column named by the
                                        ' resource and the value from "Value". String.Format turns
                                        ' null cells into empty strings, so a null never stops the
                                        ' list from loading.
                                        objListItem.Text = String.Format("{0}", dRow(My.Resources.ColumnHeaderLabelField))
                                        objListItem.Value = String.Format("{0}", dRow("Value"))
                                        .Items.Add(objListItem)
                                    Next
                                Catch ex As Exception
                                    ' On failure the user is told which table is missing and the
                                    ' error is logged. The combo is still added with whatever
                                    ' items loaded before the failure, possibly none.
                                    MessageBox.Show(String.Format("{0} {1}{2}{3}", My.Resources.MissingTable, dr("PromptingValue"), vbCrLf, My.Resources.MissingTable2), My.Resources.MissingTableTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    log.Write("AbstractPlus\Abstract.CreateAuditAbstractFields ", ex.Message, True)
                                End Try

                                ' Preselects the first lookup entry, when there is one, as the
                                ' starting value of both copies.
                                If .Items.Count > 0 Then .SelectedIndex = 0
                                ' Sorted is off, so entries keep the lookup table's order and
                                ' SelectedIndex 0 stays the table's first row.
                                .Sorted = False
                                .Width = 150
                                ' The list opens 450 px wide over a 150 px box, so long
                                ' descriptions can be read without widening the column.
                                .DropDownWidth = 450
                                .Top = c

                                .Font = objLabelFont
                                .Tag = dr("naaccr_item_no")
                                If i = 1 Then
                                    .Name = CType(dr("naaccr_item_no"), String)
                                    .Left = lngIndex
                                    .TabStop = False
                                Else
                                    .Name = String.Format("cbo{0}", dr("naaccr_item_no"))
                                    .Left = cboIndex
                                    .TabStop = True
                                End If
                                .TabIndex = TabIndex
                                TabIndex += 1
                                .Anchor = AnchorStyles.Top Or AnchorStyles.Left

                                .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                                .AccessibleRole = AccessibleRole.ComboBox
                                .AutocompleteSource = AutoCompleteSource.ListItems
                                .AutocompleteMode = AutoCompleteMode.SuggestAppend

                                ' Every combo, text box and check box in this method shares the
                                ' same set of handlers. The handlers can tell controls apart only
                                ' by their Name and Tag.
                                AddHandler cbo.SelectedValueChanged, AddressOf EventHandler_OnSelectedValueChanged
                                AddHandler cbo.GotFocus, AddressOf GotFocus
                                AddHandler cbo.LostFocus, AddressOf EventHandler_OnLeave
                                AddHandler cbo.Enter, AddressOf EventHandler_OnEnter
                                AddHandler cbo.HelpRequested, AddressOf EventHandler_HelpRequested
                                AddHandler cbo.KeyDown, AddressOf EventHandler_OnKeyDown
                                AddHandler cbo.MouseDown, AddressOf EventHandler_OnMouseDown
                                AddHandler cbo.KeyUp, AddressOf EventHandler_OnKeyUp
                            End With
                            g_pnlMain.Controls.Add(cbo)


                            ' Visibility rule: pass 1 shows when g_bBlind is off or
                            ' g_bAuditComplete is on. Pass 2 shows for audit fields and for every
                            ' field in the audit section. Example: blind, audit not complete,
                            ' AuditField True, ordinary section gives a hidden pass 1 and a
                            ' visible pass 2.
                            If (i = 1 And Not g_bBlind) Or (i = 1 And g_bAuditComplete) Or (CType(dr("AuditField"), Boolean) And i = 2) _
                            Or (i = 2 And dr("sectionname").ToString.ToUpper = My.Resources.AuditSectionName) Then
                                cbo.Visible = True
                                ' Inside the audit section, pass 2 of a field that is not an audit
                                ' field is shown but disabled, so it can be read but not changed
                                ' there.
                                If dr("sectionname").ToString.ToUpper = My.Resources.AuditSectionName And Not CType(dr("AuditField"), Boolean) And i = 2 Then
                                    cbo.Enabled = False
                                Else
                                    cbo.Enabled = True
                                End If

                            Else
                                cbo.Visible = False
                            End If

                            If dr("invisible") Then
                                cbo.Visible = False
                            End If

                            ' Applied after the visibility block, so it overrides the Enabled =
                            ' True set there. The first copy is always disabled, and so is any
                            ' protected field.
                            If dr("Protected") Or i = 1 Then
                                cbo.Enabled = False
                            End If


                        Case "X" ' No Prompt
                            ' Continue For here moves on to the next pass of the inner loop, so
                            ' the X block is built once, on pass 2.
                            If Not i = 2 Then
                                Continue For
                            End If

                            'label
                            lbl = New Label
                            With lbl
                                .Font = objLabelFont
                                .AutoSize = False
                                .AutoEllipsis = True
                                .Cursor = Cursors.No
                                ' The title label shows DisplayLabel only, with no fallback to
                                ' Description. A null DisplayLabel leaves it blank. It is 10 px
                                ' wider than the blocks below it.
                                .Text = String.Format("{0}", dr("DisplayLabel"))
                                .Name = String.Format("lbl{0}", dr("naaccr_item_no"))
                                .Tag = dr("naaccr_item_no")
                                .Width = g_pnlAlternate.Width - 20
                                .Height = 16
                                .Left = 5
                                .Top = intUserPosition
                                .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

                            End With
                            g_pnlAlternate.Controls.Add(lbl)
                            ' Each label and header takes 16 px of height plus 4 px of gap, hence
                            ' the 20 px step.
                            intUserPosition = intUserPosition + 20

                            'label
                            lbl = New Label
                            With lbl
                                .Font = objLabelFont
                                .AutoSize = False
                                .AutoEllipsis = True
                                .Cursor = Cursors.No
                                ' Header above the code text box, styled like the section divider.
                                .Text = My.Resources.ColumnHeaderCode
                                .ForeColor = Color.White
                                .BackColor = Color.MidnightBlue
                                .Width = g_pnlAlternate.Width - 30
                                .Height = 16
                                .Left = 5
                                .Top = intUserPosition
                                .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

                            End With
                            g_pnlAlternate.Controls.Add(lbl)
                            intUserPosition = intUserPosition + 20

                            txt = New TextBox
                            With txt
                                ' Named with the bare item number, like the main-panel first
                                ' copies. It lives in the other panel, so the names do not clash
                                ' within a parent.
                                .Name = CType(dr("naaccr_item_no"), String)
                                ' MaxLength comes from FieldLength formatted to text and then
                                ' converted. A null or non-numeric FieldLength makes the
                                ' conversion throw, which ends the build through the outer Catch.
                                .MaxLength = CType(String.Format("{0}", dr("FieldLength")), Integer)
                                .Tag = dr("naaccr_item_no")
                                .CharacterCasing = CharacterCasing.Normal
                                .ScrollBars = ScrollBars.Vertical
                                .AcceptsReturn = False
                                .AcceptsTab = False
                                .WordWrap = True
                                .Width = g_pnlAlternate.Width - 30
                                Select Case String.Format("{0}", dr("naaccr_item_no"))
                                    ' Items 2580, 2590 and 2690 get a single-line box 20 px high.
                                    ' All other items get a 70 px multiline box with a vertical
                                    ' scroll bar.
                                    Case "2580", "2590", "2690"
                                        .Height = 20
                                        .Multiline = False
                                    Case Else
                                        .Height = 70
                                        .Multiline = True
                                End Select

                                .Left = 5
                                .Top = intUserPosition
                                .Font = objLabelFont
                                .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                                ' The code text box is never a tab stop, so keyboard focus moves
                                ' only through the recode boxes in this panel.
                                .TabStop = False

                                .TabIndex = TabIndex
                                TabIndex += 1


                                AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                AddHandler .Enter, AddressOf EventHandler_OnEnter
                                AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown


                            End With
                            g_pnlAlternate.Controls.Add(txt)
                            ' The code box and its progress bar show when g_bBlindText is off or
                            ' the audit is complete. The recode box below has no such rule and is
                            ' always visible.
                            If Not g_bBlindText Or g_bAuditComplete Then
                                txt.Visible = True
                            Else
                                txt.Visible = False
                            End If
                            ' The step equals the box height, plus 1 px for the single-line items,
                            ' so the progress bar starts right under the box.
                            Select Case String.Format("{0}", dr("naaccr_item_no"))
                                Case "2580", "2590", "2690"
                                    intUserPosition = intUserPosition + 21
                                Case Else
                                    intUserPosition = intUserPosition + 70
                            End Select


                            'progress bar
                            pb = New ProgressBar
                            With pb
                                .Name = String.Format("pb{0}", dr("naaccr_item_no"))
                                .Cursor = Cursors.No
                                .Step = 5
                                .Style = ProgressBarStyle.Continuous
                                .MarqueeAnimationSpeed = 100
                                .Maximum = 100
                                .Minimum = 0
                                .Tag = dr("naaccr_item_no")
                                ' Half the text box width, right-aligned to it. Example: an
                                ' alternate panel 400 px wide gives a box 370 wide at Left 5, a
                                ' bar 185 wide, and a bar Left of 5 + 370 - 185 = 190.
                                .Width = CInt(txt.Width / 2)
                                .Height = 10
                                .Left = txt.Right - pb.Width
                                .Top = intUserPosition
                                .Value = 0
                                .Anchor = AnchorStyles.Top Or AnchorStyles.Right
                            End With
                            g_pnlAlternate.Controls.Add(pb)
                            If Not g_bBlindText Or g_bAuditComplete Then
                                pb.Visible = True
                            Else
                                pb.Visible = False
                            End If
                            ' Worked total for a multiline field starting at 1: title 1, header
                            ' 21, box 41, bar 111, next block 126, so 125 px per block. The recode
                            ' part adds another 105 px (header 126, box 146, bar 216, next 231).
                            intUserPosition = intUserPosition + 15

                            ' Only audit fields get the recode header, text box and bar under the
                            ' code box.
                            If CType(dr("AuditField"), Boolean) And i = 2 Then


                                lbl = New Label
                                With lbl
                                    .Font = objLabelFont
                                    .AutoSize = False
                                    .AutoEllipsis = True
                                    .Cursor = Cursors.No
                                    .Text = My.Resources.ColumnHeaderReCode
                                    .Name = String.Format("rlbl{0}", dr("naaccr_item_no"))
                                    .Tag = dr("naaccr_item_no")
                                    .ForeColor = Color.White
                                    .BackColor = Color.MidnightBlue
                                    .Width = g_pnlAlternate.Width - 30
                                    .Height = 16
                                    .Left = 5
                                    .Top = intUserPosition
                                    .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

                                End With
                                g_pnlAlternate.Controls.Add(lbl)
                                intUserPosition = intUserPosition + 20

                                txt = New TextBox
                                With txt
                                    .Name = String.Format("txt{0}", dr("naaccr_item_no"))
                                    .MaxLength = CType(String.Format("{0}", dr("FieldLength")), Integer)

                                    .Tag = dr("naaccr_item_no")
                                    ' Records the first recode box built on this screen, reset at
                                    ' the top of the method. Later rows never overwrite it.
                                    If String.IsNullOrEmpty(g_strFirstTxtField) Then
                                        g_strFirstTxtField = CType(dr("naaccr_item_no"), String)
                                    End If
                                    .CharacterCasing = CharacterCasing.Normal
                                    .ScrollBars = ScrollBars.Vertical
                                    .WordWrap = True
                                    .Width = g_pnlAlternate.Width - 30

                                    Select Case String.Format("{0}", dr("naaccr_item_no"))
                                        Case "2580", "2590", "2690"
                                            .Height = 20
                                            .Multiline = False
                                        Case Else
                                            .Height = 70
                                            .Multiline = True
                                    End Select

                                    .Left = 5
                                    .Top = intUserPosition
                                    .Font = objLabelFont
                                    .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                                    ' Unlike the code box above, the recode box is a tab stop and
                                    ' takes the next TabIndex.
                                    .TabStop = True

                                    .TabIndex = TabIndex
                                    TabIndex += 1

                                    AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                    AddHandler .Enter, AddressOf EventHandler_OnEnter
                                    AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                    AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                    AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown

                                End With
                                g_pnlAlternate.Controls.Add(txt)
                                Select Case String.Format("{0}", dr("naaccr_item_no"))
                                    Case "2580", "2590", "2690"
                                        intUserPosition = intUserPosition + 21
                                    Case Else
                                        intUserPosition = intUserPosition + 70
                                End Select

                                'progress bar
                                pb = New ProgressBar
                                With pb
                                    ' The rpb prefix keeps this bar's name apart from the pb bar
                                    ' of the same field.
                                    .Name = String.Format("rpb{0}", dr("naaccr_item_no"))

                                    .Cursor = Cursors.No
                                    .Step = 5
                                    .Style = ProgressBarStyle.Continuous
                                    .MarqueeAnimationSpeed = 100
                                    .Maximum = 100
                                    .Minimum = 0
                                    .Tag = dr("naaccr_item_no")
                                    .Width = CInt(txt.Width / 2)
                                    .Height = 10
                                    .Left = txt.Right - pb.Width
                                    .Top = intUserPosition
                                    .Value = 0
                                    .Anchor = AnchorStyles.Top Or AnchorStyles.Right

                                End With
                                g_pnlAlternate.Controls.Add(pb)
                                intUserPosition = intUserPosition + 15


                            End If


                        Case Else 'textbox
                            ' Masked entry is used when FieldName, upper-cased, equals the
                            ' resource name, or when Justification is "D". Every other remaining
                            ' prompt gets a plain text box.
                            If dr("FieldName").ToString.ToUpper = My.Resources.SocialField Or dr("Justification").ToString.ToUpper = "D" Then 'SSN
                                mtxt = New MaskedTextBox
                                With mtxt
                                    If dr("FieldName").ToString.ToUpper = My.Resources.SocialField Then
                                        ' With ExcludePromptAndLiterals, Text returns only the
                                        ' typed digits. Example: the screen shows 1234/56/78 for
                                        ' "0000/00/00" while Text is "12345678", and "000-00-0000"
                                        ' likewise drops its dashes.
                                        .Mask = "000-00-0000"
                                    Else
                                        .Mask = "0000/00/00"
                                    End If
                                    .TextMaskFormat = MaskFormat.ExcludePromptAndLiterals
                                    .Width = 150
                                    .Top = c
                                    .Font = objLabelFont
                                    .Tag = dr("naaccr_item_no")
                                    If i = 1 Then
                                        .Left = lngIndex
                                        .Name = CType(dr("naaccr_item_no"), String)
                                        .TabStop = False
                                        .TabIndex = TabIndex
                                        TabIndex += 1
                                    Else
                                        .Left = cboIndex
                                        .Name = String.Format("txt{0}", dr("naaccr_item_no"))
                                        .TabStop = True
                                        .TabIndex = TabIndex
                                        TabIndex += 1
                                    End If

                                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                                    .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick


                                    AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                    AddHandler .Leave, AddressOf EventHandler_OnLeave
                                    AddHandler .Enter, AddressOf EventHandler_OnEnter
                                    AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                    AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                    AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown
                                End With
                                g_pnlMain.Controls.Add(mtxt)

                                ' Same visibility and audit-section rule as for the combos,
                                ' followed by the same invisible and protected overrides.
                                If (i = 1 And Not g_bBlind) Or (i = 1 And g_bAuditComplete) Or (CType(dr("AuditField"), Boolean) And i = 2) _
                                    Or (i = 2 And dr("sectionname").ToString.ToUpper = My.Resources.AuditSectionName) Then
                                    mtxt.Visible = True
                                    If dr("sectionname").ToString.ToUpper = My.Resources.AuditSectionName And Not CType(dr("AuditField"), Boolean) And i = 2 Then
                                        mtxt.Enabled = False
                                    Else
                                        mtxt.Enabled = True
                                    End If
                                Else
                                    mtxt.Visible = False
                                End If

                                If dr("invisible") Then
                                    mtxt.Visible = False
                                End If

                                If dr("Protected") Or i = 1 Then
                                    mtxt.Enabled = False
                                End If

                            Else
                                'textbox
                                txt = New TextBox
                                With txt

                                    .MaxLength = CType(String.Format("{0}", dr("FieldLength")), Integer)
                                    .Width = 150
                                    .Top = c
                                    .Font = objLabelFont
                                    .Tag = dr("naaccr_item_no")
                                    If i = 1 Then
                                        .Left = lngIndex
                                        .Name = CType(dr("naaccr_item_no"), String)
                                        .TabStop = False
                                        .TabIndex = TabIndex
                                        TabIndex += 1
                                    Else
                                        .Left = cboIndex
                                        .Name = String.Format("txt{0}", dr("naaccr_item_no"))
                                        .TabStop = True
                                        .TabIndex = TabIndex
                                        TabIndex += 1
                                    End If

                                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                                    .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick

                                    ' PromptingValue "49" keeps normal casing, and when protected
                                    ' it stays enabled but read-only, so its text can still be
                                    ' selected. All other text boxes force upper case and are
                                    ' disabled when protected.
                                    If String.Format("{0}", dr("PromptingValue")) = "49" Then
                                        .CharacterCasing = CharacterCasing.Normal
                                        If dr("Protected") Then
                                            .Enabled = True
                                            .ReadOnly = True
                                        End If
                                    Else
                                        .CharacterCasing = CharacterCasing.Upper
                                        If dr("Protected") Then
                                            .Enabled = False
                                        End If
                                    End If

                                    AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                    AddHandler .Leave, AddressOf EventHandler_OnLeave
                                    AddHandler .Enter, AddressOf EventHandler_OnEnter
                                    AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                    AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                    AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown


                                End With
                                g_pnlMain.Controls.Add(txt)


                                If (i = 1 And Not g_bBlind) Or (i = 1 And g_bAuditComplete) Or (CType(dr("AuditField"), Boolean) And i = 2) _
                                Or (i = 2 And dr("sectionname").ToString.ToUpper = My.Resources.AuditSectionName) Then
                                    txt.Visible = True
                                    If dr("sectionname").ToString.ToUpper = My.Resources.AuditSectionName And Not CType(dr("AuditField"), Boolean) And i = 2 Then
                                        txt.Enabled = False
                                    Else
                                        txt.Enabled = True
                                    End If
                                Else
                                    txt.Visible = False
                                End If

                                If dr("invisible") Then
                                    txt.Visible = False
                                End If

                                ' Final override. Pass 1 is always disabled, and a protected field
                                ' is disabled unless its PromptingValue is "49". Example: pass 2
                                ' of a protected "49" field outside the audit section stays
                                ' enabled and read-only.
                                If i = 1 Or (CType(dr("Protected"), Boolean) And Not String.Format("{0}", dr("PromptingValue")) = "49") Then
                                    txt.Enabled = False
                                End If

                            End If


                    End Select
                Next


                ' Audit columns are built only for coded rows, and only here is c advanced. "X"
                ' rows therefore never take a main-panel row.
                If Not strPrompt = "X" Then
                    'creates the audit fields during display of audit cases
                    If dr("AuditField") Then
                        'checkbox
                        chk = New CheckBox()
                        ' A 15 px box with no text at 600, given its own tab slot. Visible or
                        ' protected state follows the row's flags and does not depend on
                        ' g_bAuditComplete.
                        With chk
                            .Text = String.Empty
                            .Name = String.Format("chk{0}", dr("naaccr_item_no"))
                            .Tag = dr("naaccr_item_no")
                            .Width = 15
                            .Top = c
                            .Left = srtCheck
                            .Font = objLabelFont
                            .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                            .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                            .AccessibleRole = AccessibleRole.CheckButton
                            .TabStop = True
                            .TabIndex = TabIndex
                            TabIndex += 1
                            AddHandler .CheckedChanged, AddressOf EventHandler_OnSelectedValueChanged
                            AddHandler .Enter, AddressOf EventHandler_OnEnter
                            AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                            AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                            AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown
                        End With
                        g_pnlMain.Controls.Add(chk)
                        If CType(dr("invisible"), Boolean) Then
                            chk.Visible = False
                        End If

                        If CType(dr("Protected"), Boolean) Then
                            chk.Enabled = False
                        End If


                    End If

                    'create audit comments textbox
                    If dr("AuditComments") Then
                        'textbox
                        txt = New TextBox
                        ' Free-text audit comment, capped at 255 characters, at 680. Unlike the
                        ' entry controls it does not force upper case.
                        With txt
                            .Name = String.Format("adt{0}", dr("naaccr_item_no"))
                            .Tag = dr("naaccr_item_no")
                            .MaxLength = 255
                            .Width = 150
                            .Top = c
                            .Left = strAdt
                            .Font = objLabelFont
                            .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                            .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                            .CharacterCasing = CharacterCasing.Normal

                            .TabStop = True
                            .TabIndex = TabIndex
                            TabIndex += 1
                            AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                            AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                            AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                            AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown
                        End With
                        g_pnlMain.Controls.Add(txt)
                        If CType(dr("invisible"), Boolean) Then
                            txt.Visible = False
                        End If

                        If CType(dr("Protected"), Boolean) Then
                            txt.Enabled = False
                        End If


                        ' The second comment box at 835 is created only when the audit is
                        ' complete. Otherwise that column is simply empty on the row.
                        If g_bAuditComplete Then
                            txt = New TextBox
                            With txt
                                .Name = String.Format("rec{0}", dr("naaccr_item_no"))
                                .Tag = dr("naaccr_item_no")
                                .MaxLength = 255
                                .Width = 150
                                .Top = c
                                .Left = strRec
                                .Font = objLabelFont
                                .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                                .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                                .CharacterCasing = CharacterCasing.Normal
                                .TabStop = True
                                .TabIndex = TabIndex
                                TabIndex += 1
                                AddHandler .TextChanged, AddressOf EventHandler_OnSelectedValueChanged
                                AddHandler .HelpRequested, AddressOf EventHandler_HelpRequested
                                AddHandler .KeyDown, AddressOf EventHandler_OnKeyDown
                                AddHandler .MouseDown, AddressOf EventHandler_OnMouseDown
                            End With
                            g_pnlMain.Controls.Add(txt)
                            If CType(dr("invisible"), Boolean) Then
                                txt.Visible = False
                            End If

                            If CType(dr("Protected"), Boolean) Then
                                txt.Enabled = False
                            End If

                            If Not g_bAuditComplete Then
                                txt.Visible = False
                            End If


                        End If

                    End If

                    'create classification column
                    If dr("AuditField") Then

                        ' Classification drop-down at 990. It is created for every audit field but
                        ' shown only once the audit is complete.
                        cbo = New RPCombobox.RPCombobox
                        With cbo
                            .DropDownStyle = ComboBoxStyle.DropDownList
                            .Name = String.Format("cls{0}", dr("naaccr_item_no"))
                            .Tag = dr("naaccr_item_no")

                            Try
                                'load items from the lookup table here
                                objLookups = objLookupHandler.GetAuditLookups("Classification", dbConnection.AbsPlus, True)
                                For Each dRow In objLookups.Rows
                                    objListItem = New ListItem
                                    objListItem.Text = CType(dRow(My.Resources.ColumnHeaderLabelField), String)
                                    objListItem.Value = CType(dRow(My.Resources.ColumnHeaderLabelField), String)
                                    .Items.Add(objListItem)
                                Next
                            Catch ex As Exception
                                ' A failed load shows an information message and logs. The row
                                ' continues with an empty or partly filled list.
                                MessageBox.Show(My.Resources.ClassificationErrorLoad, My.Resources.ErrorLoading, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                log.Write("AbstractPlus\Abstract.CreateAuditAbstractFields " & ControlChars.NewLine & My.Resources.ClassificationErrorLoad & ex.Message, True, False)
                            End Try


                            If .Items.Count > 0 Then .SelectedIndex = 0
                            .Sorted = False
                            .DropDownWidth = 450
                            .Width = 150
                            .Top = c
                            .Left = strCls
                            .Font = objLabelFont
                            .Anchor = AnchorStyles.Top Or AnchorStyles.Left

                            .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                            .AccessibleRole = AccessibleRole.ComboBox
                            .TabStop = True
                            .TabIndex = TabIndex
                            TabIndex += 1
                            .AutocompleteSource = AutoCompleteSource.ListItems
                            .AutocompleteMode = AutoCompleteMode.SuggestAppend
                            AddHandler cbo.SelectedValueChanged, AddressOf EventHandler_OnSelectedValueChanged
                            AddHandler cbo.GotFocus, AddressOf GotFocus
                            AddHandler cbo.LostFocus, AddressOf EventHandler_OnLeave
                            AddHandler cbo.Enter, AddressOf EventHandler_OnEnter
                            AddHandler cbo.HelpRequested, AddressOf EventHandler_HelpRequested
                            AddHandler cbo.KeyDown, AddressOf EventHandler_OnKeyDown
                            AddHandler cbo.MouseDown, AddressOf EventHandler_OnMouseDown
                            AddHandler cbo.KeyUp, AddressOf EventHandler_OnKeyUp

                        End With
                        g_pnlMain.Controls.Add(cbo)

                        If CType(dr("invisible"), Boolean) Then
                            cbo.Visible = False
                        End If

                        If CType(dr("Protected"), Boolean) Then
                            cbo.Enabled = False
                        End If


                        ' Hidden, not omitted, while the audit is open. The control exists either
                        ' way, so code that looks it up by name finds it in both states.
                        If Not g_bAuditComplete Then
                            cbo.Visible = False
                        End If
                    End If

                    'discrepancy
                    If dr("AuditDiscrepancy") Then


                        cbo = New RPCombobox.RPCombobox
                        With cbo
                            .DropDownStyle = ComboBoxStyle.DropDownList
                            .Name = String.Format("dis{0}", dr("naaccr_item_no"))
                            .Tag = dr("naaccr_item_no")


                            Try
                                'load items from the lookup table here
                                If IsDBNull(dr("AuditPromptValue")) Then
                                    objLookups = objLookupHandler.GetAuditLookups("Discrepancy", dbConnection.AbsPlus, True)
                                ElseIf dr("AuditPromptValue").ToString.Trim.Length > 0 Then
                                    objLookups = objLookupHandler.GetAuditLookups(CType(dr("AuditPromptValue"), String), dbConnection.AbsPlus, True)
                                Else
                                    objLookups = objLookupHandler.GetAuditLookups("Discrepancy", dbConnection.AbsPlus, True)
                                End If

                                For Each dRow In objLookups.Rows
                                    objListItem = New ListItem
                                    objListItem.Text = CType(dRow(My.Resources.ColumnHeaderLabelField), String)
                                    objListItem.Value = CType(dRow(My.Resources.ColumnHeaderLabelField), String)
                                    .Items.Add(objListItem)
                                Next
                            Catch ex As Exception
                                MessageBox.Show(String.Format("{0} {1}{2}{3}", My.Resources.MissingTable, dr("AuditPromptValue"), vbCrLf, My.Resources.MissingTable2), My.Resources.MissingTableTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                log.Write("AbstractPlus\Abstract.CreateAuditAbstractFields ", ex.Message, True)
                            End Try


                            If .Items.Count > 0 Then .SelectedIndex = 0
                            .Sorted = False
                            .DropDownWidth = 450
                            .Width = 150
                            .Top = c
                            .Left = strDis
                            .Font = objLabelFont
                            .Anchor = AnchorStyles.Top Or AnchorStyles.Left

                            .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                            .AccessibleRole = AccessibleRole.ComboBox
                            .TabStop = True
                            .TabIndex = TabIndex
                            TabIndex += 1
                            .AutocompleteSource = AutoCompleteSource.ListItems
                            .AutocompleteMode = AutoCompleteMode.SuggestAppend
                            AddHandler cbo.SelectedValueChanged, AddressOf EventHandler_OnSelectedValueChanged
                            AddHandler cbo.GotFocus, AddressOf GotFocus
                            AddHandler cbo.LostFocus, AddressOf EventHandler_OnLeave
                            AddHandler cbo.Enter, AddressOf EventHandler_OnEnter
                            AddHandler cbo.HelpRequested, AddressOf EventHandler_HelpRequested
                            AddHandler cbo.KeyDown, AddressOf EventHandler_OnKeyDown
                            AddHandler cbo.MouseDown, AddressOf EventHandler_OnMouseDown
                            AddHandler cbo.KeyUp, AddressOf EventHandler_OnKeyUp
                        End With
                        g_pnlMain.Controls.Add(cbo)

                        If CType(dr("invisible"), Boolean) Then
                            cbo.Visible = False
                        End If

                        If CType(dr("Protected"), Boolean) Then
                            cbo.Enabled = False
                        End If


                        If Not g_bAuditComplete Then
                            cbo.Visible = False
                        End If
                        'discrepancy type

                        cbo = New RPCombobox.RPCombobox
                        With cbo
                            .DropDownStyle = ComboBoxStyle.DropDownList
                            .Name = String.Format("typ{0}", dr("naaccr_item_no"))
                            .Tag = dr("naaccr_item_no")


                            Try
                                'load items from the lookup table here
                                objLookups = objLookupHandler.GetAuditLookups("Discrepancy_Type", dbConnection.AbsPlus, True)
                                For Each dRow In objLookups.Rows
                                    objListItem = New ListItem
                                    objListItem.Text = CType(dRow(My.Resources.ColumnHeaderLabelField), String)
                                    objListItem.Value = CType(dRow(My.Resources.ColumnHeaderLabelField), String)
                                    .Items.Add(objListItem)
                                Next
                            Catch ex As Exception
                                MessageBox.Show(My.Resources.DiscrepancyTypeErrorLoad, My.Resources.ErrorLoading, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                log.Write("AbstractPlus\Abstract.CreateAuditAbstractFields " & ControlChars.NewLine & My.Resources.DiscrepancyTypeErrorLoad & ex.Message, True, False)
                            End Try


                            If .Items.Count > 0 Then .SelectedIndex = 0
                            .Sorted = False
                            .DropDownWidth = 450
                            .Width = 150
                            .Top = c
                            .Left = strType
                            .Font = objLabelFont
                            .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                            .ContextMenuStrip = AbstractPlusMain.mnuTextRightClick
                            .AccessibleRole = AccessibleRole.ComboBox
                            .TabStop = True
                            .TabIndex = TabIndex
                            TabIndex += 1
                            .AutocompleteSource = AutoCompleteSource.ListItems
                            .AutocompleteMode = AutoCompleteMode.SuggestAppend

                            AddHandler cbo.SelectedValueChanged, AddressOf EventHandler_OnSelectedValueChanged
                            AddHandler cbo.GotFocus, AddressOf GotFocus
                            AddHandler cbo.LostFocus, AddressOf EventHandler_OnLeave
                            AddHandler cbo.Enter, AddressOf EventHandler_OnEnter
                            AddHandler cbo.HelpRequested, AddressOf EventHandler_HelpRequested
                            AddHandler cbo.KeyDown, AddressOf EventHandler_OnKeyDown
                            AddHandler cbo.MouseDown, AddressOf EventHandler_OnMouseDown
                            AddHandler cbo.KeyUp, AddressOf EventHandler_OnKeyUp
                        End With
                        g_pnlMain.Controls.Add(cbo)

                        If CType(dr("invisible"), Boolean) Then
                            cbo.Visible = False
                        End If

                        If CType(dr("Protected"), Boolean) Then
                            cbo.Enabled = False
                        End If


                        If Not g_bAuditComplete Then
                            cbo.Visible = False
                        End If
                    End If
                    ' Fixed 28 px per coded row. Example: one section with ten coded rows ends
                    ' with c = 5 + 25 + 10 × 28 = 310.
                    c = c + 28
                End If

            Next

            ' Scroll extents follow the final positions plus margins. With c = 310 the main panel
            ' scrolls to at least 435 px, and the alternate panel reserves intUserPosition plus
            ' 50.
            g_pnlMain.AutoScrollMinSize = New Point(0, c + 125)
            g_pnlMain.AutoScroll = True


            g_pnlAlternate.AutoScrollMinSize = New Point(0, intUserPosition + 50)
        Catch ex As Exception
            ' Any failure is logged and rethrown to the caller. Controls added before the failure
            ' stay in the hidden panels.
            log.Write("AbstractPlus\Abstract.CreateAuditAbstractFields", ex.Message, True)
            Throw ex
        End Try


    End Sub

End Module
