' Builds, at run time, a stacked list of labels in pnlError that reports the current edit results:
' a header with the edit set name and error count, the missing critical fields, and for each
' failed edit its name, type, message, a description link and its fields. Each Populate method
' places its labels at the shared vertical position r and advances it, so r must be reset to 5 and
' the panel cleared before a rebuild, and the order of the calls fixes the top-to-bottom order.
' The Friend field sField, set before the form loads, narrows the list to edits that have a
' matching field; an empty value shows everything through btnShowAll_Click, the only place that
' sets bAll. Field labels call SetFocus to find and focus the matching control in the main or
' alternate panel, the description link calls ShowDescription to open the shared popup, and
' btnRefresh_Click saves, reruns the edits and reloads the panel.
Imports AbstractPlus.EDITS50Wrapper
Imports System.Text
Imports System.Text.RegularExpressions

Public Class DisplayEditErrors

#Region "Variables"
    ''' <summary>
    ''' Top in pixels for the next label. PopulateHeader, PopulateCriticalFields and PopulateMessage
    ''' each read it and add the row height plus a gap, so anything drawn after them lands below
    ''' their output.
    ''' </summary>
    Dim r As Integer        'This will be the vertical value
    ''' <summary>
    ''' True only while btnShowAll_Click runs. It switches the header title and lets
    ''' PopulateCriticalFields list every missing field without looking at sField.
    ''' </summary>
    Dim bAll As Boolean     'When sField = ''
    ''' <summary>
    ''' Matched as a case-insensitive substring of field names, so a short value can select several
    ''' fields.
    ''' </summary>
    Friend sField As String
    ''' <summary>
    ''' These font instances are shared by every label the form creates rather than made per label.
    ''' </summary>
    Private mFontTitle As New Font(My.Resources.FontName, 15, FontStyle.Bold, GraphicsUnit.Point)
    Private mFontBold As New Font(My.Resources.FontName, 10, FontStyle.Bold, GraphicsUnit.Point)
    Private mFontUnder As New Font(My.Resources.FontName, 10, FontStyle.Underline, GraphicsUnit.Point)
    Private mFontReg As New Font(My.Resources.FontName, 10, FontStyle.Regular, GraphicsUnit.Point)
    Private mFontBoldItalic As New Font(My.Resources.FontName, 10, FontStyle.Italic Or FontStyle.Bold, GraphicsUnit.Point)
