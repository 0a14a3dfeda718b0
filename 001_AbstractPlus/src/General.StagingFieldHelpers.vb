' Reads, clears, defaults, enables and disables staging data-entry controls on the shared
' g_pnlMain panel. Each control is found by using its item number as the control name, optionally
' prefixed with "txt" or "cbo", and its companion button is named "btn" plus the number.
' GetFieldValue and RemoveFieldValue use the same lookup order and per-type handling, so a value
' cleared by one reads back empty through the other. TNMFieldSet uses a diagnosis year to switch
' whole groups of fields on or off through EnableField and DisableField. Failures are logged
' through Logger.Log.Write and rethrown, except in DisableField, which only logs them.
Imports System.IO
Imports System.Data.SqlClient
Imports AbstractPlus.BLL
Imports System.Text

Partial Module General

    ''' <summary>
    ''' Matches TNMType case-insensitively: "clinical" defaults item 3650, "pathological" defaults
    ''' item 3655, and any other text changes nothing. A Nothing TNMType fails at ToLower, and that
    ''' failure is logged and rethrown.
    ''' </summary>
    Public Sub SetDefaultValueForDerivedStageGroup(ByVal TNMType As String)
        Try

            If TNMType.ToLower = "clinical" Then
                SetDefaultValue(3650, "88")
            End If
            If TNMType.ToLower = "pathological" Then
                SetDefaultValue(3655, "88")
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem found in General.SetDefaultValueForStageGroup", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Public Sub SetDefaultValue(ByVal naaccrItemNumber As String, ByVal defaultValue As String)
        Dim ctrl As Control = Nothing
        Dim msg As String = String.Empty
        Try
            ' Looks only for a control named with the bare number, never the "txt"/"cbo" prefixed
            ' names that GetFieldValue tries. If no such control exists, nothing is written.
            If g_pnlMain.Controls.Find(naaccrItemNumber, True).Length > 0 Then
                ctrl = g_pnlMain.Controls.Find(naaccrItemNumber, True)(0)
            End If
            ' Comparing FullName demands the exact TextBox type, so a control derived from
            ' TextBox, or any combo, is left unchanged.
            If ctrl IsNot Nothing AndAlso ctrl.GetType().FullName = GetType(TextBox).FullName Then
                ctrl.Text = defaultValue
            End If

        Catch ex As Exception
            Logger.Log.Write("Problem found in General.SetDefaultValue", ex.Message, True)
            Throw ex
        End Try
    End Sub
    Public Sub RemoveFieldValue(ByVal fieldNAACCRNumber As Integer)
        Dim ctrl As Control = Nothing
        Try
            ' Tries "txt" plus the number first, then "cbo" plus the number, then the bare number,
            ' and uses the first match only. GetFieldValue uses this same order, so both methods
            ' act on the same control.
            If g_pnlMain.Controls.Find("txt" & fieldNAACCRNumber, True).Length > 0 Then
                ctrl = g_pnlMain.Controls.Find("txt" & fieldNAACCRNumber, True)(0)
            ElseIf g_pnlMain.Controls.Find("cbo" & fieldNAACCRNumber, True).Length > 0 Then
                ctrl = g_pnlMain.Controls.Find("cbo" & fieldNAACCRNumber, True)(0)
            ElseIf g_pnlMain.Controls.Find(fieldNAACCRNumber, True).Length > 0 Then
                ctrl = g_pnlMain.Controls.Find(fieldNAACCRNumber, True)(0)
            End If
            If ctrl IsNot Nothing Then
                If ctrl.GetType().FullName = GetType(TextBox).FullName Then
                    ctrl.Text = ""
                End If
                ' The index is reset only when an item is selected, so an unselected combo is left
                ' alone.
                If ctrl.GetType().FullName = GetType(ComboBox).FullName AndAlso CType(ctrl, ComboBox).SelectedIndex >= 0 Then
                    CType(ctrl, ComboBox).SelectedIndex = -1
                End If
                ' RPCombobox is recognised by its full type name. The exact ComboBox comparison
                ' above never matches it, even if it derives from ComboBox.
                If ctrl.GetType().FullName = "AbstractPlus.RPCombobox.RPCombobox" Then
                    Dim tmpCombo As New AbstractPlus.RPCombobox.RPCombobox()
                    tmpCombo = CType(ctrl, AbstractPlus.RPCombobox.RPCombobox)
                    ' With nothing selected, the typed text is cleared. Otherwise the selected
                    ' item's Value is blanked, which makes GetFieldValue's length test fail, so
                    ' the field then reads as "".
                    If tmpCombo.SelectedIndex = -1 Then
                        tmpCombo.SelectedText = ""
                    Else
                        If tmpCombo.SelectedItem.Value.ToString.Length > 0 Then
                            tmpCombo.SelectedItem.Value = ""
                        End If
                    End If
                End If
                If ctrl.GetType().FullName = GetType(MaskedTextBox).FullName Then
                    CType(ctrl, MaskedTextBox).Text = ""
                End If
                ' Buttons are matched but left unchanged.
                If ctrl.GetType().FullName = GetType(Button).FullName Then
                End If

            End If
        Catch ex As Exception
            Logger.Log.Write("Problem found in General.GetFieldValue", ex.Message, True)
            Throw ex
        End Try


    End Sub

    ''' <summary>
    ''' Returns "" when no control is found, when its type is none of those checked, or when a combo
    ''' has no usable selection.
    ''' </summary>
    Public Function GetFieldValue(ByVal fieldNAACCRNumber As Integer) As String
        Dim ctrl As Control = Nothing
        Dim fieldValue As String = String.Empty
        Try
            If g_pnlMain.Controls.Find("txt" & fieldNAACCRNumber, True).Length > 0 Then
                ctrl = g_pnlMain.Controls.Find("txt" & fieldNAACCRNumber, True)(0)
            ElseIf g_pnlMain.Controls.Find("cbo" & fieldNAACCRNumber, True).Length > 0 Then
                ctrl = g_pnlMain.Controls.Find("cbo" & fieldNAACCRNumber, True)(0)
            ElseIf g_pnlMain.Controls.Find(fieldNAACCRNumber, True).Length > 0 Then
                ctrl = g_pnlMain.Controls.Find(fieldNAACCRNumber, True)(0)
            End If
            If ctrl IsNot Nothing Then
                If ctrl.GetType().FullName = GetType(TextBox).FullName Then
                    fieldValue = ctrl.Text
                End If
                ' A plain ComboBox contributes only when an item is selected. The selected item is
                ' converted to String on assignment.
                If ctrl.GetType().FullName = GetType(ComboBox).FullName AndAlso CType(ctrl, ComboBox).SelectedIndex >= 0 Then
                    fieldValue = CType(ctrl, ComboBox).SelectedItem
                End If
                If ctrl.GetType().FullName = "AbstractPlus.RPCombobox.RPCombobox" Then
                    Dim tmpCombo As New AbstractPlus.RPCombobox.RPCombobox()
                    tmpCombo = CType(ctrl, AbstractPlus.RPCombobox.RPCombobox)
                    ' With no selection, the typed text is returned, e.g. "abc". With a selection,
                    ' the item's Value is returned only if it is non-empty, so a selected item
                    ' with an empty Value gives "".
                    If tmpCombo.SelectedIndex = -1 Then
                        fieldValue = tmpCombo.SelectedText
                    Else
                        If tmpCombo.SelectedItem.Value.ToString.Length > 0 Then
                            fieldValue = tmpCombo.SelectedItem.Value.ToString
                        End If
                    End If
                End If
                If ctrl.GetType().FullName = GetType(MaskedTextBox).FullName Then
                    fieldValue = CType(ctrl, MaskedTextBox).Text
                End If
                If ctrl.GetType().FullName = GetType(Button).FullName Then
                    fieldValue = ""
                End If
            End If
            Return fieldValue
        Catch ex As Exception
            Logger.Log.Write("Problem found in General.GetFieldValue", ex.Message, True)
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Searches g_pnlMain first and falls back to AbstractPlusMain.pnlText only when the name is
    ''' not found there. A missing button is logged but does not raise an error.
    ''' </summary>
    Public Sub EnableField(ByVal strFieldNum As String)
        Dim txtX As Control = Nothing
        Try

            With g_pnlMain
                If .Controls.Find(strFieldNum, True).Length > 0 Then
                    ' For 3650 and 3655 the field control is set disabled even here, so only their
                    ' "btn" companion becomes usable.
                    If strFieldNum = "3650" Or strFieldNum = "3655" Then
                        txtX = .Controls.Find(strFieldNum, True)(0)
                        txtX.Enabled = False
                    Else
                        txtX = .Controls.Find(strFieldNum, True)(0)
                        txtX.Enabled = True
                    End If
                    ' These comparisons convert strFieldNum to a number. Items 930 and 990 never
                    ' have a button enabled.
                    If strFieldNum <> 930 And strFieldNum <> 990 Then
                        If .Controls.Find(String.Format("btn{0}", strFieldNum), True).Length > 0 Then
                            txtX = .Controls.Find(String.Format("btn{0}", strFieldNum), True)(0)
                            txtX.Enabled = True
                        Else
                            Logger.Log.Write("AbstractPlus\General.EnableField", "Control Not Found " & String.Format("btn{0}", strFieldNum), True)
                        End If
                    End If
                ElseIf AbstractPlusMain.pnlText.Controls.Find(strFieldNum, True).Length > 0 Then
                    ' On pnlText there is no button handling, and 3650/3655 are left in whatever
                    ' state they had.
                    txtX = AbstractPlusMain.pnlText.Controls.Find(strFieldNum, True)(0)
                    If strFieldNum <> 3655 And strFieldNum <> 3650 Then
                        txtX.Enabled = True
                    End If
                End If
            End With
      
        Catch ex As Exception
            Logger.Log.Write("Problem occurred  in General.DisableField" & vbNewLine & "Field Number: " & strFieldNum, ex.Message, True)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' For most numbers both the field and its button are disabled. For the listed numbers only the
    ''' button is disabled. Errors are logged and not rethrown, unlike in EnableField.
    ''' </summary>
    Public Sub DisableField(ByVal strFieldNum As String)
        Try
            With g_pnlMain
                If .Controls.Find(strFieldNum, True).Length > 0 Then
                    ' For these numbers the field control's Enabled state is left as it was and
                    ' only the companion button is turned off.
                    If strFieldNum = "880" Or _
                       strFieldNum = "870" Or _
                       strFieldNum = "880" Or _
                       strFieldNum = "890" Or _
                       strFieldNum = "900" Or _
                       strFieldNum = "910" Or _
                       strFieldNum = "920" Or _
                       strFieldNum = "940" Or _
                       strFieldNum = "950" Or _
                       strFieldNum = "960" Or _
                       strFieldNum = "970" Or _
                       strFieldNum = "980" Or _
                       strFieldNum = "990" Or _
                       strFieldNum = "3650" Or _
                       strFieldNum = "3655" Then
                        ' Item 990 is in the list but has no button touched, so disabling it
                        ' changes nothing on g_pnlMain.
                        If strFieldNum <> 990 Then
                            If .Controls.Find(String.Format("btn{0}", strFieldNum), True).Length > 0 Then
                                .Controls.Find(String.Format("btn{0}", strFieldNum), True)(0).Enabled = False
                            Else
                                Logger.Log.Write("AbstractPlus\General.DisableField", "Control Not Found " & String.Format("btn{0}", strFieldNum), True)
                            End If
                        End If
                    Else
                        Dim txtX As Control = .Controls.Find(strFieldNum, True)(0)
                        txtX.Enabled = False
                        ' The check uses the control's trimmed Name rather than strFieldNum. A
                        ' control named "930" keeps its button state.
                        If txtX.Name.Trim <> "930" Then
                            If .Controls.Find(String.Format("btn{0}", strFieldNum), True).Length > 0 Then
                                .Controls.Find(String.Format("btn{0}", strFieldNum), True)(0).Enabled = False
                            Else
                                Logger.Log.Write("AbstractPlus\General.DisableField", "Control Not Found " & String.Format("btn{0}", strFieldNum), True)
                            End If
                        End If
                    End If
                ElseIf AbstractPlusMain.pnlText.Controls.Find(strFieldNum, True).Length > 0 Then
                    ' The fallback panel has no button handling; only the field itself is
                    ' disabled.
                    Dim textField As Control = AbstractPlusMain.pnlText.Controls.Find(strFieldNum, True)(0)
                    textField.Enabled = False
                End If
            End With

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\General.DisableField " & String.Format("btn{0}", strFieldNum), ex.Message, True)
        End Try
    End Sub
    
    ''' <summary>
    ''' DxDate is parsed with CDbl and compared as a year, so non-numeric text throws, and that is
    ''' logged and rethrown. Every group is skipped when objAppConfig.EnableCSFor2016 is set.
    ''' </summary>
    Public Sub TNMFieldSet(ByVal DxDate As String)
        Try
            Dim csTNM As Integer() = {2800, 2810, 2820, 2830, 2840, 2850, 2860}
            If Not objAppConfig.EnableCSFor2016 Then
                For Each fieldNumber As Integer In csTNM
                    If Not (objAppConfig.EnableCSFor2016) Then
                        ' Years of 2018 or later and years 2016–2017 both disable these fields;
                        ' only years before 2016 enable them.
                        If CDbl(DxDate) >= 2018 Then
                            DisableField(fieldNumber)
                        ElseIf (CDbl(DxDate) >= 2016) And (CDbl(DxDate) < 2018) Then
                            DisableField(fieldNumber)
                        Else
                            EnableField(fieldNumber)
                        End If
                    End If

                Next
            End If

            Dim stageGrouping As Integer() = {880, 890, 900, 910, 920, 930, 940, 950, 960, 970, 980, 990, 980, 3845, 3859, 3926, 3927, 3928}
            If Not (objAppConfig.EnableCSFor2016) Then
                For Each fieldNumber As Integer In stageGrouping
                    ' For 2018 or later the stage-group fields are left in their current state.
                    ' For 2016–2017 they are enabled, and before 2016 they are disabled.
                    If CDbl(DxDate) >= 2018 Then

                    ElseIf (CDbl(DxDate) >= 2016) And (CDbl(DxDate) < 2018) Then
                        EnableField(fieldNumber)
                    Else
                        DisableField(fieldNumber)
                    End If
                Next
            End If

            Dim pc As Integer() = {2940, 2950, 2960, 2970, 2980, 2990, 3000, 3400, 3402, 3410, 3412, 3420, 3422, 3430, 3020, 3050, 3020, 3050}
            If Not (objAppConfig.EnableCSFor2016) Then
                For Each fieldNumber As Integer In pc
                    ' For example, DxDate "2017" disables these fields and "2015" enables them,
                    ' while "2019" leaves them unchanged.
                    If CDbl(DxDate) >= 2018 Then

                    ElseIf (CDbl(DxDate) >= 2016) And (CDbl(DxDate) < 2018) Then
                        DisableField(fieldNumber)
                    Else
                        EnableField(fieldNumber)
                    End If
                Next

                ' This block sits inside the preceding If, so it runs under the same configuration
                ' check. For 2016–2017, EnableField enables only the buttons of 3650/3655, and
                ' before 2016 DisableField turns those buttons off.
                Dim naaccrNumber As Integer() = {3650, 3655}

                If Not (objAppConfig.EnableCSFor2016) Then
                    For Each fieldNumber As Integer In naaccrNumber
                        If CDbl(DxDate) >= 2018 Then

                        ElseIf (CDbl(DxDate) >= 2016) And (CDbl(DxDate) < 2018) Then
                            EnableField(fieldNumber)
                        Else
                            DisableField(fieldNumber)
                        End If

                    Next
                End If

            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred  in General.DisableForDx2016", ex.Message, True)
            Throw ex
        End Try

    End Sub
  
    ''' <summary>
    ''' Returns True if any of items 940, 890 or 900 on g_pnlMain holds non-blank text. Through msg
    ''' it reports a line for each of them that was found but left blank.
    ''' </summary>
    Private Function IsReadyForPathTNM(ByRef msg As String)
        Dim ctrl As Control
        Dim msgSb As New Text.StringBuilder
        Dim isPathTNM As Boolean
        Try
            ' A field that is missing from the panel adds neither a message nor a True result.
            If g_pnlMain.Controls.Find(940, True).Length > 0 Then
                ctrl = g_pnlMain.Controls.Find(940, True)(0)
                If ctrl IsNot Nothing Then
                    If ctrl.Text.Trim.Length > 0 Then
                        isPathTNM = True
                    Else
                        msgSb.Append(vbNewLine & "TNM Path T")
                    End If
                End If
            End If
            If g_pnlMain.Controls.Find(890, True).Length > 0 Then
                ctrl = g_pnlMain.Controls.Find(890, True)(0)
                If ctrl IsNot Nothing Then
                    If ctrl.Text.Trim.Length > 0 Then
                        isPathTNM = True
                    Else
                        msgSb.Append(vbNewLine & "TNM Path N")
                    End If
                End If
            End If
            If g_pnlMain.Controls.Find(900, True).Length > 0 Then
                ctrl = g_pnlMain.Controls.Find(900, True)(0)
                If ctrl IsNot Nothing Then
                    If ctrl.Text.Trim.Length > 0 Then
                        isPathTNM = True
                    Else
                        msgSb.Append(vbNewLine & "TNM Path M")
                    End If
                End If
            End If
            ' msg is always overwritten. It is "" when all three are filled or all three are
            ' absent, and each entry begins with a newline.
            msg = msgSb.ToString
            Return isPathTNM
        Catch ex As Exception
            Logger.Log.Write("Problem occurred  in General.IsReadyForPathTNM", ex.Message, True)
            Throw ex
        End Try
    End Function

End Module
