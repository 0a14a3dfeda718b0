#Disable Warning IDE1006 ' Naming Styles
#Disable Warning IDE0051 ' Remove unused private members

Imports AbstractPlus.Logger
Imports AbstractPlus.RPCombobox
Imports AbstractPlus.Utility
Imports AbstractPlus.TNM7
Imports Stimulsoft

Partial Module Abstract

#Region "Windows Form Events & Related Functions"

#Region "Events"

#Region "Field Control Events"
    '***********************************************************************
    ' Get Trigggerd When value change on Clinical TNM
    '**************************************************************************
    Public Sub EventHandler_OnSelectedValueChanged(sender As Object, e As System.EventArgs)
        Dim objProgBar As System.Windows.Forms.ProgressBar = Nothing
        Dim objAbsLock As New AbstractLock
        Dim iResult As DialogResult

        Try

            'Don't set for entering Edit Mode if DoEvents function is occurred while loading abstract.
            If AbstractPlusMain.bSetup Then Exit Sub


            Dim iCntlID As String = sender.tag.ToString()
            ' The tag must be numeric; a non-numeric tag throws, and the exception is logged and
            ' rethrown.
            If Not IsTNMSkipFiledForSetDirty(CType(sender.tag.ToString().Trim(), Integer)) Then

                ' g_IsChanged is set even while loading; marking the abstract changed and
                ' disabling the display-type list happen only after load, and not for the
                ' program's own writes (IsProgrammaticUpdate).
                g_IsChanged = True
                If Not g_bLoadingAbstract AndAlso Not IsProgrammaticUpdate Then
                    g_bAbstractChanged = True
                    AbstractPlusMain.cboDisplayTypes.Enabled = False
                End If


                ' Field 2879 also keeps its text in Ssf25Code.
                If sender.tag.ToString = "2879" Then Ssf25Code = sender.text

                Dim iTag = sender.tag
                '----------------------------------------------------------------------------
                ' Get the replacement field control name and set it's value as well.
                If iTag = "9999" OrElse _
                       iTag = "2520" OrElse _
                       iTag = "2530" OrElse _
                       iTag = "2540" OrElse _
                       iTag = "2550" OrElse _
                       iTag = "2560" OrElse _
                       iTag = "2570" OrElse _
                       iTag = "2580" OrElse _
                       iTag = "2590" OrElse _
                       iTag = "2600" OrElse _
                       iTag = "2610" OrElse _
                       iTag = "2620" OrElse _
                       iTag = "2630" OrElse _
                       iTag = "2640" OrElse _
                       iTag = "2650" OrElse _
                       iTag = "2660" OrElse _
                       iTag = "2670" OrElse _
                       iTag = "2680" OrElse _
                       iTag = "2690" Then
                    ' Or evaluates both sides, so the control name must be at least three
                    ' characters long even when it starts with "r"; otherwise Substring throws.
                    If sender.name.ToString.Substring(0, 1) = "r" Or sender.name.ToString.Substring(0, 3) = "txt" Then
                        g_strFieldName = String.Format("rpb{0}", sender.tag)
                    Else
                        g_strFieldName = String.Format("pb{0}", sender.tag)
                    End If

                    If g_pnlAlternate.Controls.Find(g_strFieldName, True).Length > 0 Then
                        objProgBar = g_pnlAlternate.Controls.Find(g_strFieldName, True)(0)
                    End If

                    If objProgBar IsNot Nothing Then
                        ' Fill is the percent of the text limit used; for example, 50 of 200
                        ' characters gives 25. A control with no matching bar on the alternate
                        ' panel gets no update.
                        objProgBar.Value = (sender.TextLength / sender.MaxLength * 100) \ 1
                    End If
                    '20091201
                    '1) If Birth year is changed, then recalculate the age at diagnosis
                ElseIf iTag = "240" Then
                    g_bBirthdateChg = True
                ElseIf iTag = "230" Then
                    g_bAgeChg = True

                ElseIf iTag = "390" Then
                    ' Field 390 also clears the invalid-schema and processing flags; field 522
                    ' clears only invalid-schema.
                    g_bDXDateChg = True
                    g_bInvalidSchema = False
                    g_bProcessingDxDate = False
                ElseIf iTag = "522" Then
                    g_bInvalidSchema = False
                End If


                ' The flag reflects only the latest change; editing a non-CS field afterwards
                ' clears it.
                If IsCSInputField(CType(sender.tag, Integer)) Then
                    g_bCSInputChanged = True
                Else
                    g_bCSInputChanged = False
                End If


                ' This is an exact type-name match, so subclasses of TextBox are not recorded.
                If sender.GetType().Name = "TextBox" Then
                    g_TBSelectionStart = sender.Text.Length
                    g_TBChangedName = sender.Name.ToString()

                End If

                '**********************************************************************
                ' When the value of clinical TNM fields ( 23 field )
                ' are changed, To calculate the clinical TNM staging
                '***********************************************************************

                If IsTNMField(CType(sender.tag.ToString.Trim, Integer)) AndAlso _
                    Not IsReadyForBasicSchema() Then Exit Sub


                ' No prompt is shown while a TNM value is being reset, or for field 400.
                If Not TNM_IsResettingTNMValue And (sender.tag.ToString.Trim <> "400") Then

                    If Not IsReadyForBasicSchema() Then Exit Sub
                    If IsTNMField(CType(sender.tag.ToString.Trim, Integer)) Then
                        ' Ask only when the stage group for this category already has a value;
                        ' fields outside 880-910 and 940-970 get no category and so never prompt.
                        If IsStagingCalculated(CType(sender.tag.ToString.Trim, Integer)) Then
                            iResult = MessageBox.Show("Data items required to derive AJCC stage group have been modified." & vbCrLf & vbCrLf & "Would you like to recalculate?", "TNM Staging", MessageBoxButtons.YesNo)
                        End If
                    End If

                End If

                ' iResult stays DialogResult.None unless the prompt was shown, so recalculation
                ' runs only on an explicit Yes.
                If iResult = DialogResult.Yes Then


                    If GetTNMChangeCategory(CType(sender.tag.ToString.Trim, Integer)) = "Path" Then
                        TNM7_Method.CalculatePathTNMStaging(sender, e)
                    ElseIf GetTNMChangeCategory(CType(sender.tag.ToString.Trim, Integer)) = "Clin" Then
                        TNM7_Method.CalculateCliTNMStaging(sender, e)
                    End If


                    TNM_IsResettingTNMValue = False

                End If

            End If  ' End of If Not IsTNMSkipFiledForSetDirty(sender.tag.ToString()) Then

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.EventHandler_OnSelectedValueChanged", ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Thosd fieds are triggered value changed event if user change.
    ''' This Fucntion will check primarily TNM fields suchs as 371, 377, 379, 381, 427, 429, 431, 433.
    ''' </summary>
    ''' <param name="fieldNumber"></param>
    ''' <returns></returns>
    Private Function IsStagingCalculated(fieldNumber As Integer) As Boolean
        ' The stage group controls are found by name, "3655" for pathological and "3650" for
        ' clinical, anywhere in the main panel; a missing control counts as not calculated.
        Dim strFldName As String = String.Empty
        Dim strTNMCate As String
        Try
            strTNMCate = GetTNMChangeCategory(fieldNumber)
            If strTNMCate = "Path" Then
                If g_pnlMain.Controls.Find("3655", True).Length > 0 Then
                    If g_pnlMain.Controls.Find("3655", True)(0).Text.Trim().Length > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            ElseIf strTNMCate = "Clin" Then
                If g_pnlMain.Controls.Find("3650", True).Length > 0 Then
                    If g_pnlMain.Controls.Find("3650", True)(0).Text.Trim().Length > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.IsValueChanged", ex.Message, True)
            Throw ex
        End Try
        Return False
    End Function
    '*********************************************************************************
    ' When a field value is changed by user, aplus knows which
    ' need to be recalculate the pathological TNM staging groups ( 10 fileds )
    ' or the clinical TNM staging groups ( 10 fields )
    '
    ' Input : fieldNumber   Integer
    ' Output : String       'Path', 'Clin' or Nothing
    '**********************************************************************************
    Private Function GetTNMChangeCategory(ByVal fieldNumber As Integer) As String

        Try
            ' Only these eight field numbers have a category; any other returns Nothing, which
            ' matches neither "Path" nor "Clin" in the callers.
            Select Case fieldNumber
                ' Pathological stage groups are impacted.
                Case naaccrItem_pstT
                    Return "Path"
                Case naaccrItem_pstN
                    Return "Path"
                Case naaccrItem_pstM
                    Return "Path"
                Case naaccrItem_pstStage
                    Return "Path"

                    ' Clinical Groups are impacted.
                Case naaccrItem_cliT
                    Return "Clin"
                Case naaccrItem_cliN
                    Return "Clin"
                Case naaccrItem_cliM
                    Return "Clin"
                Case naaccrItem_cliStage
                    Return "Clin"

            End Select
            Return Nothing

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.GetTNMChangeCategory", ex.Message, True)
            Throw ex
        End Try

    End Function

    Public Sub SetListItemValues(lst As ListBox, sItemKey As String, bStr As Boolean, Optional sValue As String = "")
        Dim item As ListItem
        Dim i As Integer
        Dim bItemKeySet As Boolean = False 'Flag shows that the selected itemkey is found or not in s itemstring
        Dim sKeyValue As String = String.Empty
        Dim sNewItemValue As String
        Dim strArr As Object

        Try


            For Each intIndex As Integer In lst.SelectedIndices.Cast(Of Integer)().ToArray()
                ' Index 0 is never edited, even when it is selected.
                If intIndex > 0 Then
                    item = lst.Items(intIndex)
                    sNewItemValue = String.Empty
                    bItemKeySet = False
                    strArr = item.Value.Split("%") 'Change no 13  'get array of comment


                    ' Looping from 1 drops whatever comes before the first "%", so the rebuilt
                    ' value always starts with "%". For example, "x%a=True%b=1" with key "a=" and
                    ' bStr False becomes "%a=False%b=1".
                    For i = 1 To UBound(strArr) '

                        ' Every segment after the first "%" must be at least two characters long,
                        ' a two-character key such as "s=" followed by its value; a shorter
                        ' segment makes Substring throw.
                        sKeyValue = strArr(i).ToString.Substring(2) ' Current ItemKey/value

                        If strArr(i).ToString.Substring(0, 2) = "s=" AndAlso Not String.IsNullOrEmpty(sKeyValue.Trim) Then
                            sNewItemValue = String.Format("{0}%s={1}", sNewItemValue, sKeyValue)
                            ' A non-empty "s=" segment ends the rebuild at once, so later segments
                            ' are dropped and the missing-key append below is skipped.
                            GoTo SetItemValue
                        ElseIf ((strArr(i).ToString.Substring(0, 2) = "c=") Or (strArr(i).ToString.Substring(0, 2) = "d=")) AndAlso (item.Text.IndexOf("Text") >= 0 Or item.Text.IndexOf("9999") >= 0) Then   'Delete the Text values if the selected value is other than "Text" i.e  "Yes" anf 9999 E-tract info is changed to yes
                            sNewItemValue = String.Format("{0}%{1}False", sNewItemValue, strArr(i).ToString.Substring(0, 2))
                            bItemKeySet = True
                        ElseIf (strArr(i).ToString.Substring(0, 2) = sItemKey.ToString.Substring(0, 2)) Then
                            bItemKeySet = True
                            If bStr Then
                                sNewItemValue = String.Format("{0}%{1}{2}", sNewItemValue, sItemKey, sValue)
                            Else
                                If strArr(i).ToString.Substring(2) = "True" Then
                                    sNewItemValue = String.Format("{0}%{1}False", sNewItemValue, sItemKey)
                                Else
                                    sNewItemValue = String.Format("{0}%{1}True", sNewItemValue, sItemKey)
                                End If
                            End If
                        Else
                            sNewItemValue = String.Format("{0}%{1}", sNewItemValue, strArr(i))
                        End If

                    Next 'Change No. 13

                    ' A key that was never matched is appended with sValue, so the item gains the
                    ' key even when bStr is False.
                    If Not bItemKeySet Then  'the Text item key doesnt exist in the current string then add it to the reaidng value
                        sNewItemValue = String.Format("{0}%{1}{2}", sNewItemValue, sItemKey, sValue)
                    End If