#End Region

    Private Sub DisplayEditErrors_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Hands focus back to the main abstract form once this window is gone.
        AbstractPlusMain.Focus()
    End Sub

    Private Sub DisplayEditErrors_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    Private Sub DisplayEditErrors_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim l As Integer
        Dim j As Integer
        Dim h As List(Of EDITS50Wrapper.ErrorField)
        Dim iLast As Integer = -1

        Try
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            ' Load is also called again from btnRefresh_Click, so the old labels must be disposed
            ' and r reset or the new rows would stack below the old ones.
            DisposeChildControls(pnlError)

            'Starting position
            r = 5

            ' VB's = treats Nothing and "" as equal here, so either value takes the
            ' show-everything path.
            If sField = vbNullString Then
                'This will populate everything
                btnShowAll_Click(sender, e)
            Else
                ' Show All lets the user widen a filtered view; btnShowAll_Click disables it again
                ' once everything is on screen.
                btnShowAll.Enabled = True

                'Modification to open the edits associated to the selected field
                PopulateHeader()
                ' bAll is False on this path, so only missing critical fields whose names contain
                ' sField are listed.
                PopulateCriticalFields()

                For l = 0 To colErrors.Count - 1
                    'One edit 
                    h = colErrors(l).ErrorFields
                    'loop thru and get all Error fields

                    For j = 0 To h.Count - 1
                        ' FieldName is trimmed and both sides are upper-cased, so sField "date"
                        ' matches any field whose name contains "DATE".
                        If h(j).FieldName.Trim().ToUpper().IndexOf(sField.ToUpper()) >= 0 Then
                            'if the field is part of the edit display it
                            PopulateMessage(l, colErrors)
                            ' Exit For stops after the first matching field, so an edit with
                            ' several matching fields is drawn once. iLast records that at least
                            ' one edit was shown.
                            iLast = l
                            Exit For
                        End If
                    Next
                Next

                ' When no edit matched, a single no-errors line is drawn at r, below the header
                ' and any critical fields that matched.
                If iLast = -1 Then
                    Dim lblOpenError As New Label
                    lblOpenError.Text = My.Resources.DisplayEditErrorsNoErrors
                    ' Width is estimated at 10 pixels per character, the same rough sizing used by
                    ' the other labels.
                    lblOpenError.Width = lblOpenError.Text.Length * 10
                    lblOpenError.Height = 20
                    lblOpenError.Font = mFontBold
                    lblOpenError.Top = r
                    lblOpenError.Left = 5
                    pnlError.Controls.Add(lblOpenError)
                End If
            End If

            AbstractPlusMDI.Cursor = Cursors.Default
        Catch ex As Exception
            ' Each handler in this form logs the message under its own name and rethrows it to the
            ' caller.
            Logger.Log.Write("AbstractPlus\DisplayEditErrors.DisplayEditErrors_Load", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        AbstractPlusMDI.Cursor = Cursors.Default
        Me.Close()
    End Sub

    Private Sub MakeSelectable(ByVal sender As Object, ByVal e As System.EventArgs)
        ' sender is typed Object, so these property sets are late-bound. Hover turns the link red
        ' with a hand cursor and keeps the underline.
        sender.font = mFontUnder
        sender.forecolor = Color.Red
        sender.cursor = Cursors.Hand
    End Sub

    Private Sub MakeUnSelectable(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Restores the blue and arrow cursor, so a label returns to the look it was given when it
        ' was created.
        sender.font = mFontUnder
        sender.forecolor = Color.Blue
        sender.cursor = Cursors.Arrow
    End Sub

    Private Sub ShowDescription(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sHeader As String
        Dim sDescription As String
        Dim sEditTag As Object
        Dim objEdit As EDITS50Wrapper.Edit

        Try
            ' The Tag is built in PopulateMessage as "handle| index| name". For example, "7| 12|
            ' XYZ" splits into "7", " 12" and " XYZ", so element 2 carries a leading space and
            ' must be trimmed before the lookup.
            sEditTag = sender.tag.ToString.Split("|")
            ' The header uses the untrimmed name, so the space after the separator stays in the
            ' title.
            sHeader = My.Resources.DisplayEditErrorsEditDesc & sEditTag(2)
            objEdit = objEditHelper.CurrentEditset.Edits(sEditTag(2).ToString.Trim)
            sDescription = objEdit.Description
            ' Long descriptions are wrapped at about 80 characters per line on word boundaries
            ' before they are shown.
            sDescription = SplitOnWordBoundary(sDescription, 80)

            'Loading the help message from EDITS
            g_bMSGLoaded = True
            ' One popup instance is shared by the whole program. It is also hidden from
            ' pnlError_Click.
            g_EditPopup = PopUpMessage.GetSingleton()

            ' Hiding it first makes an already-open popup close before it is reloaded with the new
            ' text at the clicked label's position.
            If g_EditPopup.Visible = True Then
                g_EditPopup.Hide()
            End If

            g_EditPopup.LoadMsg(sHeader,
                                      sDescription.TrimEnd,
                                      sender.Left,
                                      sender.Top, SystemColors.Info, SystemColors.Info,
                                      SystemColors.InfoText, "Help", Me, "AbstractPlusMDI")
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\DisplayEditErrors.ShowDescription", ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Cuts str into fixed-length pieces joined by newlines. For example, "abcdefg" with chunkSize
    ''' 3 gives "abc", "def" and "g". Text no longer than chunkSize, including "", comes back
    ''' unchanged. chunkSize must be positive, since index advances by it.
    ''' </summary>
    Private Function Split(ByVal str As String, ByVal chunkSize As Integer) As String
        Dim index As Integer = 0
        Dim strings As New List(Of String)

        Try
            If str.Length <= chunkSize Then
                strings.Add(str)
            Else
                While index < str.Length
                    If index + chunkSize > str.Length Then
                        strings.Add(str.Substring(index))
                    Else
                        strings.Add(str.Substring(index, chunkSize))
                    End If
                    index += chunkSize
                End While
            End If
            Split = String.Join(vbNewLine, strings)

            Return Split
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\DisplayEditErrors.Split", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Greedy word wrap. Runs of whitespace, including existing line breaks, collapse to one space,
    ''' and each word is written with a trailing space. An empty or blank string returns "". A word
    ''' longer than chunkSize is never broken and sits on its own line.
    ''' </summary>
    Private Function SplitOnWordBoundary(ByVal str As String, ByVal chunkSize As Integer) As String
        Dim matches As MatchCollection
        Dim sPattern As String
        Dim strings As New List(Of String)
        Dim output As New StringBuilder

        Try
            sPattern = "\S+"             'matches non-whitespace

            matches = Regex.Matches(str, sPattern)
            For Each match As Match In matches
                ' Example with chunkSize 10 and the words alpha, beta, gamma: "alpha " fills 6;
                ' beta needs 4+6+1=11>10, so "alpha " is flushed; gamma needs 5+5+1=11, so "beta "
                ' is flushed, leaving "gamma " for the end. If the first word alone exceeds
                ' chunkSize, an empty first line is flushed.
                If match.Value.Length + output.Length + 1 > chunkSize Then   '+1 because we will add a space below
                    strings.Add(output.ToString())
                    ' Setting Length to 0 empties the builder so it can be reused for the next
                    ' line.
                    output.Length = 0             'Quick way to clear the StringBuilder
                End If
                output.Append(String.Format("{0} ", match.Value))
            Next

            ' The last line is only added when it holds text, so there is no trailing empty line.
            If output.Length > 0 Then
                strings.Add(output.ToString())
            End If

            Return String.Join(vbNewLine, strings)  'Simply joins all the strings in the list putting newlines between each string
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\DisplayEditErrors.SplitOnWordBoundary", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Click handler for the field labels. It takes the text before any "=" as the field name, maps
    ''' it through General.GetNAACCRNumber to a control name, and focuses the first match, opening
    ''' its section panel if that panel is collapsed.
    ''' </summary>
    Private Sub SetFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objPanel As Panel
        Dim objCtrCurrent As Control = Nothing

        Try
            'Trim the number from the selected field
            Dim field() As String = sender.text.ToString().Split("=")
            Dim fieldName As String = field(0)

            ' The search order decides which control wins when a name exists in both panels.
            ' Normally the main panel is searched first, including nested controls. In audit mode
            ' only direct children are searched: txt in the alternate panel, then txt in the main
            ' panel, then cbo in the main panel.
            If Not g_bAudit Then
                'Search for the Control before place the curso for the edit fields
                If g_pnlMain.Controls.Find(General.GetNAACCRNumber(fieldName), True).Length > 0 Then    'look in the main panel
                    objCtrCurrent = g_pnlMain.Controls.Find(General.GetNAACCRNumber(fieldName), True)(0)
                ElseIf g_pnlAlternate.Controls.Find(General.GetNAACCRNumber(fieldName), True).Length > 0 Then 'look in the Alternate panel
                    objCtrCurrent = g_pnlAlternate.Controls.Find(General.GetNAACCRNumber(fieldName), True)(0)
                End If
            Else
                If g_pnlAlternate.Controls.Find("txt" & General.GetNAACCRNumber(fieldName), False).Length > 0 Then
                    objCtrCurrent = g_pnlAlternate.Controls.Find("txt" & General.GetNAACCRNumber(fieldName), False)(0)
                ElseIf g_pnlMain.Controls.Find("txt" & General.GetNAACCRNumber(fieldName), False).Length > 0 Then
                    objCtrCurrent = g_pnlMain.Controls.Find("txt" & General.GetNAACCRNumber(fieldName), False)(0)
                ElseIf g_pnlMain.Controls.Find("cbo" & General.GetNAACCRNumber(fieldName), False).Length > 0 Then
                    objCtrCurrent = g_pnlMain.Controls.Find("cbo" & General.GetNAACCRNumber(fieldName), False)(0)
                End If
            End If

            If Not objCtrCurrent Is Nothing Then
                objCtrCurrent.Focus()
                ' The parent of the found control must be a Panel for this assignment to succeed.
                objPanel = objCtrCurrent.Parent

                ' A section panel's Tag holds its expanded height as an integer string. A Tag that
                ' is not numeric makes Integer.Parse throw, and the exception is logged and
                ' rethrown.
                If Not objPanel.Tag = Nothing Then
                    Dim height As Integer = Integer.Parse(objPanel.Tag.ToString)
                    If objPanel.Controls.Count > 1 Then
                        ' A height below 31 is taken as collapsed. Restoring the stored height and
                        ' prefixing the header control's text with "- " shows the section as open.
                        If objPanel.Height < 31 Then
                            objPanel.Height = height
                            objPanel.Controls(0).Text = "- " & objPanel.Name
                        End If
                    Else
                        ' Substring(2) drops the first two characters of the clicked label's text
                        ' before showing it.
                        MessageBox.Show("Section Header doesn't have any item" & vbCrLf & vbCrLf & sender.text.substring(2).trim, "Section Header", MessageBoxButtons.OK)
                    End If
                    ' Called after every tagged section is handled, so controls below a panel
                    ' whose height changed are moved to fit.
                    TNM9_Method.RepositionControls(objPanel, "")
                End If
            Else
                ' Shown when neither panel holds a control with the derived name.
                MessageBox.Show(fieldName & " field not found in Abstract Display")
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\DisplayEditErrors.SetFocus", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Draws one edit block at r. The rows are: the edit-name caption and the name; the type and
    ''' the message; the description link; then the fields caption with each error field on its own
    ''' row to its right. r grows by 60, plus 20 per field, plus a 25 gap, so a 3-field edit takes
    ''' 145 pixels.
    ''' </summary>
    Private Sub PopulateMessage(ByVal iCount As Integer, ByVal colErr As List(Of EditError))
        Dim z As Integer
        Dim objErrorFields As List(Of ErrorField)
        Dim Start As Integer
        Dim lbl As Label

        Try


            lbl = New System.Windows.Forms.Label
            lbl.Text = My.Resources.DisplayEditErrorsEditName
            ' Widths come from character count times a fixed factor, so long text is estimated
            ' rather than measured.
            lbl.Width = (lbl.Text.Length * 8)
            lbl.Height = 20
            lbl.Font = mFontBold
            lbl.Top = r
            lbl.Left = 5


            Start = lbl.Width
            pnlError.Controls.Add(lbl)

            lbl = New System.Windows.Forms.Label
            lbl.Text = colErr(iCount).EditName.ToString.Trim
            lbl.Width = (lbl.Text.Length * 20)
            lbl.Height = 20
            lbl.Font = mFontBold
            lbl.Top = r
            ' Start holds the caption's width, so the value begins 10 pixels past it.
            lbl.Left = Start + 10
            r = r + 20
            Start = lbl.Width
            pnlError.Controls.Add(lbl)

            lbl = New System.Windows.Forms.Label
            ' The trimmed MsgType is compared with the trimmed resource strings, but the untrimmed
            ' resource text is displayed. A type matching none of the three leaves the label empty
            ' with width 0.
            Select Case colErr(iCount).MsgType.ToString().Trim()
                Case My.Resources.DisplayEditErrorsEditError.Trim
                    lbl.Text = My.Resources.DisplayEditErrorsEditError
                Case My.Resources.DisplayEditErrorsEditWarning.Trim
                    lbl.Text = My.Resources.DisplayEditErrorsEditWarning
                Case My.Resources.DisplayEditErrorsEditMessage.Trim
                    lbl.Text = My.Resources.DisplayEditErrorsEditMessage
            End Select
            lbl.Width = (lbl.Text.Length * 8)
            lbl.Height = 20
            lbl.Font = mFontReg
            lbl.Top = r
            lbl.Left = 5


            Start = lbl.Width
            pnlError.Controls.Add(lbl)

            lbl = New System.Windows.Forms.Label

            lbl.Text = colErr(iCount).Message.ToString.Trim
            ' The Double is rounded on assignment to Integer with banker's rounding: 7 characters
            ' give 66.5, which becomes 66.
            lbl.Width = (lbl.Text.Length * 9.5)
            lbl.Height = 20
            lbl.Font = mFontReg
            lbl.Top = r
            lbl.Left = Start + 10
            r = r + 20
            pnlError.Controls.Add(lbl)

            'Get index of edit in the edit set
            Dim iEditIdx As Integer = objEditHelper.GetEditIndex(colErr(iCount).EditName)

            lbl = New System.Windows.Forms.Label
            lbl.Text = My.Resources.DisplayEditErrorsEditDescLabel
            ' The "| " separators are why ShowDescription trims the parts it reads back from this
            ' Tag.
            lbl.Tag = String.Format("{0}| {1}| {2}", objEditHelper.CurrentEditset.Handle, iEditIdx.ToString.Trim, colErr(iCount).EditName.ToString.Trim)
            lbl.Width = lbl.Text.Length * 7.5
            lbl.Height = 20
            lbl.Font = mFontUnder
            lbl.ForeColor = Color.Blue
            lbl.Cursor = Cursors.Hand

            lbl.Top = r
            lbl.Left = 5
            r = r + 20

            ' The link gets only a click handler, so it keeps its blue look on hover, unlike the
            ' field labels.
            AddHandler lbl.MouseClick, AddressOf ShowDescription

            pnlError.Controls.Add(lbl)

            'Fields Happened --------------------------------------------------
            lbl = New System.Windows.Forms.Label
            ' A new Label's Text is empty, so this is just the resource caption.
            lbl.Text = lbl.Text & My.Resources.DisplayEditErrorsEditFields
            lbl.Width = lbl.Text.Length * 7.5
            lbl.Height = 20
            lbl.Font = mFontReg

            lbl.Top = r
            lbl.Left = 5


            Start = lbl.Width
            ' r is not advanced here, so the first field label sits on the same row as this
            ' caption.
            pnlError.Controls.Add(lbl)


            'Fields Happened ------------------------------------------------
            'Each error field is clickable, so an event is added for it

            objErrorFields = colErr.Item(iCount).ErrorFields

            'Loop for each field in ErrorFields objct
            For z = 1 To objErrorFields.Count
                lbl = New System.Windows.Forms.Label

                'Defect #840 - Remove ECMS item
                If objErrorFields(z - 1).FieldName = "RX Summ--Hormone" Or _
                                     objErrorFields(z - 1).FieldName = "Sex" Then
                    'do nothing
                End If

                ' The label shows the field name as-is; SetFocus later reads this text to find the
                ' control.
                lbl.Text = objErrorFields(z - 1).FieldName
                lbl.Width = lbl.Text.Length * 20
                lbl.Height = 20
                lbl.Font = mFontUnder
                lbl.ForeColor = Color.Blue

                lbl.Top = r
                ' Field names are indented 15 pixels past the caption's width so they line up in a
                ' column.
                lbl.Left = Start + 15
                r = r + 20
                ' Hover, leave and click give each field the same link behaviour used for the
                ' critical fields.
                AddHandler lbl.MouseHover, AddressOf MakeSelectable
                AddHandler lbl.MouseLeave, AddressOf MakeUnSelectable
                AddHandler lbl.MouseClick, AddressOf SetFocus


                pnlError.Controls.Add(lbl)
            Next

            ' A 25-pixel gap separates this edit from the next block.
            r = r + 25
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\DisplayEditErrors.PopulateMessage", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' g_sMissingCritical is read from index 1 up to its upper bound, so slot 0 is never listed.
    ''' </summary>
    Private Sub PopulateCriticalFields()
        Dim i As Integer
        Dim lbl As Label

        Try
            'Populate Critical Fields ----------------------------------------
            If UBound(g_sMissingCritical) = 0 And bAll Then
                lbl = New Label
                lbl.Text = My.Resources.DisplayEditErrorsEditCritical
                lbl.Width = lbl.Text.Length * 10
                lbl.Height = 20
                lbl.Font = mFontBoldItalic
                lbl.ForeColor = Color.Black

                lbl.Top = r
                lbl.Left = 5
                r = r + 25
                pnlError.Controls.Add(lbl)
            End If

            'Listing the rest of the Critical Fields
            For i = 1 To UBound(g_sMissingCritical)
                ' OrElse skips sField entirely when bAll is True. This matters because show-all
                ' mode is also entered when sField is Nothing, and calling ToUpper on it would
                ' throw.
                If bAll OrElse g_sMissingCritical(i).Trim.ToUpper.IndexOf(sField.ToUpper) >= 0 Then
                    Dim Start As Integer
                    lbl = New Label
                    lbl.Text = My.Resources.DisplayEditErrorsEditCriticalMissing
                    lbl.Width = lbl.Text.Length * 10
                    lbl.Height = 20
                    lbl.Font = mFontBoldItalic
                    lbl.ForeColor = Color.Black

                    lbl.Top = r
                    lbl.Left = 5


                    Start = lbl.Width
                    pnlError.Controls.Add(lbl)

                    lbl = New Label
                    lbl.Text = g_sMissingCritical(i).Trim
                    ' The extra 10 pixels keep short names from being clipped.
                    lbl.Width = lbl.Text.Length * 10 + 10
                    lbl.Height = 20
                    lbl.Font = mFontUnder
                    lbl.ForeColor = Color.Blue

                    lbl.Top = r
                    lbl.Left = Start + 5
                    r = r + 20
                    AddHandler lbl.MouseHover, AddressOf MakeSelectable
                    AddHandler lbl.MouseLeave, AddressOf MakeUnSelectable
                    AddHandler lbl.MouseClick, AddressOf SetFocus

                    pnlError.Controls.Add(lbl)
                End If

            Next

            ' The 25-pixel gap is added even when no critical field was listed.
            r = r + 25
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\DisplayEditErrors.PopulateCriticalFields", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The title depends on bAll: the general heading in show-all mode, otherwise a heading built
    ''' around sField. The block ends 170 pixels lower, so starting from r = 5 the following content
    ''' begins at 175.
    ''' </summary>
    Private Sub PopulateHeader()
        Dim lbl As Label
        Dim iLabelWidth As Integer

        lbl = New System.Windows.Forms.Label
        With lbl
            If bAll = True Then
                .Text = My.Resources.DisplayEditErrorsEditHeader
            Else
                .Text = My.Resources.DisplayEditErrorsEditField & sField & My.Resources.DisplayEditErrorsEditField2
            End If
            .Width = (.Text.Length * 10)
            .Height = 25
            .Font = mFontTitle
            .ForeColor = Color.MediumBlue

            .Top = r
            .Left = 5


        End With
        pnlError.Controls.Add(lbl)
        r = r + 40


        'Top Description verbiage
        lbl = New System.Windows.Forms.Label
        lbl.Text = My.Resources.DisplayEditErrorsEditFieldHeaderMsg
        ' The description block uses the form width minus 50 and a fixed height of 70, so its text
        ' can wrap.
        lbl.Width = Me.Width - 50
        lbl.Height = 70
        lbl.Font = mFontReg
        lbl.ForeColor = Color.MediumBlue

        lbl.Top = r
        lbl.Left = 5
        r = r + 80
        pnlError.Controls.Add(lbl)

        lbl = New System.Windows.Forms.Label
        lbl.Text = My.Resources.DisplayEditErrorsEditSetName
        lbl.Width = (lbl.Text.Length * 10)
        lbl.Height = 20
        lbl.Font = mFontBold
        lbl.ForeColor = Color.Black

        lbl.Top = r
        lbl.Left = 5


        iLabelWidth = lbl.Width
        pnlError.Controls.Add(lbl)


        lbl = New System.Windows.Forms.Label
        lbl.Text = objEditHelper.CurrentEditset.Name

        lbl.Width = lbl.Text.Length * 10
        lbl.Height = 20
        lbl.Font = mFontBold
        lbl.ForeColor = Color.Black

        lbl.Top = r
        lbl.Left = iLabelWidth + 10
        r = r + 25
        pnlError.Controls.Add(lbl)
        lbl = New System.Windows.Forms.Label
        lbl.Text = My.Resources.DisplayEditErrorsEditTotal
        lbl.Width = lbl.Text.Length * 10
        lbl.Height = 20
        lbl.Font = mFontBold
        lbl.ForeColor = Color.Firebrick

        lbl.Top = r
        lbl.Left = 5


        iLabelWidth = lbl.Width
        pnlError.Controls.Add(lbl)

        lbl = New System.Windows.Forms.Label
        ' The count produced by Abstract.RunEdit in btnRefresh_Click is implicitly converted to
        ' text.
        lbl.Text = g_iEDITSErrorCount
        lbl.Width = lbl.Text.Length * 10 + 10
        lbl.Height = 20
        lbl.Font = mFontBold
        lbl.ForeColor = Color.Firebrick

        lbl.Top = r
        lbl.Left = iLabelWidth + 10
        r = r + 25
        pnlError.Controls.Add(lbl)

    End Sub

    Private Sub btnShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowAll.Click
        Dim i As Integer
        ' Load calls this directly when sField is empty, so it must do its own reset: r back to 5
        ' and the panel cleared.
        bAll = True

        r = 5
        DisposeChildControls(pnlError)

        PopulateHeader()
        PopulateCriticalFields()

        For i = 1 To colErrors.Count

            ' Only "E" and "W" edits are listed. "M" and any other code add nothing to the panel.
            ' The engine reports the type by name (Error, Warning, Message): its first letter.
            Select Case Strings.Left(colErrors(i - 1).MsgType.ToString().Trim(), 1)
                Case "E"
                    PopulateMessage(i - 1, colErrors)
                Case "W"
                    PopulateMessage(i - 1, colErrors)
                Case "M"
                    'Bug 12280
            End Select
        Next
        ' bAll goes back to False so later filtered loads list only matching critical fields. The
        ' button is disabled because nothing more can be shown.
        bAll = False
        btnShowAll.Enabled = False
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelEDITS
        ' Pending changes are saved before the edits run, so the results reflect what is stored.
        If g_bAbstractChanged = True Or g_IsChanged = True Then
            Abstract.SaveAbstracts(True)
        End If

        If g_iSelectedAbstract > 0 Then
            ' The edits are rerun only when an abstract is selected. The returned count feeds the
            ' total that PopulateHeader shows.
            g_iEDITSErrorCount = Abstract.RunEdit(True)
        End If

        Abstract.UpdateDisplay()
        AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelEDITSDone
        Me.Cursor = Cursors.Default
        ' Reloading keeps the current sField, so a filtered view stays filtered after a refresh.
        DisplayEditErrors_Load(sender, e)
        AbstractPlusMDI.Cursor = Cursors.Default
    End Sub

    Private Sub btnHelpML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens help topic "109" from the shared help provider's file.
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "109")
    End Sub

    ''' <summary>
    ''' Решение за Бъг 15095
    ''' </summary>
    Private Sub pnlError_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pnlError.Click
        ' A click on empty panel space closes the description popup opened by ShowDescription.
        g_EditPopup.Hide()
    End Sub

    ''' <summary>
    ''' Решение за Бъг 15095
    ''' </summary>
    Private Sub pnlError_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlError.Paint

    End Sub


End Class
