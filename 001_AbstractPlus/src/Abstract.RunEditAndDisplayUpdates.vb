' Builds one fixed-width record from the current abstract's field rows, runs the configured edit
' set over it, and turns the error total into a completion status that is saved and shown. RunEdit
' fills the record from objAuditbuffer in audit mode or from objbuffer otherwise, then calls
' objEditHelper.RunEditsBatch and adds the resulting errors to any missing critical fields. It
' then re-reads the stored status, moves it between the complete and incomplete states, and writes
' the date case completed (item 2090) through UpdateAbstractFieldData. UpdateDisplay redraws the
' title, error count and status labels from the shared globals g_iEDITSErrorCount, g_iStatus and
' g_iSelectedAbstract. UpdateAbstractFieldData finds a field's control on screen by its NAACCR
' number, or writes the buffer row when no control exists.
Option Explicit On
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Text
Imports AbstractPlus.InterOp
Imports AbstractPlus.Common
Imports AbstractPlus.Utility

Partial Module Abstract

#Region " Public Methods "

    ''' <summary>
    ''' Runs the edit process.
    ''' </summary>
    Public Function RunEdit(Optional bRefreshMain As Boolean = True) As Integer
        'Pad with spaces
        Dim strBlanks As String = ""
        ' The record starts as 30000 spaces, so any position no field row writes stays blank; a
        ' row whose FieldStart plus length runs past this size makes CopyTo throw.
        Dim chaBuffer As Char() = strBlanks.PadLeft(30000)
        Dim strField As String
        Dim strAbstractField As String = String.Empty
        Dim dr As DataRow
        Dim strFullEditBuffer As String
        Dim iErrorCount As Integer
        Dim dtDateCaseCompleted As String = ""
        Dim strDateCaseCompleted As String = String.Empty
        Dim bNewComplete As Boolean
        Dim strField2 As String = String.Empty
        Dim bSupressInit As Boolean
        Dim strOldStatus As String = String.Empty

        Try
            ' The count is reset here because UpdateDisplay and the date logic below read this
            ' global, not the function result.
            g_iEDITSErrorCount = 0

            'Put wait cursor on screen.
            With AbstractPlusMDI
                .Cursor = Cursors.WaitCursor
                strOldStatus = .tsStatus.Text
                .tsStatus.Text = My.Resources.StatusLabelRunningEdits 'Running Edits
                ' DoEvents lets the wait cursor and the status text paint before the long edit run
                ' blocks the UI thread.
                My.Application.DoEvents()
            End With

            'Build full edit buffer

            If g_bAudit Then
                'First build audit comment lines to be added to the NAACCR buffer
                General.CheckCriticalFields(objAuditbuffer)
                ' Audit rows are padded to FieldLength according to FieldJustify; a row with a
                ' DBNull FieldJustify, or an unknown code, is copied as it stands.
                For Each dr In objAuditbuffer.Rows
                    'Check for format.
                    strAbstractField = CStr(dr("FieldValue"))
                    If Not IsDBNull(dr("FieldJustify")) Then
                        If dr("FieldJustify") = "R" Then
                            ' "R" right-justifies with blanks, since PadRight on the empty
                            ' strBlanks yields only spaces: FieldLength 5 and value "42" give "
                            ' 42"; if the trimmed value is longer than FieldLength, the negative
                            ' width makes PadRight throw.
                            strAbstractField = String.Format("{0}{1}", strBlanks.PadRight(CInt(dr("FieldLength") - strAbstractField.Trim.Length)), strAbstractField.Trim)
                        ElseIf dr("FieldJustify") = "Y" Then
                            If strAbstractField.Trim.Length > 0 Then
                                ' "Y" zero-fills on the left, so FieldLength 5 and "42" give
                                ' "00042"; blank values are left alone so an empty field stays
                                ' blank instead of becoming all zeros.
                                strAbstractField = _
                                    String.Format("{0}{1}", StrDup(CInt(dr("FieldLength") - strAbstractField.Trim.Length), "0"), _
                                    strAbstractField.Trim)
                            End If
                        ElseIf dr("FieldJustify") = "B" Then
                            If strAbstractField.Trim.Length > 0 Then
                                ' In audit mode "B" right-justifies non-blank values with spaces,
                                ' just like "R", but leaves blank values untouched.
                                strAbstractField = _
                                    StrDup(CInt(dr("FieldLength") - strAbstractField.Trim.Length), " ") & strAbstractField.Trim
                            End If
                        End If
                    End If

                    'Move field to the edit buffer.
                    If Not String.IsNullOrEmpty(strAbstractField) Then
                        ' FieldStart is 1-based, so a field starting at 10 lands at array index 9;
                        ' empty values are skipped and keep the pre-filled spaces.
                        strAbstractField.CopyTo(0, chaBuffer, CInt(dr("FieldStart") - 1), strAbstractField.Length)
                    End If
                Next
            Else
                ' Check for critical fields.
                General.CheckCriticalFields(objbuffer)
                ' The non-audit pass applies the same "R" and "Y" padding, but leaves "B" values
                ' unpadded and turns null characters into spaces before copying.
                For Each dr In objbuffer.Rows
                    Dim iFld As Integer = CInt(dr("FieldNumber"))

                    'Check for format.
                    strAbstractField = CStr(dr("FieldValue"))
                    strField2 = CStr(dr("FieldName"))
                    ' Debug.WriteLine only runs in builds where DEBUG is defined, so this trace of
                    ' every item costs nothing in release.
                    System.Diagnostics.Debug.WriteLine("NAACCR Item: " & CStr(iFld) & " Field Name: " & strField2 & " Field value: " & strAbstractField)
                    If Not IsDBNull(dr("FieldJustify")) Then
                        If dr("FieldJustify") = "R" Then
                            strAbstractField = String.Format("{0}{1}", strBlanks.PadRight(CInt(dr("FieldLength") - strAbstractField.Trim.Length)), strAbstractField.Trim)
                        ElseIf dr("FieldJustify") = "Y" Then
                            If strAbstractField.Trim.Length > 0 Then
                                strAbstractField = _
                                    String.Format("{0}{1}", StrDup(CInt(dr("FieldLength") - strAbstractField.Trim.Length), "0"), _
                                    strAbstractField.Trim)
                            End If
                        ElseIf dr("FieldJustify") = "B" Then
                            ' Don't do anything.  The correct number of blanks was placed in the buffer above.
                        End If
                    End If

                    'Move field to the edit buffer.
                    If Not String.IsNullOrEmpty(strAbstractField) Then
                        'Replace NULL values with blanks.
                        strAbstractField = strAbstractField.Replace(vbNullChar, " ")
                        ' Null characters are turned into spaces so the record keeps its fixed
                        ' width and holds no embedded terminators.
                        strAbstractField.CopyTo(0, chaBuffer, CInt(dr("FieldStart") - 1), strAbstractField.Length)
                    Else
                        strAbstractField = String.Format("{0}{1}", strBlanks.PadRight(CInt(dr("FieldLength") - strAbstractField.Trim.Length)), strAbstractField.Trim)
                    End If
                Next
            End If

            ' The record is frozen into a string only after every row is placed, so a later row
            ' that overlaps an earlier one wins.
            strFullEditBuffer = New String(chaBuffer)

            'If error count is greater then 0, then include that error in the error count.
            If UBound(g_sMissingCritical) > 0 Then
                ' When the upper bound of g_sMissingCritical is above zero, that bound seeds the
                ' count; for example, a bound of 2 plus 3 edit errors later gives a total of 5.
                g_iEDITSErrorCount = UBound(g_sMissingCritical)
            End If

            ' The layout and execute option must be set on the helper before RunEditsBatch, which
            ' reads them to parse the record and run the edit set.
            objEditHelper.Recordlayout = dictNAACCRLayout
            objEditHelper.CurrentEditset.ExecuteOption = objEditsetPref.ExeOption

            Logger.Log.Write("AbstractPlus\Abstract.SaveAbstracts", "Calling  objEditHelper.RunEditsBatch", False)

            'Run the inhouse edits
            strField = objEditHelper.RunEditsBatch(strFullEditBuffer, colErrors, False)

            ' RunEditsBatch has filled colErrors by now; a non-empty return string is treated
            ' below as a failure message rather than an edit result.
            objDisplayHandler.LoadDisplayFields(objDisplayHandler.GetDisplayName(g_lDisplayID), g_lDisplayType, NAACCRDictionary.ControlTableName)

            ' Suppress initial edit errors, like the if resident fields are empty.
            Boolean.TryParse(CStr(objDisplayHandler.GetEditsetOptions(objDisplayHandler.GetDisplayName(g_lDisplayID).ToString, g_lDisplayType).Rows(0)("SuppressInit")), bSupressInit)

            ' SuppressInit comes from the first row of the edit set options; a missing or
            ' unparsable value leaves it False, so no errors are removed. An empty options table
            ' makes Rows(0) throw.
            If bSupressInit Then
                colErrors.RemoveAll(AddressOf IsEditType)
            End If

            'Error count for the collection.
            iErrorCount = colErrors.Count

            ' The total combines missing critical fields with the edit errors that survive
            ' suppression.
            g_iEDITSErrorCount = g_iEDITSErrorCount + iErrorCount

            ' On a batch failure the message is shown, the cursor and status are restored, and 0
            ' is returned without reading or saving any status or date.
            If Not String.IsNullOrEmpty(strField) Then
                MessageBox.Show(strField, My.Resources.ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                With AbstractPlusMDI
                    .tsStatus.Text = strOldStatus
                    .Cursor = Cursors.Default
                End With
                RunEdit = 0
                Return 0
            End If

            With objDBManager
                If g_bAudit Then
                    ' The status is always re-read from the database so the transition below
                    ' starts from what is stored, not from a value left in the global.
                    g_iStatus = .GetAuditAbstractStatus(g_iSelectedAbstract)
                    ValidateAuditAbstract()
                Else
                    g_iStatus = .GetAbstractStatus(g_iSelectedAbstract)
                End If

                bNewComplete = False

                ' Codes match UpdateDisplay (0 No, 1 Yes, 2 Held, 3 Yes-held): with no errors 0
                ' becomes 1 and 2 becomes 3; with errors 1 becomes 0 and 3 becomes 2. The held
                ' part is kept, and bNewComplete marks that a change needs saving.
                If g_iStatus = 0 And g_iEDITSErrorCount = 0 Then
                    g_iStatus = 1
                    bNewComplete = True
                ElseIf g_iStatus = 2 And g_iEDITSErrorCount = 0 Then
                    g_iStatus = 3
                    bNewComplete = True
                ElseIf g_iStatus = 1 And g_iEDITSErrorCount > 0 Then
                    g_iStatus = 0
                    bNewComplete = True
                ElseIf g_iStatus = 3 And g_iEDITSErrorCount > 0 Then
                    g_iStatus = 2
                    bNewComplete = True
                Else
                    bNewComplete = False
                End If

                ' Audit mode saves the new status to both the audit abstract and the main
                ' abstract, and saves the abstract only when g_bAbstractChanged is set.
                If g_bAudit Then
                    If bNewComplete Then
                        .SaveAuditAbstractStatus(g_iSelectedAbstract, g_iStatus)
                        .SaveAbstractStatus(g_iSelectedAbstract, g_iStatus)
                    End If

                    If g_bAbstractChanged Then
                        SaveAbstracts(True)
                    End If

                    'test if no edit errors, then the audit abstarct is complete
                    If g_iEDITSErrorCount > 0 Or g_iStatus = 0 Or g_iStatus = 2 Then
                        'Set audit status of complete to false.
                        g_bAuditComplete = False
                    Else
                        ' A completed audit clears both blind flags; LoadAbstractPlusMain runs
                        ' only when the caller asks for a refresh.
                        g_bAuditComplete = True
                        g_bBlind = False
                        g_bBlindText = False

                        If bRefreshMain Then
                            LoadAbstractPlusMain()
                        End If
                    End If
                ElseIf g_bCaseFind Then
                    ' Case-find and normal mode behave the same: save a changed status, fetch the
                    ' stored date case completed, then redraw.
                    If bNewComplete Then
                        .SaveAbstractStatus(g_iSelectedAbstract, g_iStatus)
                    End If

                    strDateCaseCompleted = objDBManager.GetDtCaseCompAbstract(g_iSelectedAbstract)

                    'Update display
                    UpdateDisplay()
                Else
                    If bNewComplete Then
                        .SaveAbstractStatus(g_iSelectedAbstract, g_iStatus)
                    End If

                    strDateCaseCompleted = objDBManager.GetDtCaseCompAbstract(g_iSelectedAbstract)

                    'Update display
                    UpdateDisplay()
                End If
            End With

            Dim dtCase = Date.Now

            ' In audit mode strDateCaseCompleted stays empty, so only bNewComplete decides. For a
            ' change to 1 or 3 the date becomes today (e.g. 20240105); for a change to 0 or 2 it
            ' stays "" and the field is cleared.
            If (objApp.ChangeDtCaseCompleted Or strDateCaseCompleted.Trim = String.Empty) And bNewComplete Then
                If g_iStatus = 1 Or g_iStatus = 3 Then
                    dtDateCaseCompleted = Format(dtCase, "yyyyMMdd")
                End If
            Else
                ' Without a status change, or when the date may not be changed and one is already
                ' stored, the stored value is written back unchanged.
                dtDateCaseCompleted = strDateCaseCompleted.Trim
            End If

            'Update date case completed
            Call UpdateAbstractFieldData(dtDateCaseCompleted, "2090", False, False, "")

            With AbstractPlusMDI
                .tsStatus.Text = My.Resources.StatusLabelEDITSDone  '"EDITS completed..."
                .Cursor = Cursors.Default
            End With

            ' The result is the combined error count, the same value UpdateDisplay shows; a failed
            ' batch returned 0 earlier.
            RunEdit = g_iEDITSErrorCount


        Catch e As Exception
            ' strField2 holds the last field name read in the non-audit loop, so the log points at
            ' the row being processed when the exception occurred.
            Logger.Log.Write("AbstractPlus\Abstract.RunEdit" & vbCrLf & "Field Name " & strField2, e.Message, True)
            Throw e
        End Try

    End Function

    ''' <summary>
    ''' Redraws the title, error count, abstract number and completion status from the current
    ''' globals and the status stored in the database; it changes no data except g_iStatus.
    ''' </summary>
    Public Sub UpdateDisplay()
        Try
            'Update title bar and statusbar.
            If String.IsNullOrEmpty(g_strPaientName) Then
                AbstractPlusMain.Text = String.Format("{0}{1}", My.Resources.PatientTitle, g_iSelectedAbstract) ' "Abstract #"
            Else
                AbstractPlusMain.Text = String.Format("{0} - {1}{2}", g_strPaientName, My.Resources.PatientTitle, g_iSelectedAbstract)
            End If

            With AbstractPlusMDI
                'Update EDIT error count.
                If g_iEDITSErrorCount > 0 Then
                    .tsEditErrCnt.BackColor = Color.LightCoral
                Else
                    .tsEditErrCnt.BackColor = Color.MediumSeaGreen
                End If

                ' The label reads the ErrorCount resource, the number, then a closing parenthesis,
                ' so the resource text is expected to open the bracket.
                .tsEditErrCnt.Text = String.Format("{0}{1})", My.Resources.ErrorCount, CStr(g_iEDITSErrorCount))
                .tsEditErrCnt.Visible = True
            End With

            'Write selected abstract to statusbar.
            If g_iSelectedAbstract = 0 Then
                AbstractPlusMain.lblAbstractStatus.Text = My.Resources.UnsavedAbstract  '"Unsaved abstract"
            Else
                AbstractPlusMain.lblAbstractStatus.Text = String.Format("{0}{1}", My.Resources.AbstractNumber, g_iSelectedAbstract)  '"Abstract number: "
            End If

            'Get the current abstract complete status
            If g_bAudit Then
                ' All three branches read the stored status again, so the display shows what was
                ' saved rather than any unsaved value in g_iStatus.
                g_iStatus = objDBManager.GetAuditAbstractStatus(g_iSelectedAbstract)
            ElseIf g_bCaseFind Then
                g_iStatus = objDBManager.GetAbstractStatus(g_iSelectedAbstract)
            Else
                g_iStatus = objDBManager.GetAbstractStatus(g_iSelectedAbstract)
            End If

            With AbstractPlusMDI
                'Display correct icon.
                Select Case g_iStatus
                    ' Any code outside 0 to 3 leaves the label and the held check box as they
                    ' were.
                    Case 0
                        .tsCompletionStatus.Text = My.Resources.StatusNo  '"No"
                        .tsCompletionStatus.BackColor = Color.LightCoral
                        ' The held check box follows the status: it is checked for 2 and 3 and
                        ' unchecked for 0 and 1.
                        AbstractPlusMain.chkHeld.CheckState = CheckState.Unchecked
                    Case 1
                        .tsCompletionStatus.Text = My.Resources.StatusYes  '"Yes"
                        .tsCompletionStatus.BackColor = Color.PaleGreen
                        AbstractPlusMain.chkHeld.CheckState = CheckState.Unchecked
                    Case 2
                        .tsCompletionStatus.Text = My.Resources.StatusHeld  '"Held"
                        .tsCompletionStatus.BackColor = Color.SkyBlue
                        AbstractPlusMain.chkHeld.CheckState = CheckState.Checked
                    Case 3
                        .tsCompletionStatus.Text = My.Resources.StatusYesHeld  '"Yes-held"
                        .tsCompletionStatus.BackColor = Color.LemonChiffon
                        AbstractPlusMain.chkHeld.CheckState = CheckState.Checked
                End Select

                .tsCompletionStatus.Visible = True
            End With

            ' Error messages are refreshed last, after the count and status globals are current.
            SetErrorMessages()

        Catch e As Exception
            Logger.Log.Write("AbstractPlus\Abstract.UpdateDisplay", e.Message, True)
            Throw e
        End Try

    End Sub
    ''' <summary>
    ''' Removes null characters from the value.
    ''' </summary>
    Public Function ReplaceNonASCII(ByVal Value As String, Replace As Char) As String
        ' Only null characters are removed, e.g. "AB" & Chr(0) & "C" becomes "ABC"; every other
        ' character is kept.
        Try
            'test feature for getting rid of non ascii characters
            Value = Value.Replace(Chr(0), "")
            ReplaceNonASCII = Value
            Return ReplaceNonASCII

        Catch e As Exception
            Logger.Log.Write("AbstractPlus\Abstract.ReplaceNonASCII: ", e.Message, True)
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Sets newly fetched data to data entry screen.
    ''' </summary>
    Public Sub UpdateAbstractFieldData(ByVal strNew As String, ByVal strFieldNum As String, Optional ByVal bSetFocus As Boolean = True, Optional ByVal bAuditComment As Boolean = False, Optional ByVal sField As String = "")
        ' Callers pass the NAACCR item number as a string; CDbl on a non-numeric value throws, and
        ' the exception is logged and rethrown.
        Dim ctl As Control = Nothing
        Dim objPanel As Panel
        Dim iIndex As Integer
        Dim strOldValue As String

        Try
            ' The original value is kept so the log below can tell when stripping null characters
            ' changed what was passed in.
            strOldValue = strNew
            strNew = ReplaceNonASCII(strNew, Chr(0))

            'User data might be lost on the next line
            If strNew <> strOldValue Then
                Logger.Log.Write("AbstractPlus\Abstract.UpdateAbstractFieldData " & vbCrLf & "Non ASCIII characters were found in NAACCR Item No: " & strFieldNum, True, False)
            End If

            'Get control to fill in data
            objPanel = g_pnlMain
            ' Audit comments are found by sField plus the number; other audit fields try "txt"
            ' then "cbo" in the main panel, then "txt" in the text panel, and the first match
            ' wins.
            If g_bAudit Then
                If bAuditComment Then
                    'Name may NOT be empty???
                    If objPanel.Controls.Find(String.Format("{0}{1}", sField, strFieldNum), True).Length > 0 Then
                        ctl = objPanel.Controls.Find(String.Format("{0}{1}", sField, strFieldNum), True)(0)
                    End If
                Else
                    If objPanel.Controls.Find(String.Format("txt{0}", strFieldNum), True).Length > 0 Then
                        ctl = objPanel.Controls.Find(String.Format("txt{0}", strFieldNum), True)(0)
                    ElseIf objPanel.Controls.Find(String.Format("cbo{0}", strFieldNum), True).Length > 0 Then
                        ctl = objPanel.Controls.Find(String.Format("cbo{0}", strFieldNum), True)(0)
                    ElseIf AbstractPlusMain.pnlText.Controls.Find(String.Format("txt{0}", strFieldNum), True).Length > 0 Then
                        ctl = AbstractPlusMain.pnlText.Controls.Find(String.Format("txt{0}", strFieldNum), True)(0)
                    End If
                End If
            Else
                If CDbl(strFieldNum) = 2090 Then
                End If
                'Name may NOT be empty???
                If objPanel.Controls.Find(strFieldNum, True).Length > 0 Then
                    ' Outside audit mode controls are named by the bare item number, searched
                    ' first in the main panel and then in the text panel.
                    ctl = objPanel.Controls.Find(strFieldNum, True)(0)
                ElseIf AbstractPlusMain.pnlText.Controls.Find(strFieldNum, True).Length > 0 Then
                    ctl = AbstractPlusMain.pnlText.Controls.Find(strFieldNum, True)(0)
                End If
            End If

            objPanel = Nothing

            If Not (ctl Is Nothing) Then
                ' Set before the control's text changes, so change handlers can tell this write
                ' from user input: the date case completed the edit run writes. The other callers
                ' write what the user picked or asked for (lookups, copies, calculations).
                IsProgrammaticUpdate = (CDbl(strFieldNum) = 2090)


                'Process date case completed
                If CDbl(strFieldNum) = 2090 Then
                    'Don't update date case completed unless all fields are entered correctly data are correct or edit checks run.
                    If g_iEDITSErrorCount = 0 Then
                        'Hold on to the start time of the abstract
                        Dim dtCase = Date.Now

                        ' With no edit errors, a blank date case completed is filled with today's
                        ' date as yyyyMMdd; with errors, the blank passed by RunEdit clears the
                        ' field.
                        If strNew.Trim.Replace(vbNullChar, "") = "" AndAlso strNew.Trim = "" Then
                            strNew = Format(dtCase, "yyyyMMdd")
                        End If
                    End If
                End If

                If strNew = "" Then
                    ' An empty value is never written to an RPCombobox, so a combo keeps its
                    ' current text; the type is matched by full name rather than by TypeOf.
                    If ctl.GetType.FullName <> GetType(RPCombobox.RPCombobox).FullName Then
                        ctl.Text = strNew
                    End If
                Else
                    If ctl.GetType.FullName = GetType(RPCombobox.RPCombobox).FullName Then
                        CType(ctl, RPCombobox.RPCombobox).ComboText = strNew
                    Else
                        ctl.Text = strNew
                    End If
                End If
                ' The flag is cleared right after the text is set, so focus changes and later user
                ' typing count as user input.
                IsProgrammaticUpdate = False

                If bSetFocus Then
                    ctl.Focus()
                End If
            Else
                'Ok, it's either a history field (in the curent edit ver)
                'or wasnt used back when the abstract was entered
                iIndex = objNAACCRDict.GetIndexByNAACCRNumber(CInt(strFieldNum), objbuffer)
                ' With no control on screen, the value goes straight into the buffer row found for
                ' the item; only a positive index is written, and the index is always looked up in
                ' objbuffer, even when the audit buffer is updated.
                If iIndex > 0 Then
                    'Must update the buffer
                    If g_bAudit Then
                        ' Single quotes are doubled before storing, so "O'Neil" is kept as
                        ' "O''Neil".
                        objAuditbuffer.Rows(iIndex)("FieldValue") = strNew.ToString.Replace("'", "''")
                    Else
                        objbuffer.Rows(iIndex)("FieldValue") = strNew.ToString.Replace("'", "''")
                    End If
                End If
            End If


        Catch e As Exception
            Logger.Log.Write("AbstractPlus\Abstract.UpdateAbstractFieldData", e.Message, True)
            Throw e
        End Try

    End Sub

    ''' <summary>
    ''' Keeps only the characters Char.IsNumber accepts, in their original order: "12-3a" becomes
    ''' "123". This includes Unicode digits and numeric symbols as well as 0-9.
    ''' </summary>
    Private Function GetDigit(ByVal str As String) As String
        Dim sbBuilder As New System.Text.StringBuilder()
        Try
            For Each l As Char In str
                If Char.IsNumber(l) Then
                    sbBuilder.Append(l)
                End If
            Next

            Return sbBuilder.ToString
        Catch e As Exception
            Logger.Log.Write("AbstractPlus\Abstract.GetDigit", e.Message, True)
            Throw e
        End Try
    End Function
#End Region


End Module
