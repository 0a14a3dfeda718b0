' Handles focus entering and leaving the abstract's data-entry controls, plus helpers that clear
' staging fields when their inputs change. GotFocus highlights the control, trims right-justified
' text, scrolls near the bottom edge, opens or closes combo drop-downs, can start default
' site-specific-factor handling, and shows the field's description in the status strip.
' EventHandler_OnLeave pushes collaborative stage input, calls GetAgeAtDx for three tags, and,
' when a change needs recalculation, clears EOD/TNM values and calls RecalculateSSDI. The module
' flags blnFireGotFocus and blnFireLostFocus gate these handlers from one call to the next.
' TNM_IsResettingTNMValue, set around the bulk resets in DxYearChangeResetInputField, keeps the
' leave handler from starting recalculation while fields are being cleared. Controls are
' identified by a Tag holding a field number, which is matched against the FieldNumber column of
' objNAACCRLayout.
Option Strict Off
Option Explicit On

Imports System.Drawing.SystemIcons
Imports System.Timers
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.PowerPacks
Imports AbstractPlus.Entities.EDITS50
Imports AbstractPlus.TNM9
Imports AbstractPlus.RPCombobox
Imports AbstractPlus.BLL
Imports AbstractPlus.Common
Imports AbstractPlus.Utility

