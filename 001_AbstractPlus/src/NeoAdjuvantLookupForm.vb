' Shows a modal lookup of neoadjuvant codes for one abstract field and writes the chosen code back
' to that field. The caller sets sFieldLabel, sFieldNumber and sTable, then calls
' LoadNeoadjLookupValues with "SiteSpecific". That method fills the title, headings, notes, grid
' and footnotes from objDBManager, stacks each control under the one before through a running top
' offset, and shows the form as a dialog over AbstractPlusMDI. A double-click or Enter in the grid
' runs ReturnSelection, which may prompt for a value inside a range, passes it to
' UpdateAbstractFieldData, sets bReturn and closes the form.
Imports System.Windows.Forms

Public Class NeoAdjuvantLookupForm

    ''' <summary>
    ''' Field label shown after the fixed caption in the window title.
    ''' </summary>
    Private _sFieldLabel As String
    ''' <summary>
    ''' Field number as text; it must be numeric because LoadNeoadjLookupValues passes it through
    ''' CInt, and ReturnSelection hands it to UpdateAbstractFieldData.
    ''' </summary>
    Private _sFieldNumber As String
    ''' <summary>
    ''' Key passed to every objDBManager query, so it selects the title, headings, notes, rows and
    ''' footnotes together.
    ''' </summary>
    Private _sTable As String
    ''' <summary>
    ''' Reset to False just before the dialog opens; ReturnSelection sets it to True only when it
    ''' writes a non-empty value.
    ''' </summary>
    Private _bReturn As Boolean

    Public Property bReturn() As Boolean
        Get
            Return _bReturn
        End Get
        Set(ByVal value As Boolean)
            _bReturn = value
        End Set
    End Property

    Public Property sFieldLabel() As String
        Get
            Return _sFieldLabel
        End Get
        Set(ByVal value As String)
            _sFieldLabel = value
        End Set
    End Property

    Public Property sFieldNumber() As String
        Get
            Return _sFieldNumber
        End Get
        Set(ByVal value As String)
            _sFieldNumber = value
        End Set
    End Property

    Public Property sTable() As String
        Get
            Return _sTable
        End Get
        Set(ByVal value As String)
            _sTable = value
        End Set
    End Property


    ''' <summary>
    ''' Builds and shows the dialog, blocking until it closes, and returns 0 in every case. Any
    ''' strFunction other than "SiteSpecific" (compared case-insensitively) does nothing, so the
    ''' form is never shown.
    ''' </summary>
    Public Function LoadNeoadjLookupValues(ByVal strFunction As String, Optional ByVal bModal As Boolean = False) As Integer

        'Function returns
        '0 - Code built and parameters and or Help loaded

        Dim iReturn As Integer = 0
        Dim i As Integer
        Dim iCnt As Integer
        Dim iColWidth As Integer
        Dim iLeftColWid As Integer
        Dim sLookupTitle As String = String.Empty
        Dim sInstructions As String = String.Empty
        Dim sQuestion As String = String.Empty
        Dim iTotalCombo As Integer = 0
        Dim sTempText As String = String.Empty
        Dim iHistCode As Integer = 25
        Dim arrHistCode() As String
        Dim sHistSel As String = String.Empty
        Dim iLineNumbers As Integer
        Dim iHeight As Integer
        Dim strZeroSpace As String = String.Empty


        'SiteSpecific Lookup
        If strFunction.ToUpper = "SiteSpecific".ToUpper Then
            Me.Text = String.Format("{0} - {1}", "Neoadjuvant Code Lookup", Me.sFieldLabel)
            ' Sizes the form to a fraction of the MDI width and docks it at the right edge; for an
            ' MDI width of 1326 the width is 600 and the left is 1326 - 600 - 10 = 716.
            Me.Width = AbstractPlusMDI.Width / 2.21
            Me.Left = AbstractPlusMDI.Width - Me.Width - 10
            Me.Top = 25
            Me.Height = AbstractPlusMDI.Height - 35

            ' CInt throws if sFieldNumber is empty or not numeric, so the caller must set it
            ' before this call.
            Call objNAACCRDict.GetFieldDescriptionByNAACCR_Item_no(CInt(Me.sFieldNumber), objNAACCRLayout)

            With Me.txtSchema
                .Text = objDBManager.GetNeoadjuvantTitle(Me._sTable)
                .Width = Me.Width - 150
            End With


            sTempText = String.Empty
            Dim dtTitles As DataTable
            dtTitles = objDBManager.GetNeoadjuvantHeadings(Me._sTable)
            If dtTitles.Rows.Count > 0 Then
                ' Joins the first column of each row, with DBNull treated as empty and a blank
                ' line after every entry.
                For i = 0 To dtTitles.Rows.Count - 1
                    sTempText = sTempText & IIf(IsDBNull(dtTitles.Rows(i)(0)), String.Empty, dtTitles.Rows(i)(0)) + vbCrLf + vbCrLf
                Next
                With Me.lblText
                    .Width = Me.Width - 100
                    .Text = sTempText


                    ' lblText is only a measuring surface: its width and text are set so the
                    ' window can report the wrapped line count, which then sizes the visible box.
                    Dim msgHandle As IntPtr = lblText.Handle
                    iLineNumbers = GlobalVariables.SendMessageINT(CType(msgHandle.ToInt32(), IntPtr), EM_GETLINECOUNT, 0, IntPtr.Zero)


                    With Me.txtMessage
                        .Top = iHistCode + 10
                        .Left = 20
                        .Width = Me.Width - 100
                        ' Height is 15 pixels per measured line plus 2; four lines give 62, so
                        ' with Top 35 the next control starts at 62 + 10 + 35 = 107.
                        .Height = (iLineNumbers * 15) + 2
                        .Text = sTempText.TrimEnd()
                        ' iHistCode carries the next free top position from each section to the
                        ' next, so the sections must be laid out in this order.
                        iHistCode = .Height + 10 + .Top
                        .Visible = True
                        .TabStop = False
                    End With
                End With
            End If

            sTempText = String.Empty

            dtTitles = objDBManager.GetNeoadjuvantNotes(Me._sTable)
            If dtTitles.Rows.Count > 0 Then
                For i = 0 To dtTitles.Rows.Count - 1
                    sTempText = sTempText & IIf(IsDBNull(dtTitles.Rows(i)(0)), String.Empty, dtTitles.Rows(i)(0)) + vbCrLf + vbCrLf
                Next
                ' Cleared so a failed count cannot reuse the headings' value.
                iLineNumbers = 0

                With Me.lblText
                    .Width = Me.Width - 100
                    .Text = sTempText


                    Dim msgHandle As IntPtr = lblText.Handle
                    iLineNumbers = GlobalVariables.SendMessageINT(CType(msgHandle.ToInt32(), IntPtr), EM_GETLINECOUNT, 0, IntPtr.Zero)


                    With Me.txtNotes
                        .Top = iHistCode
                        .Left = 20
                        .Width = Me.Width - 100
                        ' 14.6 per line gives a Double that is rounded into the Integer height;
                        ' three lines give 43.8, stored as 44.
                        .Height = 14.6 * iLineNumbers
                        .Text = sTempText.TrimEnd()
                        .Visible = True
                        iHistCode = .Height + 10 + .Top
                    End With
                End With
            End If

            Dim dt As DataTable
            dt = objDBManager.GetNeoadjuvantLookup(Me._sTable)
            ' When the lookup has no rows the grid is left as designed and iHistCode is not
            ' advanced, so the footnotes follow straight after the notes.
            If dt.Rows.Count > 0 Then


                With Me.tblNeoAdjLookup
                    .DataSource = dt
                    ' Selecting the first cell gives the grid a CurrentRow, so Enter works at once
                    ' without a click.
                    Dim cell As DataGridViewCell = .Item(0, 0)
                    .CurrentCell = cell
                    .AutoResizeColumn(0, DataGridViewAutoSizeColumnMode.DisplayedCells)
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                    .Top = iHistCode
                    .ReadOnly = True

                    ' The grid fills the MDI height left below the text sections, with at least
                    ' 450 pixels; for an MDI height of 900 and iHistCode 200 it gets 610, and for
                    ' iHistCode 500 it drops to the 450 floor.
                    If AbstractPlusMDI.Height - 90 - iHistCode > 450 Then
                        .Height = AbstractPlusMDI.Height - 90 - iHistCode
                    Else
                        .Height = 450
                    End If

                    .Width = Me.Width - 100
                    .TabIndex = 0
                    .StandardTab = True
                    .TabStop = True
                    iHistCode = .Height + 10 + Me.tblNeoAdjLookup.Top

                    ' Every column except index 1 gets a fixed 55 pixels, and column 1 gets the
                    ' rest of the grid width; with 3 columns and a grid width of 500, column 1 is
                    ' 380. With seven or more columns, column 1 keeps the preferred width of its
                    ' first cell.
                    For iCnt = 0 To .Columns.Count - 1
                        iColWidth = .Item(iCnt, 0).PreferredSize.Width

                        If iCnt <> 1 Then
                            iColWidth = 55
                        ElseIf iCnt = 1 And .Columns.Count = 2 Then
                            iColWidth = .Width - 60
                        ElseIf iCnt = 1 And .Columns.Count = 3 Then
                            iColWidth = .Width - 120
                        ElseIf iCnt = 1 And .Columns.Count = 4 Then
                            iColWidth = .Width - 180
                        ElseIf iCnt = 1 And .Columns.Count = 5 Then
                            iColWidth = .Width - 250
                        ElseIf iCnt = 1 And .Columns.Count = 6 Then
                            iColWidth = .Width - 310
                        End If
                        .Columns(iCnt).Width = iColWidth
                    Next
                End With
            End If

            'Load footnotes
            dt = objDBManager.GetNeoadjuvantFootnotes(Me._sTable)
            ' Footnotes are placed at the running offset, but wider and further left than the
            ' other text boxes.
            If dt.Rows.Count > 0 Then
                sTempText = String.Empty
                If dt.Rows.Count > 0 Then
                    For i = 0 To dt.Rows.Count - 1
                        sTempText = sTempText & IIf(IsDBNull(dt.Rows(i)(0)), String.Empty, dt.Rows(i)(0)) + vbCrLf + vbCrLf
                    Next
                    iLineNumbers = 0
                    With Me.lblText
                        .Width = Me.Width - 25
                        .Text = sTempText


                        Dim msgHandle As IntPtr = lblText.Handle
                        iLineNumbers = GlobalVariables.SendMessageINT(CType(msgHandle.ToInt32(), IntPtr), EM_GETLINECOUNT, 0, IntPtr.Zero)


                        With Me.txtFootNotes
                            .Top = iHistCode
                            .Left = 5
                            .Width = Me.Width - 25
                            .Height = 14.6 * iLineNumbers
                            .Text = sTempText.TrimEnd()
                            .Visible = True
                        End With
                    End With
                End If
            End If

            ' Sets the panel scroll position before the dialog appears; FormClosing later resets
            ' it to the origin.
            Me.CSPanel.AutoScrollPosition = New Point(1, 1)

            ' ShowDialog blocks here until ReturnSelection closes the form or the user closes it,
            ' so bReturn is final when this method returns.
            Me.bReturn = False
            Me.ShowDialog(AbstractPlusMDI)


        End If

        Return iReturn
    End Function

    ''' <summary>
    ''' Disposing on close means an instance is shown only once; callers need a new form for each
    ''' lookup. Focus then returns to AbstractPlusMain.
    ''' </summary>
    Private Sub NeoAdjLookup_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        MyBase.Dispose()
        AbstractPlusMain.Focus()
    End Sub

    Private Sub NeoAdjLookup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.CSPanel.AutoScrollPosition = New Point(0, 0)
    End Sub

    Private Sub NeoAdjLookup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets the MDI window as owner, so the dialog stays above it.
        Me.Owner = AbstractPlusMDI
        LoadLookupTable()
    End Sub

    Private Sub LoadLookupTable()


    End Sub

    ''' <summary>
    ''' PageDown or Down scrolls CSPanel 50 pixels down from its current scroll values, and PageUp
    ''' or Up scrolls 50 up. Home jumps to the top, and End sets the vertical position to the
    ''' panel's own height.
    ''' </summary>
    Private Sub txtNotes_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtNotes.PreviewKeyDown
        If e.KeyCode = Keys.Next Or e.KeyCode = Keys.Down Then
            CSPanel.AutoScrollPosition = New Point(CSPanel.HorizontalScroll.Value, CSPanel.VerticalScroll.Value + 50)
        ElseIf e.KeyCode = Keys.Prior Or e.KeyCode = Keys.Up Then
            CSPanel.AutoScrollPosition = New Point(CSPanel.HorizontalScroll.Value, CSPanel.VerticalScroll.Value - 50)
        ElseIf e.KeyCode = Keys.Home Or (CInt(e.Control) + e.KeyCode) = Keys.Home Then
            CSPanel.AutoScrollPosition = New Point(0, 0)
        ElseIf e.KeyCode = Keys.End Or (CInt(e.Control) + e.KeyCode) = Keys.End Then
            CSPanel.AutoScrollPosition = New Point(0, CSPanel.Height)
        End If
    End Sub


    Private Sub txtMessage_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMessage.GotFocus
        ' Puts the caret at the start with nothing selected, so the text is not highlighted when
        ' the box gains focus.
        Me.txtMessage.Select(0, 0)
    End Sub

    ''' <summary>
    ''' Same scrolling keys as the notes box, so paging works whichever text box has focus.
    ''' </summary>
    Private Sub txtMessage_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtMessage.PreviewKeyDown
        If e.KeyCode = Keys.Next Or e.KeyCode = Keys.Down Then
            CSPanel.AutoScrollPosition = New Point(CSPanel.HorizontalScroll.Value, CSPanel.VerticalScroll.Value + 50)
        ElseIf e.KeyCode = Keys.Prior Or e.KeyCode = Keys.Up Then
            CSPanel.AutoScrollPosition = New Point(CSPanel.HorizontalScroll.Value, CSPanel.VerticalScroll.Value - 50)
        ElseIf e.KeyCode = Keys.Home Or (CInt(e.Control) + e.KeyCode) = Keys.Home Then
            CSPanel.AutoScrollPosition = New Point(0, 0)
        ElseIf e.KeyCode = Keys.End Or (CInt(e.Control) + e.KeyCode) = Keys.End Then
            CSPanel.AutoScrollPosition = New Point(0, CSPanel.Height)
        End If
    End Sub


    ''' <summary>
    ''' Same scrolling keys as the notes box, applied while the footnotes have focus.
    ''' </summary>
    Private Sub txtFootNotes_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtFootNotes.PreviewKeyDown
        If e.KeyCode = Keys.Next Or e.KeyCode = Keys.Down Then
            CSPanel.AutoScrollPosition = New Point(CSPanel.HorizontalScroll.Value, CSPanel.VerticalScroll.Value + 50)
        ElseIf e.KeyCode = Keys.Prior Or e.KeyCode = Keys.Up Then
            CSPanel.AutoScrollPosition = New Point(CSPanel.HorizontalScroll.Value, CSPanel.VerticalScroll.Value - 50)
        ElseIf e.KeyCode = Keys.Home Or (CInt(e.Control) + e.KeyCode) = Keys.Home Then
            CSPanel.AutoScrollPosition = New Point(0, 0)
        ElseIf e.KeyCode = Keys.End Or (CInt(e.Control) + e.KeyCode) = Keys.End Then
            CSPanel.AutoScrollPosition = New Point(0, CSPanel.Height)
        End If
    End Sub

    Private Sub txtSchema_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSchema.GotFocus
        ' Collapses the selection at the start of the title, as for the message box.
        Me.txtSchema.Select(0, 0)
    End Sub

    Private Sub txtSchema_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtSchema.PreviewKeyDown
        If e.KeyCode = Keys.Next Or e.KeyCode = Keys.Down Then
            CSPanel.AutoScrollPosition = New Point(CSPanel.HorizontalScroll.Value, CSPanel.VerticalScroll.Value + 50)
        ElseIf e.KeyCode = Keys.Prior Or e.KeyCode = Keys.Up Then
            CSPanel.AutoScrollPosition = New Point(CSPanel.HorizontalScroll.Value, CSPanel.VerticalScroll.Value - 50)
        ElseIf e.KeyCode = Keys.Home Or (CInt(e.Control) + e.KeyCode) = Keys.Home Then
            CSPanel.AutoScrollPosition = New Point(0, 0)
        ElseIf e.KeyCode = Keys.End Or (CInt(e.Control) + e.KeyCode) = Keys.End Then
            CSPanel.AutoScrollPosition = New Point(0, CSPanel.Height)
        End If
    End Sub

    ''' <summary>
    ''' Same scrolling keys when the panel itself has focus.
    ''' </summary>
    Private Sub NeoAdjPanel_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles CSPanel.PreviewKeyDown
        If e.KeyCode = Keys.Next Or e.KeyCode = Keys.Down Then
            CSPanel.AutoScrollPosition = New Point(CSPanel.HorizontalScroll.Value, CSPanel.VerticalScroll.Value + 50)
        ElseIf e.KeyCode = Keys.Prior Or e.KeyCode = Keys.Up Then
            CSPanel.AutoScrollPosition = New Point(CSPanel.HorizontalScroll.Value, CSPanel.VerticalScroll.Value - 50)
        ElseIf e.KeyCode = Keys.Home Or (CInt(e.Control) + e.KeyCode) = Keys.Home Then
            CSPanel.AutoScrollPosition = New Point(0, 0)
        ElseIf e.KeyCode = Keys.End Or (CInt(e.Control) + e.KeyCode) = Keys.End Then
            CSPanel.AutoScrollPosition = New Point(0, CSPanel.Height)
        End If
    End Sub

    Private Sub tblNeoAdjLookup_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tblNeoAdjLookup.CellDoubleClick
        ' Works on the grid's current row, not on the cell that was double-clicked.
        Call ReturnSelection()
    End Sub

    Private Sub tblCSLookup_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tblNeoAdjLookup.KeyDown
        ' Enter is the keyboard route to the same selection path as a double-click.
        If e.KeyCode = Keys.Enter Then
            Call ReturnSelection()
        End If
    End Sub

    ''' <summary>
    ''' Reads the code from the first column of the current row, optionally asks for a value within
    ''' a range, writes it to the field and closes the form.
    ''' </summary>
    Private Sub ReturnSelection()
        Dim sCellValue As String
        Dim sDefValue As String = String.Empty

        If tblNeoAdjLookup.RowCount > 0 Then
            ' Concatenating String.Empty turns a Nothing cell value into an empty string before
            ' CStr.
            sCellValue = CStr(tblNeoAdjLookup.CurrentRow.Cells(0).Value & String.Empty)
        Else
            sCellValue = String.Empty
        End If

        ' A hyphen marks the code as a range; the user must enter a value that falls inside it and
        ' has the same length as the lower bound.
        If sCellValue.IndexOf("-") >= 0 Then
            Dim sAnswer As String = String.Format("{0} {1}", My.Resources.CSLookupMsg, sCellValue)
            Dim sValues = sCellValue.Split("-")

            ' Compares as strings, which matches numeric order only for equal-length codes; with
            ' "010-099", "050" is accepted but "50" fails the length check. Empty input or Cancel
            ' returns from the method without updating the field or closing the form.
            Do
                sCellValue = InputBox(sAnswer, My.Resources.CSLookupMsgTitle, sDefValue)
                ' After the first prompt, the input box shows the error text plus the required
                ' length as its default value on each retry.
                sDefValue = String.Format("{0} {1}", My.Resources.CSLookupMsgError, sValues(0).Length)
                If sCellValue.Length = 0 Then
                    Exit Sub
                End If
            Loop Until sCellValue >= sValues(0) And sCellValue <= sValues(1) And sCellValue.Trim.Length = sValues(0).Length
            Me.Owner = AbstractPlusMDI
        End If

        ' Both branches clear ShowComboDropDownOnFocus before passing the value and field number
        ' to UpdateAbstractFieldData. This runs even when the value is empty because the grid had
        ' no rows.
        If Me.sFieldNumber = "2879" Then
            ShowComboDropDownOnFocus = False
            Call UpdateAbstractFieldData(sCellValue, Me.sFieldNumber, True, False, "")
        Else
            ShowComboDropDownOnFocus = False
            Call UpdateAbstractFieldData(sCellValue, Me.sFieldNumber, True, False, "")
        End If

        ' bReturn tells the caller whether a non-empty value was written.
        If sCellValue <> String.Empty Then
            Me.bReturn = True
        Else
            Me.bReturn = False
        End If
        ' Closing raises FormClosing, then FormClosed, which disposes the form.
        Me.Close()
    End Sub


    Private Sub txtMessage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMessage.TextChanged

    End Sub
End Class