SetItemValue:
                    item.Value = sNewItemValue
                    item.Text = SetListItemsText(item)
                    ' Removing and reinserting the item makes the ListBox show the new text; the
                    ' same index is then reselected.
                    lst.Items.RemoveAt(intIndex)
                    lst.Items.Insert(intIndex, item)
                    lst.SelectedIndex = intIndex
                    ' Holds the value of the last item processed.
                    FieldProperties.strItemVal = sNewItemValue
                End If


            Next

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.SetListItemValues", ex.Message, True)
            Throw ex
        End Try


    End Sub

    Public Sub EventHandler_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        Dim ctl As Control = CType(sender, Windows.Forms.Control)
        ' The control's tag is used as the help topic id.
        System.Windows.Forms.Help.ShowHelp(AbstractPlusMain, g_NACCR_HelpProvider.HelpNamespace, HelpNavigator.TopicId, CStr(ctl.Tag))
    End Sub

    Public Function ValidateAuditDB() As Boolean
        Try

            Return True

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.ValidateAuditDB", ex.Message, True)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' ControlName_OnMouseDown is called whenever a user selects a control (Text, Combo)
    ''' 20090225 Moved into integrated Abstract Lock section. g_oLock.CheckAbstn now checks for lock and sets permissions.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Sub EventHandler_OnMouseDown(sender As Object, e As MouseEventArgs)
        Try
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.EventHandler_OnMouseDown", ex.Message, True)
            Throw ex
        End Try

    End Sub

    Private Sub EventHandler_OnKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim cbo As RPCombobox.RPCombobox
        Diagnostics.Debug.WriteLine("EventHandler_OnKeyUp got Triggered by " & sender.name.ToString())
        ' The sender must be an RPCombobox or the cast throws; Delete clears its selection.
        cbo = CType(sender, RPCombobox.RPCombobox)
        If e.KeyCode = Keys.Delete Then
            cbo.SelectedIndex = -1
        End If
    End Sub

    Private Sub EventHandler_DropDown(ByVal sender As Object, ByVal e As System.EventArgs)
        AbstractPlusMain.pnlAbstract.Cursor = Cursors.Arrow
        ' Moves the pointer to x = 200, keeping its vertical position.
        Cursor.Position = New Point(200, CInt(sender.cursor.position.y))
    End Sub

    ''' <summary>
    ''' ControlName_OnKeyDown is a handler for just the first time a Text Box
    ''' is modified.  Unlike ControlName_OnClick, it checks if the opened flag
    ''' is true and disables the Notes Tab only when it is not.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Sub EventHandler_OnKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Dim Sind As Integer ' Index of the pointer in the Abstract Array
        Dim Prefix As String 'Current control prefix

        Try

            ' 20080806 Changed so that the dropdown shows when F6 is pressed, 
            '   use this flag to enforce.
            'REV1==================================================================
            '20130301
            'Bug#964 Fix: Audit - Abstractor Comments popup screen should not open 
            '          unless a field's value is edited by the user in the Audit 
            '          database, when Abstractor closes the Abstract. 
            '=======================================================================
            GlobalVariables.ShowComboDropDownOnFocus = True


            'Don't set for entering Edit Mode if DoEvents function is occurred while loading abstract.
            If AbstractPlusMain.bSetup Then Exit Sub

            If g_bAudit Then
                ' The three-character name prefix is passed to PreviousControl and NextControl
                ' only in audit mode; otherwise it is empty.
                Prefix = sender.name.ToString.Substring(0, 3)
            Else
                Prefix = String.Empty
            End If

            ' This is an implicit conversion, so a non-numeric tag throws.
            Sind = sender.tag

            ' Handling for performing audit when using TextBoxes in the audit database
            If sender.GetType().FullName = GetType(TextBox).FullName _
                 And g_bAudit _
                 AndAlso (sender.name.ToString.IndexOf("adt") >= 0 _
                          Or sender.name.ToString.IndexOf("rec") >= 0) Then

                ' Down, keypad digits (96-105), letters A-Z (65-90), top-row digits (48-57) and
                ' Space open the comment popup; other navigation and control keys don't.
                If (e.KeyCode = Keys.Down) Or _
                        ((CInt(e.KeyCode) >= Keys.NumPad0) And (CInt(e.KeyCode) <= Keys.NumPad9)) Or _
                        ((CInt(e.KeyCode) >= Keys.A) And (CInt(e.KeyCode) <= Keys.Z)) Or _
                        ((CInt(e.KeyCode) >= Keys.D0) And (CInt(e.KeyCode) <= Keys.D9)) Or _
                        e.KeyCode = Keys.Space Then

                    ShowAuditCommentEnter(sender, e)
                End If

            End If
            ' In audit mode Return is handled here before the per-field rules: Shift+Return moves
            ' back, and any other Return moves forward.
            If g_bAudit And e.Shift And (e.KeyCode = Keys.Return) Then
                PreviousControl(Sind, Prefix)
                Exit Sub
            ElseIf g_bAudit And ((e.Control And (e.KeyCode = Keys.Return)) _
                 Or (e.KeyCode = Keys.Return)) Then
                NextControl(Sind, Prefix)
                Exit Sub
            End If

            Select Case sender.tag
                ' These are the same free-text fields that have progress bars. Shift+Return is
                ' swallowed so no line break is entered, and Return moves on like Tab.
                Case "9999", "2520", "2530", "2540", "2550", "2560", "2570", "2580", "2590", "2600", _
                     "2610", "2620", "2630", "2640", "2650", "2660", "2670", "2680", "2690"
                    ' 20080801
                    ' Fixed that the abstractor can't enter a TAB or Return character in Text field
                    If e.Shift And e.KeyCode = Keys.Return Then
                        e.SuppressKeyPress = True

                    ElseIf (e.KeyCode = Keys.Return) Or (g_bAudit And (e.Control And (e.KeyCode = Keys.Return))) Then
                        e.SuppressKeyPress = True
                        System.Windows.Forms.SendKeys.Send("{TAB}")
                    ElseIf e.Control And (e.KeyCode = Keys.Return) Then
                        e.SuppressKeyPress = True
                    End If
                Case Else
                    ' Return acts as Tab for all other fields; for combos the key press is also
                    ' suppressed.
                    If e.KeyCode = Keys.Return Then 'Change nummber-11 Process 'Enter' key as a 'Tab' key in field control
                        If sender.GetType().ToString() <> "AbstractPlus.RPCombobox.RPCombobox" Then

                            System.Windows.Forms.SendKeys.Send("{TAB}")

                        Else
                            e.SuppressKeyPress = True
                            System.Windows.Forms.SendKeys.Send("{TAB}")
                        End If
                    End If

                    If e.KeyCode = Keys.Up Then
                        ' Up and Down move between fields like Shift+Tab and Tab, except on
                        ' combos, which keep the arrow keys.
                        If sender.GetType().ToString() <> "AbstractPlus.RPCombobox.RPCombobox" Then

                            System.Windows.Forms.SendKeys.Send("+{TAB}")

                        End If

                    End If

                    If e.KeyCode = Keys.Down Then
                        If sender.GetType().ToString() <> "AbstractPlus.RPCombobox.RPCombobox" Then
                            System.Windows.Forms.SendKeys.Send("{TAB}")
                        End If
                    End If

                    If e.KeyCode = Keys.F4 Then
                        DispayLookupDiaglog(sender, e)
                    End If

            End Select

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.EventHandler_OnKeyDown", ex.Message, True)
            Throw ex
        End Try


    End Sub
#End Region '  Field Event

#End Region ' Events


#End Region ' Windows Form Events & Related Functions

End Module