Partial Module Abstract

    Public Function GotFocus(sender As Object, e As System.EventArgs) As Boolean

        Dim txtBox As System.Windows.Forms.TextBox
        Dim objRow As DataRow
        Dim currChar As Char
        Dim strStatusLabel As String
        Dim strNumbersOnly As String
        Dim intFieldNum As Object

        ' A single space is the padding character stripped from the front of right-justified
        ' fields.
        currChar = " "
        Dim h As AbstractPlus.RPCombobox.RPCombobox = Nothing

        Try
            txtBox = Nothing
            g_Control = CType(sender, Control)
            ' The tag is implicitly converted to Integer here, so a non-numeric tag throws and is
            ' logged and rethrown by the Catch below. Exit Function returns False.
            If IsTNMSkipFiled(sender.tag.ToString) = True Then Exit Function

            ' added this to disable the GotFocus event when application is first being initialized
            If blnFireGotFocus = False Then
                blnFireGotFocus = True
                Return True
            End If

            'Make sure that the system is closing a file.
            If g_bClosing Then
                blnFireGotFocus = True
                Return blnFireGotFocus
            End If

            'or there is a question from the edits.
            If AbstractPlusMain.bSetup = True Then
                blnFireGotFocus = True
                Return blnFireGotFocus
            End If

            blnFireGotFocus = False

            If sender.GetType.FullName = GetType(RPCombobox.RPCombobox).FullName Then
                h = DirectCast(sender, AbstractPlus.RPCombobox.RPCombobox)

                ' With nothing selected, the list opens only when ShowComboDropDownOnFocus asks
                ' for it, and that flag is cleared so the list opens once. A combo with a
                ' selection is always closed.
                If h.SelectedIndex = -1 Then
                    If ShowComboDropDownOnFocus Then
                        h.ResetSearchText()
                        h.DroppedDown = True
                        ShowComboDropDownOnFocus = False
                    Else
                        h.ResetSearchText()
                        h.DroppedDown = False
                    End If
                Else
                    h.DroppedDown = False
                End If

            Else 'sender.GetType.FullName=typeof(Textbox) or not 
                ' FCR MaskedTextBox is inherited from TextBoxBase, so the branches can't overlap
                If sender.GetType.FullName = GetType(MaskedTextBox).FullName Then
                    Dim h1 As MaskedTextBox = DirectCast(sender, MaskedTextBox)
                    h1.SelectAll()
                End If

                If sender.GetType.FullName = GetType(TextBox).FullName Then

                    Try

                        For Each objRow In objNAACCRLayout.Rows
                            If objRow("FieldNumber") = sender.tag Then
                                ' txtBox is assigned for any matching layout row, not only
                                ' right-justified ones, so the select-and-scroll block below runs
                                ' for every TextBox whose tag is in the layout.
                                txtBox = DirectCast(sender, TextBox)

                                If Not IsDBNull(objRow("FieldJustify")) Then
                                    If objRow("FieldJustify") = "R" Then
                                        ' Leading pad spaces are removed for editing, e.g. "  12"
                                        ' becomes "12".
                                        txtBox.Text = txtBox.Text.TrimStart(currChar)
                                        Exit For
                                    End If
                                End If

                            End If
                        Next

                    Finally

                    End Try

                    If Not txtBox Is Nothing Then
                        With txtBox

                            If IsDBNull(.Parent.Name) Then
                                .SelectAll()
                                ' When the box sits within 300 pixels above the status strip's
                                ' top, the hosting panel scrolls down 50 pixels so the box stays
                                ' visible.
                                If .Top > AbstractPlusMDI.StatusStrip.Top - 300 Then
                                    g_pnlMain.AutoScrollPosition = New Point(g_pnlMain.HorizontalScroll.Value, g_pnlMain.VerticalScroll.Value + 50)
                                End If

                            ElseIf .Parent.Name = "pnlAbstract" Then
                                .SelectAll()
                                If .Top > AbstractPlusMDI.StatusStrip.Top - 300 Then
                                    g_pnlMain.AutoScrollPosition = New Point(g_pnlMain.HorizontalScroll.Value, g_pnlMain.VerticalScroll.Value + 50)
                                End If

                            Else
                                .SelectAll()
                                If .Top > AbstractPlusMDI.StatusStrip.Top - 300 Then
                                    g_pnlAlternate.AutoScrollPosition = New Point(g_pnlAlternate.HorizontalScroll.Value, g_pnlAlternate.VerticalScroll.Value + 50)
                                End If
                            End If
                        End With
                    End If
                End If

                '##################  Logic added to change all the Required Fields to a lightBlue
                If sender.GetType.FullName = GetType(Button).FullName Then
                    sender.backcolor = SystemColors.ButtonShadow
                Else
                    sender.backcolor = Color.LightBlue
                End If

                ' FCR save the tag value so we don't keep making a property call
                ' to get at it.  infinitesimally faster
                Dim t = sender.tag

                'TESTED - working fine.. lets call all the staging
                If ((t >= "2800" AndAlso t <= "2850") OrElse (t >= "2860" AndAlso t <= "2930")) AndAlso (g_bGetDefaultSSF = True And g_bRunningDefaultSSF = False) Then
                    'If its already downgraded, upgrade and clear all fields, otherwise call upgrade function
                    If General.Default_CS_SSF_Values(True) Then
                        sender.Focus()
                    Else
                        ' rework for each control type definitively 

                        If sender.GetType.FullName = GetType(Button).FullName Then
                            sender.backcolor = Color.Transparent

                        ElseIf sender.GetType.FullName = GetType(CheckBox).FullName Then
                            sender.backcolor = SystemColors.Control
                        Else
                            ' this is a Textbox or RPCombobox
                            If sender.Enabled = False Then
                                sender.backcolor = SystemColors.Control
                            Else
                                sender.backcolor = SystemColors.Window
                            End If
                        End If
                        Return True
                    End If
                End If
            End If

            ' The tag must convert to Integer. An empty description falls back to the ready text.
            strStatusLabel = GetNAACCRDescription(CInt(sender.tag))

            If Not String.IsNullOrEmpty(strStatusLabel) Then
                AbstractPlusMDI.tsStatus.Text = strStatusLabel
            Else
                AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelReady
            End If

            ' Only the digits of the control's name are kept, e.g. "txt2810" gives 2, 8, 1, 0, and
            ' these are rejoined as "2810". A name with no digits leaves an empty string, and CInt
            ' then throws.
            Dim foo = From s In sender.name.ToString()
                      Where Char.IsDigit(s)
                      Select Integer.Parse(s)

            intFieldNum = foo.ToArray()
            strNumbersOnly = ""

            'Using the ascii values, we must get the real
            For Each chr As String In intFieldNum
                strNumbersOnly = strNumbersOnly & chr
            Next

            If TNM7_Method.IsTNMField(CInt(strNumbersOnly)) Then
                g_MessagePopup.Visible = False
            End If

            ' A visible popup is moved 180 pixels below the bottom edge of the focused control.
            If g_MessagePopup.IsDisposed = False And g_MessagePopup.Visible = True Then
                g_MessagePopup.Top = sender.Top + sender.Height + 180
            End If

            Return blnFireGotFocus
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.GotFocus", ex.message, true)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns True only for the 14 listed field numbers. FirstOrDefault yields 0 when nothing
    ''' matches, and since 0 is not listed, 940 gives True while 941 gives False.
    ''' </summary>
    Private Function IsTNMSkipFiled(ByVal fldNAACCRNumber As Integer) As Boolean


        Try

            Dim foo = (From x In New Integer() {3655, 3650, 940, 950, 960, 970, 980, 990, 880, 890, 900, 910, 920, 930}
                      Where x = fldNAACCRNumber
                      Select x).FirstOrDefault

            Return (foo > 0)

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.IsTNMSkipFiled", ex.message, true)
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Same lookup, limited to 3655 and 3650.
    ''' </summary>
    Private Function IsTNMSkipFiledForSetDirty(ByVal fldNAACCRNumber As Integer) As Boolean


        Try

            Dim foo = (From x In New Integer() {3655, 3650}
                       Where x = fldNAACCRNumber
                       Select x).FirstOrDefault

            Return (foo > 0)

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.IsTNMSkipFiled", ex.message, true)
            Throw ex

        End Try

    End Function

    Public Sub EventHandler_OnLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strMsg As String
        Dim dResult As DialogResult
        Dim intYear As Integer

        ' This call is outside any Try, so a non-numeric tag's conversion error reaches the
        ' caller.
        If IsTNMSkipFiled(sender.tag.ToString) = True Then
            Exit Sub
        End If


        strMsg = String.Empty

        If Not g_bClosing Then
            ' added this to cover all fields installed with enable2018StagingLibrary
            If AbstractPlusMain.bSetup = True Then
                UpdateCSInput(sender, e)
            End If

            If blnFireLostFocus = False Then
                UpdateCSInput(sender, e)
            End If

            ' Cleared on every leave, so the next leave pushes CS input again unless other code
            ' sets the flag in between.
            blnFireLostFocus = False

            Select Case sender.tag

                Case "230"
                    If objApp.AutoFillAge = 1 Then
                        GetAgeAtDx()
                    End If
                Case "240"
                    If objApp.AutoFillAge = 1 Then
                        GetAgeAtDx()
                    End If
                Case "390"
                    If objApp.AutoFillAge = 1 Then
                        GetAgeAtDx()
                    End If
            End Select

            ' Skipped while a bulk TNM reset is running, so clearing fields does not trigger the
            ' recalculation prompt.
            If TNM_IsResettingTNMValue = False Then
                If IsReadyForBasicSchema() = False Then
                    Exit Sub
                End If

                If IsRecalculationNeeded(sender.tag.ToString.Trim) Then


                    Dim strDateOfDiagnosis = TNM9_Method.GetFieldValue(naaccrItem_DxDate)
                    ' A date shorter than four characters leaves intYear at 0.
                    If strDateOfDiagnosis.Length >= 4 Then
                        Integer.TryParse(strDateOfDiagnosis.Substring(0, 4), intYear)
                    End If

                    dResult = MessageBox.Show("Revision of one or more of the following items has changed the AJCC ID such that TNM input fields may need to be revised. " + System.Environment.NewLine +
                      System.Environment.NewLine + "Histology" + System.Environment.NewLine +
                      "Primary Site" + System.Environment.NewLine +
                      "Date of Diagnosis" + System.Environment.NewLine +
                      "Schema Discriminators " + System.Environment.NewLine +
                      System.Environment.NewLine + "The currently associated values will be deleted.",
                      "Re-Enter TNM Staging",
                      MessageBoxButtons.OK)

                    ' FCR panel could conceivably be instantiated by returning a construcor call
                    ' from a function.  But I prefer to avoid any surprise as to what's going on, so I just 
                    ' declare it as a variable, NEW it up, and then pass it by reference to the function.

                    If enable2018StagingLibrary Then
                        Dim tempSSDIPanel = New Panel
                        Dim tempParentPanel = New Panel
                        Dim tempParent As Object

                        tempParent = sender.parent.parent
                        tempParentPanel = DirectCast(tempParent, Panel)
                        If IsSSDIPanelExists(tempSSDIPanel) Then
                            ClearSSDIPanel(tempSSDIPanel)
                        End If

                    End If

                    ' EOD/TNM values and the input fields are cleared before RecalculateSSDI runs,
                    ' so the recalculation starts from empty inputs.
                    ClearEODTNMValues()

                    Clear_InputField(dtControlTable)

                    'RecalculateSSDI will handle clear fields and dsoe2ssdi in object
                    RecalculateSSDI(sender, e)

                End If
            End If
            ' On Yes, the EOD schema lookup reruns for either the Path or the Clin change
            ' category, and the reset flag is then cleared.
            If dResult = DialogResult.Yes Then

                'Ask the again the path or the non path
                If GetTNMChangeCategory(sender.tag.ToString.Trim) = "Path" Then
                    TNM9_FindEODSchema(sender, e)
                ElseIf GetTNMChangeCategory(sender.tag.ToString.Trim) = "Clin" Then
                    TNM9_FindEODSchema(sender, e)
                End If
                TNM_IsResettingTNMValue = False
            End If
        End If

    End Sub


    ''' <summary>
    ''' Removes from g_pnlMain the value of every layout field whose prompt index contains "eod" or
    ''' "tnm".
    ''' </summary>
    Private Sub ClearEODTNMValues()

        Try
            For Each objRow As DataRow In objNAACCRLayout.Rows

                ' IndexOf is case-sensitive, so "tnm_clin" matches but "TNM_clin" does not.
                If objRow("FieldPromptIndex").ToString.IndexOf("eod") >= 0 Or objRow("FieldPromptIndex").ToString.IndexOf("tnm") >= 0 Then

                    Dim fldNum = CInt(objRow("FieldNumber"))

                    TNM9_Method.RemoveFieldValue(AbstractPlus.g_pnlMain, fldNum)

                End If
            Next

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.ClearEODTNMValues", ex.message, true)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Writes the first six characters of the CS version into field 2937, but only when this
    ''' control is a CS input and some CS input has changed.
    ''' </summary>
    Private Sub UpdateCSInput(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            If IsCSInputField(CInt(sender.tag)) = True And g_bCSInputChanged = True Then
                Dim strMsg = String.Empty

                ' Substring(0, 6) throws if the version string is shorter than six characters, and
                ' blnFireLostFocus is then left unset.
                UpdateAbstractFieldData(objCStage.getVersion.Substring(0, 6), "2937", False, False, "")

            End If

            blnFireLostFocus = True

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.UpdateCSInput", ex.message, true)
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' Clears a TextBox, RPCombobox or CheckBox, matched by exact type name. Any other control,
    ''' including subclasses, is left as it is.
    ''' </summary>
    Public Sub ResetField(ByVal ctl As Control)

        Try

            If ctl.GetType().FullName() = "System.Windows.Forms.TextBox" Then
                ctl.Text = String.Empty
            End If
            If ctl.GetType.FullName = "AbstractPlus.RPCombobox.RPCombobox" Then
                Dim rp As New AbstractPlus.RPCombobox.RPCombobox()
                DirectCast(ctl, AbstractPlus.RPCombobox.RPCombobox).SelectedIndex = -1
            End If
            If ctl.GetType.FullName = GetType(CheckBox).FullName Then
                DirectCast(ctl, CheckBox).CheckState = CheckState.Unchecked
            End If

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.ResetField", ex.message, true)
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Searches g_pnlMain recursively for controls named "3650" and then "3655". Non-blank text in
    ''' either returns True, and otherwise the function falls through to the Boolean default of
    ''' False.
    ''' </summary>
    Private Function IsStagingCalculated() As Boolean
        Try

            If g_pnlMain.Controls.Find("3650", True).Length > 0 Then
                If g_pnlMain.Controls.Find("3650", True)(0).Text.Trim.Length > 0 Then
                    Return True
                End If
            End If
            If g_pnlMain.Controls.Find("3655", True).Length > 0 Then
                If g_pnlMain.Controls.Find("3655", True)(0).Text.Trim.Length > 0 Then
                    Return True
                End If
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.IsStagingCalculated", ex.Message, True)
            Throw ex
        End Try

    End Function

    Public Sub DxYearChangeResetInputField(ByVal NewDxDate As String)
        Dim strNewDxDt As String
        Dim dResult As DialogResult
        Dim IntStageSchemaNumber As Integer
        strNewDxDt = String.Empty

        TNM_Method.IsTNMFieldsValueEntered()
        Try

            ' The argument must be a four-digit year, because the whole string is compared as a
            ' number. A parse failure is caught at the bottom, shown and logged, but not rethrown.
            Dim intNewDxdate = Integer.Parse(NewDxDate)
            If IsTNMFieldsValueEntered() Then
                ' Both prompts run only when TNM values have been entered. A year of 2015 reaches
                ' only this block, and 2016 reaches only the CS block.
                If intNewDxdate <= 2015 Then
                    dResult = MessageBox.Show("Year of Date of Diagnosis is no longer 2016 or later.  Directly entered and derived TNM values will be cleared" + vbCrLf + vbCrLf + "Would you like to clear all these fields?", "Clear and Re-code TNM Stage", MessageBoxButtons.YesNo)
                    ' No keeps the TNM entries, resets the NPCR-derived fields and leaves before
                    ' the CS block.
                    If dResult = System.Windows.Forms.DialogResult.No Then
                        TNM7_Method.ResetNPCRDerivedFields()
                        Exit Sub
                    Else
                        If dResult = System.Windows.Forms.DialogResult.Yes Then
                            ' The flag is held True during the reset so the leave handler does not
                            ' start recalculation.
                            TNM_IsResettingTNMValue = True
                            TNM7_ResetTNMInputField()
                            TNM_IsResettingTNMValue = False
                        End If
                    End If
                End If

                'Cs Version will be clear or reset
                If intNewDxdate >= 2016 Then


                    If MessageBox.Show("Year of Date of Diagnosis is no longer 2015 or earlier.  Collaborative Stage values will be cleared." + vbCrLf + vbCrLf + "Would you like to clear all these fields?", "Clear Collaborative Stage Values", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                        TNM_IsResettingTNMValue = True
                        Clear_InputField_CS()
                        ClearCS_Version_Values()
                        Clear_DerivedCSValues()
                        ' Setting this re-enables the default site-specific-factor path that
                        ' GotFocus runs for tags in the 2800–2930 ranges.
                        g_bGetDefaultSSF = True
                        TNM_IsResettingTNMValue = False
                    Else
                        'CS
                        TNM_IsResettingTNMValue = False
                        ResetNPCRDerivedFields()

                    End If
                    ' These flags and the schema number are updated whichever answer was given.
                    ' g_iSchemaNumber changes only when RetrieveSchemaNumber succeeds.
                    g_bProcessingDxDate = False
                    g_bPre2004NoCS = True
                    If RetrieveSchemaNumber(IntStageSchemaNumber) Then
                        g_iSchemaNumber = IntStageSchemaNumber
                    End If

                End If

            End If
        Catch ex As Exception
            MessageBox.Show("Problem found in DxYearChangeMsg", ex.Message)
            Logger.Log.Write("AbstractPlus\Abstract.DxYearChangeMsg", ex.Message, True)
        End Try

    End Sub


End Module
