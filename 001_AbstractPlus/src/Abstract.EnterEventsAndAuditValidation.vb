' Handles what happens when a user enters an abstract field, and checks audit changes between
' original and current field values. EventHandler_OnEnter records the field's old value through
' TNM_Method, hides the shared PopUpMessage singleton, puts the caret at the end of text boxes and
' scrolls the hosting panel when the field nears the status strip. It then shows the field's
' description in the MDI status bar and, when enabled, a positioned prompt pop-up.
' ShowAuditCommentEnter does the same status and scroll work for comment text boxes and opens a
' fresh CommentPopUp held in g_MyComment. ValidateAuditAbstract and IsCSField share module state
' such as g_pnlMain, g_iStatus and objNAACCRLayout with the rest of the Abstract module.
Imports System.Data.Odbc
Imports AbstractPlus.EDITS50Wrapper
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Data.OleDb
Imports AbstractPlus.DAL
Imports Stimulsoft.Report
Imports AbstractPlus.TNM_Staging
Imports TNM9_Csharp_Staging
Imports AbstractPlus.EditHelper
Imports AbstractPlus.Entities

Partial Module Abstract

    '''<summary>
    ''' This method highlights the Control.Text,Control.Visibility,TextBox.Readonly when the Control.OnFocus	
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub EventHandler_OnEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim c As Control = Nothing
        Dim sNaaccrDescription As String
        Dim sMessageBox As String
        Dim sMsg As String
        Dim x As Integer
        Dim y As Integer
        ' Horizontal offset added to the prompt's x position: 50 by default, raised to 80 when the
        ' focused control is a Button.
        Dim intIncrementor As Integer = 50

        Try
            '-----------------------
            ' First pass on enter, 
            ' the previous 
            ' ctrl focused won't be
            ' found in the control
            ' array
            '-----------------------               
            g_Control = sender

            'Preserve old value to determine if audit or not
            TNM_Method.RecordOldValue(sender.tag)

            ' g_Control and the recorded old value are set before this check, so they stay current
            ' even while closing; returning here only skips the status text and pop-up work.
            If (g_bClosing = True) Then
                Return
            End If

            '-----------------------------
            ' Display the pop-up message
            '------------------------------
            g_MessagePopup = AbstractPlus.PopUpMessage.GetSingleton

            ' Any pop-up left from the previously focused field is hidden first, so a field with
            ' no prompt never shows a stale message.
            If (g_MessagePopup.Visible = True) Then
                g_MessagePopup.Hide()
            End If

            '-----------------------
            ' Only text boxes
            ' and combo boxes
            ' are treated,
            ' displaying information.
            '-----------------------

            With (sender)
                c = sender
                ' In audit mode only controls whose names start with "cbo" or "txt" go on. Both
                ' Substring calls always run because And does not short-circuit, so a name under
                ' three characters throws and goes to the Catch.
                If g_bAudit = True Then
                    If ((.name.ToString.Substring(0, 3) <> "cbo") And (.name.ToString.Substring(0, 3) <> "txt")) Then
                        Exit Sub
                    End If
                End If

                ' Fields on pnlAbstract scroll g_pnlMain; any other parent scrolls g_pnlAlternate.
                ' The selection and scroll rules are otherwise the same.
                If c.Parent.Name = "pnlAbstract" Then
                    If (.GetType.FullName = GetType(System.Windows.Forms.TextBox).FullName) Then
                        .SelectAll()
                        ' After SelectAll, SelectionLength equals the text length. Moving
                        ' SelectionStart there leaves the caret after the last character, so a
                        ' 4-character value gives a caret at position 4.
                        .SelectionStart = .SelectionLength
                    End If
                    ' The panel scrolls 50 pixels further down when the control sits within 300
                    ' pixels above the status strip's top. For example, with the strip at 700 and
                    ' the control at 450, 450 > 400, so the panel scrolls.
                    If (c.Top > AbstractPlusMDI.StatusStrip.Top - 300) Then
                        g_pnlMain.AutoScrollPosition = New System.Drawing.Point(g_pnlMain.HorizontalScroll.Value, g_pnlMain.VerticalScroll.Value + 50)
                    End If
                Else
                    If (.GetType.FullName = GetType(System.Windows.Forms.TextBox).FullName) Then
                        .SelectAll()
                        .SelectionStart = .SelectionLength
                    End If
                    If (c.Top > AbstractPlusMDI.StatusStrip.Top - 300) Then
                        g_pnlAlternate.AutoScrollPosition = New System.Drawing.Point(g_pnlAlternate.HorizontalScroll.Value, g_pnlAlternate.VerticalScroll.Value + 50)
                    End If
                End If

                ' The control name is passed through GetDigit to get the lookup key. An empty
                ' description falls back to the Ready resource text.
                sNaaccrDescription = GetNAACCRDescription(GetDigit(sender.name))

                If Not String.IsNullOrEmpty(sNaaccrDescription) Then
                    AbstractPlusMDI.tsStatus.Text = sNaaccrDescription
                Else
                    AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelReady
                End If

                ' No prompt is shown for the age field, matched by its description or by tag
                ' "230", when the AutoFillAge setting is 1 or 3.
                If ((objApp.AutoFillAge = 1 Or objApp.AutoFillAge = 3) And (sNaaccrDescription = "Age at Diagnosis" Or .tag = "230")) Then Return
                ' With CopyDx off, controls named "2350" and "2392" show no prompt. With it on,
                ' the same two names get the copy text added below.
                If (objApp.CopyDx = False And (.name = "2350" Or .name = "2392")) Then Return

                If g_bShowFieldMsg AndAlso Not c Is Nothing Then
                    If c.GetType.FullName = GetType(System.Windows.Forms.Button).FullName Then
                        intIncrementor = 80
                    End If
                    sMsg = GetPrompt(GetDigit(.name), False)

                    ' On the main panel the pop-up goes to Left + offset + 100, Top + Height +
                    ' 180. A text box at Left 200, Top 300, Height 20 gives (350, 500). On the
                    ' alternate side the splitter distance replaces the 100, and y adds 95.
                    If (c.Parent.Name = AbstractPlusMain.pnlAbstract.Name) Then
                        x = c.Left + intIncrementor + 100
                        y = c.Top + (c.Height) + 180
                    Else
                        x = c.Left + intIncrementor + AbstractPlusMain.SplitContainer1.SplitterDistance
                        y = c.Top + (c.Height) + 95
                    End If

                    ' Only a non-empty prompt that is not just a newline is shown.
                    If sMsg.Length > 0 And Not (sMsg = Nothing) And Not (sMsg = vbNewLine) Then
                        If (.name = "2350") Then _
                            sMsg = String.Format("{0}{1}", sMsg, My.Resources.CopyDxToCurr)

                        If (.name = "2392") Then _
                            sMsg = String.Format("{0}{1}", sMsg, My.Resources.CopyDxToFUP)

                        sMessageBox = sMsg
                        ' Marks that a field message has been loaded for other code that reads
                        ' g_bMSGLoaded.
                        g_bMSGLoaded = True

                        'Kill form if visible
                        If (g_MessagePopup.Visible = True) Then
                            g_MessagePopup.Hide()
                        End If


                        ' The singleton is fetched again after hiding and reused. The description
                        ' becomes the pop-up caption, and the MDI form is passed as owner.
                        g_MessagePopup = AbstractPlus.PopUpMessage.GetSingleton

                        ' TrimEnd with an empty char array strips trailing white space, so
                        ' trailing newlines from the prompt are not displayed.
                        g_MessagePopup.LoadMsg(sNaaccrDescription, sMessageBox.TrimEnd(New Char() {}), x, y, SystemColors.Info, SystemColors.Info, SystemColors.InfoText, "Information", AbstractPlusMDI, "AbstractPlusMDI")

                        'Set current control focus
                        sender.focus()
                    End If
                End If

            End With

        Catch ex As Exception
            ' Errors are logged under this method's path and then rethrown to the event's caller.
            Logger.Log.Write("AbstractPlus\Abstract.EventHandler_OnEnter", ex.Message(), True)
            Throw ex
        End Try
    End Sub


    '''<summary>
    ''' This method highlights a textbox containing a comment and pop-up a comment window
    ''' when the Control.OnFocus	
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub ShowAuditCommentEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objRichTextBox As TextBox = Nothing
        Dim x As Integer
        Dim y As Integer
        Dim sNaaccrDescription As String
        Dim sCommentEnter As String

        Try

            ' While bClick is set, entering a comment box does nothing.
            If bClick = True Then
                Return
            End If

            With (AbstractPlusMDI)

                ' The sender is cast to TextBox, so any other control type raises an
                ' InvalidCastException here, which is logged and rethrown.
                objRichTextBox = sender

                ' Same 300-pixel and 50-pixel scroll rule as on field entry, but always on
                ' g_pnlMain.
                If objRichTextBox.Top > .StatusStrip.Top - 300 Then
                    g_pnlMain.AutoScrollPosition = New System.Drawing.Point(g_pnlMain.HorizontalScroll.Value, g_pnlMain.VerticalScroll.Value + 50)
                End If

                ' Pending window messages, including the scroll just requested, are handled before
                ' the description and pop-up position are worked out.
                My.Application.DoEvents()

                ' Here the tag is used directly as the lookup key, unlike field entry, which
                ' derives it from the name.
                sNaaccrDescription = GetNAACCRDescription(sender.tag)

                If Not String.IsNullOrEmpty(sNaaccrDescription) Then
                    .tsStatus.Text = sNaaccrDescription
                Else
                    .tsStatus.Text = My.Resources.StatusLabelReady
                End If

                If objRichTextBox IsNot Nothing Then

                    ' x and y are set only for boxes on the main abstract panel; elsewhere they
                    ' stay 0. A box at Left 40, Top 300 gives (50, 465).
                    If objRichTextBox.Parent.Name = AbstractPlusMain.pnlAbstract.Name Then
                        x = objRichTextBox.Left + 10
                        y = objRichTextBox.Top + 165
                    End If

                    sCommentEnter = objRichTextBox.Text

                    ' Any visible comment window is closed and a new CommentPopUp is always
                    ' created, so at most one is open through g_MyComment.
                    If (g_MyComment IsNot Nothing AndAlso g_MyComment.Visible = True) Then
                        g_MyComment.Close()
                    End If

                    g_MyComment = New CommentPopUp()

                    With g_MyComment
                        .sField = sender.tag
                        ' sName gets only the three-character name prefix, such as "txt", and
                        ' sField gets the tag. The event args are passed on to LoadMsg.
                        .sName = sender.name.ToString.Substring(0, 3)
                        .LoadMsg(sCommentEnter.TrimEnd(New Char() {}), x, y, e)

                    End With
                End If

            End With

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.ShowAuditCommentEnter", ex.Message(), True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' For each row of objNAACCRLayout, looks up direct children of g_pnlMain by name. The bare
    ''' field number is the original value, "txt"/"cbo" plus the number is the current value, "chk"
    ''' plus the number is the change box, and "cls" plus the number is the class combo box. The
    ''' change box and class are then kept in step with whether the values differ.
    ''' </summary>
    Public Sub ValidateAuditAbstract()
        Dim uRow As DataRow
        Dim uCtrlOrig As Control
        Dim uCtrlCurr As Control
        Dim chkControl As CheckBox
        Dim pnl As Panel

        Try
            ' The audit status is re-read from the database for the selected abstract each time,
            ' and the stored g_iStatus is updated for other code.
            g_iStatus = objDBManager.GetAuditAbstractStatus(g_iSelectedAbstract)

            pnl = g_pnlMain
            ' Only Add and View modes compare values. Other modes just make the class follow the
            ' existing check box state.
            If (g_iStatus = StatusMode.AddMode) Or (g_iStatus = StatusMode.ViewMode) Then
                '-----------------------------
                ' Remove all check boxes if record has no changes
                '-----------------------------
                For Each uRow In objNAACCRLayout.Rows
                    ' Find with searchAllChildren False looks only at the panel's direct children,
                    ' so controls nested in child containers are not found.
                    If (pnl.Controls.Find(CStr(uRow.Item("FieldNumber")), False).Length > 0) Then
                        uCtrlOrig = pnl.Controls.Find(CStr(uRow.Item("FieldNumber")), False)(0)
                    Else
                        uCtrlOrig = Nothing
                    End If

                    ' A txt control wins over a cbo control when both exist for the same field
                    ' number.
                    If (pnl.Controls.Find(String.Format("txt{0}", uRow.Item("FieldNumber")), False).Length > 0) Then
                        uCtrlCurr = pnl.Controls.Find(String.Format("txt{0}", uRow.Item("FieldNumber")), False)(0)
                    ElseIf (pnl.Controls.Find(String.Format("cbo{0}", uRow.Item("FieldNumber")), False).Length > 0) Then
                        uCtrlCurr = pnl.Controls.Find(String.Format("cbo{0}", uRow.Item("FieldNumber")), False)(0)
                    Else
                        uCtrlCurr = Nothing
                    End If

                    If ((Not uCtrlOrig Is Nothing) And (Not uCtrlCurr Is Nothing)) Then

                        ' An empty current value skips the row, leaving its check box and class
                        ' untouched.
                        If String.IsNullOrEmpty(uCtrlCurr.Text) Then Continue For

                        ' Combo-box originals are compared on trimmed SelectedItem.Value,
                        ' case-sensitively. The current control is cast to RPCombobox too, so it
                        ' must be one.
                        If (uCtrlOrig.GetType.FullName = GetType(RPCombobox.RPCombobox).FullName) Then
                            If String.Compare(CType(uCtrlOrig, RPCombobox.RPCombobox).SelectedItem.Value.Trim(),
                                CType(uCtrlCurr, RPCombobox.RPCombobox).SelectedItem.Value.Trim(),
                            False) <> 0 Then
                                If (pnl.Controls.Find(String.Format("chk{0}", uRow.Item("FieldNumber")), False).Length > 0) Then
                                    chkControl = pnl.Controls.Find(String.Format("chk{0}", uRow.Item("FieldNumber")), False)(0)
                                    ' A changed value ticks the change box and fills a blank class
                                    ' with "Major". A class that is already set is kept.
                                    chkControl.CheckState = CheckState.Checked

                                    If (pnl.Controls.Find(String.Format("cls{0}", uRow.Item("FieldNumber")), False).Length > 0) Then
                                        uCtrlOrig = pnl.Controls.Find(String.Format("cls{0}", uRow.Item("FieldNumber")), False)(0)
                                    Else
                                        uCtrlOrig = Nothing
                                    End If
                                    If (uCtrlOrig IsNot Nothing) Then
                                        If String.IsNullOrEmpty(uCtrlOrig.Text.Trim()) Then
                                            CType(uCtrlOrig, RPCombobox.RPCombobox).SelectedItem.Value = "Major"
                                        End If
                                    End If
                                End If
                            Else
                                If (pnl.Controls.Find(String.Format("chk{0}", uRow.Item("FieldNumber")), False).Length > 0) Then
                                    chkControl = pnl.Controls.Find(String.Format("chk{0}", uRow.Item("FieldNumber")), False)(0)
                                    ' An unchanged value unticks the change box and clears any
                                    ' class already set.
                                    chkControl.CheckState = CheckState.Unchecked

                                    If (pnl.Controls.Find(String.Format("cls{0}", uRow.Item("FieldNumber")), False).Length > 0) Then
                                        uCtrlOrig = pnl.Controls.Find(String.Format("cls{0}", uRow.Item("FieldNumber")), False)(0)
                                    Else
                                        uCtrlOrig = Nothing
                                    End If
                                    If (uCtrlOrig IsNot Nothing) Then
                                        If Not String.IsNullOrEmpty(uCtrlOrig.Text.Trim()) Then
                                            CType(uCtrlOrig, RPCombobox.RPCombobox).SelectedItem.Value = String.Empty
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Plain controls are compared on Text, ignoring case, so "abc" against
                            ' "ABC" counts as unchanged.
                            If String.Compare(uCtrlOrig.Text, uCtrlCurr.Text, True) <> 0 Then
                                If (pnl.Controls.Find(String.Format("chk{0}", uRow.Item("FieldNumber")), False).Length > 0) Then
                                    chkControl = pnl.Controls.Find(String.Format("chk{0}", uRow.Item("FieldNumber")), False)(0)
                                    chkControl.CheckState = CheckState.Checked

                                    If (pnl.Controls.Find(String.Format("cls{0}", uRow.Item("FieldNumber")), False).Length > 0) Then
                                        uCtrlOrig = pnl.Controls.Find(String.Format("cls{0}", uRow.Item("FieldNumber")), False)(0)
                                    Else
                                        uCtrlOrig = Nothing
                                    End If

                                    If (uCtrlOrig IsNot Nothing) Then
                                        If String.IsNullOrEmpty(uCtrlOrig.Text.Trim()) Then
                                            CType(uCtrlOrig, RPCombobox.RPCombobox).SelectedItem.Value = "Major"
                                        End If
                                    End If
                                End If
                            Else
                                If (pnl.Controls.Find(String.Format("chk{0}", uRow.Item("FieldNumber")), False).Length > 0) Then
                                    chkControl = pnl.Controls.Find(String.Format("chk{0}", uRow.Item("FieldNumber")), False)(0)
                                    chkControl.CheckState = CheckState.Unchecked

                                    If (pnl.Controls.Find(String.Format("cls{0}", uRow.Item("FieldNumber")), False).Length > 0) Then
                                        uCtrlOrig = pnl.Controls.Find(String.Format("cls{0}", uRow.Item("FieldNumber")), False)(0)
                                    Else
                                        uCtrlOrig = Nothing
                                    End If

                                    If (uCtrlOrig IsNot Nothing) Then
                                        If Not String.IsNullOrEmpty(uCtrlOrig.Text.Trim()) Then
                                            CType(uCtrlOrig, RPCombobox.RPCombobox).SelectedItem.Value = String.Empty
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    End If
                Next
            Else
                ' No value comparison happens here. A ticked box with a blank class gets "Major",
                ' and an unticked box with a class gets it cleared.
                For Each uRow In objNAACCRLayout.Rows
                    If (pnl.Controls.Find(String.Format("chk{0}", uRow.Item("FieldNumber")), False).Length > 0) Then
                        chkControl = pnl.Controls.Find(String.Format("chk{0}", uRow.Item("FieldNumber")), False)(0)
                        If (pnl.Controls.Find(String.Format("cls{0}", uRow.Item("FieldNumber")), False).Length > 0) Then
                            uCtrlOrig = pnl.Controls.Find(String.Format("cls{0}", uRow.Item("FieldNumber")), False)(0)
                        Else
                            uCtrlOrig = Nothing
                        End If

                        If (uCtrlOrig IsNot Nothing) Then
                            If chkControl.CheckState = CheckState.Checked Then
                                If String.IsNullOrEmpty(uCtrlOrig.Text.Trim()) Then
                                    CType(uCtrlOrig, ComboBox).SelectedItem.Value = "Major"
                                End If
                            Else
                                If Not String.IsNullOrEmpty(uCtrlOrig.Text.Trim()) Then
                                    CType(uCtrlOrig, RPCombobox.RPCombobox).SelectedItem.Value = String.Empty
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            ' Clears the local reference to the panel.
            pnl = Nothing

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.ValidateAuditAbstract", ex.Message(), True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the item number is one of the 25 listed numbers, scanned in order.
    ''' Otherwise the loop ends and the function returns the default False, so 2851 gives True and
    ''' 2900 gives False.
    ''' </summary>
    Public Function IsCSField(naaccrItemNumber As Integer) As Boolean

        Try

            For Each itemID As Integer In New Integer() {2810, 2830, 2840, 2850, 2851, 2852, 2853, 2854, 2860,
                                                     2775, 2780, 2785, 2770, 2735, 2750, 2760, 2765, 2755,
                                                     2740, 2730, 2800, 2820, 2936, 2937, 2935}
                If itemID = naaccrItemNumber Then Return True
            Next

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.IsCSField", ex.Message(), True)
            Throw ex
        End Try

    End Function

End Module
