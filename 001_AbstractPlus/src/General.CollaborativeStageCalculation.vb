' Runs the collaborative staging calculation for the current abstract and records its results.
' Input values are read from abstract fields by item number and packed into fixed-width character
' arrays on the shared objCStage data card. The card is handed back to objCStage for computing and
' then read again. Results are shown in the CSResults dialog and written back to abstract fields,
' depending on which bits of g_iCSCalculation are set: 4 for AJCC, 1 for SEER 1997 and 2 for SEER
' 2000. Invalid or missing input jumps to the ReturnBlanks label, which clears the selected
' outputs. DatePadUnknowns is a separate helper that builds a date-padding expression string.
Imports AbstractPlus.InterOp
Imports AbstractPlus.Logger

Partial Module General

    ''' <summary>
    ''' The order of work is: hide the popup, check the diagnosis year, fill the data card, compute,
    ''' show the results, and then write the stored results back. Every exit that ends in the
    ''' ReturnBlanks label leaves the staging version fields untouched and never opens the results
    ''' dialog.
    ''' </summary>
    Public Sub csCalculateValues()
        Try
            ' Any visible message popup is hidden first, so it does not sit alongside the message
            ' boxes or the modal results dialog that may follow.
            g_MessagePopup = PopUpMessage.GetSingleton

            If g_MessagePopup.Visible = True Then
                g_MessagePopup.Hide()
            End If

            ' Field 390 holds the diagnosis date. Only its first four characters are used, and
            ' they are read as the year.
            Dim strDXDate As String = GetAbstractValues("390", True, True)
            Dim lDxYear As Integer
            Dim i As Integer
            Dim objDataCard As CStage.tDatacard

            If String.IsNullOrEmpty(strDXDate) Then
                ''must have a valid diagnosis date
                If g_bShowMsgs Then
                    MessageBox.Show(My.Resources.DXDateMissingCSCal, My.Resources.DXDateMissingCSCalTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                GoTo ReturnBlanks
            End If

            ' For example, "20091215" gives 2009. A date shorter than four characters makes
            ' Substring throw, and a non-numeric year makes CInt throw. Both land in the Catch
            ' block, which logs and rethrows.
            lDxYear = CInt(strDXDate.Substring(0, 4))

            ' Years 2018 and later exit at once. The box is shown even when g_bShowMsgs is off,
            ' and no output fields are cleared on this path.
            If lDxYear >= 2018 Then
                MessageBox.Show("AJCC-6 and 7 derivation is NOT applicable for " _
                                    & vbCrLf & "Date of Diagnosis >= " & lDxYear, "Deriving AJCC", MessageBoxButtons.OK)
                Exit Sub
            End If

            ''must have a valid diagnosis date
            If lDxYear < 2004 Or lDxYear = 9999 Then
                If g_bShowMsgs Then
                    MessageBox.Show(My.Resources.InvalidDXDate, My.Resources.InvalidDXDateTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                ' Years before 2004 clear the selected outputs rather than leaving stale derived
                ' values in place.
                GoTo ReturnBlanks
            End If

            ' The card is reset on objCStage and then copied into a local variable. The local copy
            ' is filled below and assigned back to objCStage.DataCard before computing.
            objCStage.InitalizeDataCard()
            objDataCard = objCStage.DataCard

            With objDataCard
                ' Each multi-character input is right-padded with spaces to its fixed width. For
                ' example, an age of "65" becomes the three characters "65 ". PadRight never
                ' truncates, so a longer value produces a longer array.
                .age = GetAbstractValues("230", True, True).PadRight(3).ToCharArray
                .site = GetAbstractValues("400", True, True).PadRight(5).ToCharArray
                .hist = GetAbstractValues("522", True, True).PadRight(4).ToCharArray
                ' Field 390 is read again here. The earlier checks already guarantee it has at
                ' least four characters, so Substring cannot fail at this point.
                .diagnosis_year = GetAbstractValues("390", True, True).Substring(0, 4).PadRight(4).ToCharArray

                .csver_original = GetAbstractValues("2935", True, True).PadRight(6).ToCharArray
                ' Single-character inputs fall back to one space when empty. IIf evaluates both
                ' branches, so the field is read twice. CType then keeps only the first character
                ' of the chosen string.
                .behav = CType(IIf(String.IsNullOrEmpty(GetAbstractValues("523", True, True)) = True, Space(1), GetAbstractValues("523", True, True)), Char)

                .grade = CType(IIf(String.IsNullOrEmpty(GetAbstractValues("440", True, True)) = True, Space(1), GetAbstractValues("440", True, True)), Char)

                .lvi = CType(IIf(String.IsNullOrEmpty(GetAbstractValues("1182", True, True)) = True, Space(1), GetAbstractValues("1182", True, True)), Char)
                .tsize = GetAbstractValues("2800", True, True).PadRight(3).ToCharArray
                .ext = GetAbstractValues("2810", True, True).PadRight(3).ToCharArray
                .exteval = CType(IIf(String.IsNullOrEmpty(GetAbstractValues("2820", True, True)) = True, Space(1), GetAbstractValues("2820", True, True)), Char)
                .nodeseval = CType(IIf(String.IsNullOrEmpty(GetAbstractValues("2840", True, True)) = True, Space(1), GetAbstractValues("2840", True, True)), Char)
                .metseval = CType(IIf(String.IsNullOrEmpty(GetAbstractValues("2860", True, True)) = True, Space(1), GetAbstractValues("2860", True, True)), Char)
                .mets = GetAbstractValues("2850", True, True).PadRight(2).ToCharArray
                .nodes = GetAbstractValues("2830", True, True).PadRight(3).ToCharArray

                .lnexam = GetAbstractValues("830", True, True).PadRight(2).ToCharArray
                .lnpos = GetAbstractValues("820", True, True).PadRight(2).ToCharArray
                ' Factors 1 to 6 come from fields 2880 to 2930 in steps of ten. Factors 7 to 25
                ' come from the consecutive fields 2861 to 2879.
                .ssf1 = GetAbstractValues("2880", True, True).PadRight(3).ToCharArray
                .ssf2 = GetAbstractValues("2890", True, True).PadRight(3).ToCharArray
                .ssf3 = GetAbstractValues("2900", True, True).PadRight(3).ToCharArray
                .ssf4 = GetAbstractValues("2910", True, True).PadRight(3).ToCharArray
                .ssf5 = GetAbstractValues("2920", True, True).PadRight(3).ToCharArray
                .ssf6 = GetAbstractValues("2930", True, True).PadRight(3).ToCharArray
                .ssf7 = GetAbstractValues("2861", True, True).PadRight(3).ToCharArray
                .ssf8 = GetAbstractValues("2862", True, True).PadRight(3).ToCharArray
                .ssf9 = GetAbstractValues("2863", True, True).PadRight(3).ToCharArray
                .ssf10 = GetAbstractValues("2864", True, True).PadRight(3).ToCharArray
                .ssf11 = GetAbstractValues("2865", True, True).PadRight(3).ToCharArray
                .ssf12 = GetAbstractValues("2866", True, True).PadRight(3).ToCharArray
                .ssf13 = GetAbstractValues("2867", True, True).PadRight(3).ToCharArray
                .ssf14 = GetAbstractValues("2868", True, True).PadRight(3).ToCharArray
                .ssf15 = GetAbstractValues("2869", True, True).PadRight(3).ToCharArray
                .ssf16 = GetAbstractValues("2870", True, True).PadRight(3).ToCharArray
                .ssf17 = GetAbstractValues("2871", True, True).PadRight(3).ToCharArray
                .ssf18 = GetAbstractValues("2872", True, True).PadRight(3).ToCharArray
                .ssf19 = GetAbstractValues("2873", True, True).PadRight(3).ToCharArray
                .ssf20 = GetAbstractValues("2874", True, True).PadRight(3).ToCharArray
                .ssf21 = GetAbstractValues("2875", True, True).PadRight(3).ToCharArray
                .ssf22 = GetAbstractValues("2876", True, True).PadRight(3).ToCharArray
                .ssf23 = GetAbstractValues("2877", True, True).PadRight(3).ToCharArray
                .ssf24 = GetAbstractValues("2878", True, True).PadRight(3).ToCharArray
                .ssf25 = GetAbstractValues("2879", True, True).PadRight(3).ToCharArray
            End With

            ' Site and histology are both required. Each must contain something other than spaces
            ' once trimmed, or the computation is skipped and the outputs are cleared.
            If Not String.IsNullOrEmpty(New String(objDataCard.site).Trim()) And Not String.IsNullOrEmpty(New String(objDataCard.hist).Trim()) Then
                objCStage.DataCard = objDataCard
                ' The computation works on the card held by objCStage, which is why the card is
                ' assigned before this call and read back after it.
                objCStage.ComputeCollaborativeStaging()
                objDataCard = objCStage.DataCard
            Else
                If g_bShowMsgs Then
                    MessageBox.Show(My.Resources.MissingCSRequiredValues, My.Resources.DXDateMissingCSCalTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                GoTo ReturnBlanks
            End If

            '' Display results form
            Dim sMessage As String

            ' The first six characters of the engine version are shown on the form. The label text
            ' then becomes the value written to fields 2935, 2936 and 2937.
            CSResults.lblCSVerNum.Text = objCStage.getVersion.Substring(0, 6) ' set CS version number
            With CSResults
                .txtAJCC.Text = ""
                .txtAJCC7.Text = ""
                .txtSEER1997.Text = ""
                .txtSEER2000.Text = ""
                .txtMessage.Text = ""

                ' Field 2935 is written only when it is still empty, so an existing value there is
                ' kept. Field 2937 is written only when the staging input has changed. Field 2936
                ' is overwritten on every successful run.
                If String.IsNullOrEmpty(GetAbstractValues("2935", True, False)) Then
                    UpdateAbstractFieldData(.lblCSVerNum.Text, "2935", False, False, "")
                End If
                If g_bCSInputChanged Then
                    UpdateAbstractFieldData(.lblCSVerNum.Text, "2937", False, False, "")
                End If
                UpdateAbstractFieldData(.lblCSVerNum.Text, "2936", False, False, "")

                ' Bit 4 selects AJCC output. For example, g_iCSCalculation = 5 selects AJCC and
                ' SEER 1997 but not SEER 2000.
                If (g_iCSCalculation And 4) <> 0 Then
                    .chkAJCC.Checked = True
                    ' The display text is built for T, then N, then M. Each one gets its
                    ' descriptor characters up to the first null, then its code characters up to
                    ' the first null, then one space at that null. If a code array has no null, no
                    ' space is added. For example, a descriptor "p" with the code "T2" and a
                    ' trailing null gives "pT2 ". A blank component adds five spaces instead.
                    If Not isBlank(objDataCard.t) Then
                        ' New String(Nothing) is the empty string. An absent descriptor array
                        ' therefore skips the loop, while a descriptor made only of nulls enters
                        ' the loop and exits it on the first character.
                        If New String(objDataCard.tdescr) <> New String(Nothing) Then
                            For i = 0 To UBound(objDataCard.tdescr)
                                If objDataCard.tdescr.GetValue(i) = Nothing Then Exit For
                                .txtAJCC.Text = .txtAJCC.Text & CType((objDataCard.tdescr.GetValue(i)), String)
                            Next i
                        End If
                        For i = 0 To UBound(objDataCard.t)
                            If objDataCard.t.GetValue(i) = Nothing Then
                                .txtAJCC.Text = .txtAJCC.Text & " "
                                Exit For
                            End If
                            .txtAJCC.Text = .txtAJCC.Text & CType((objDataCard.t.GetValue(i)), String)
                        Next i
                    Else
                        ' Assigning here rather than appending is harmless, because the text box
                        ' was cleared just above and T is the first part written.
                        .txtAJCC.Text = Space(5)
                    End If
                    If Not isBlank(objDataCard.n) Then
                        If New String(objDataCard.ndescr) <> New String(Nothing) Then
                            For i = 0 To UBound(objDataCard.ndescr)
                                If objDataCard.ndescr.GetValue(i) = Nothing Then Exit For
                                .txtAJCC.Text = .txtAJCC.Text & CType((objDataCard.ndescr.GetValue(i)), String)
                            Next i
                        End If
                        For i = 0 To UBound(objDataCard.n)
                            If objDataCard.n.GetValue(i) = Nothing Then
                                .txtAJCC.Text = .txtAJCC.Text & " "
                                Exit For
                            End If
                            .txtAJCC.Text = .txtAJCC.Text & CType((objDataCard.n.GetValue(i)), String)
                        Next i
                    Else
                        .txtAJCC.Text = .txtAJCC.Text & Space(5)
                    End If
                    If Not isBlank(objDataCard.m) Then
                        If New String(objDataCard.mdescr) <> New String(Nothing) Then
                            For i = 0 To UBound(objDataCard.mdescr)
                                If objDataCard.mdescr.GetValue(i) = Nothing Then Exit For
                                .txtAJCC.Text = .txtAJCC.Text & CType((objDataCard.mdescr.GetValue(i)), String)
                            Next i
                        End If
                        For i = 0 To UBound(objDataCard.m)
                            If objDataCard.m.GetValue(i) = Nothing Then
                                .txtAJCC.Text = .txtAJCC.Text & " "
                                Exit For
                            End If
                            .txtAJCC.Text = .txtAJCC.Text & CType((objDataCard.m.GetValue(i)), String)
                        Next i
                    Else
                        .txtAJCC.Text = .txtAJCC.Text & Space(5)
                    End If
                    ' The stage group is appended directly after the M part, with no separator of
                    ' its own.
                    If New String(objDataCard.ajcc) <> New String(Nothing) Then
                        For i = 0 To UBound(objDataCard.ajcc)
                            If objDataCard.ajcc.GetValue(i) = Nothing Then Exit For
                            .txtAJCC.Text = .txtAJCC.Text & CType((objDataCard.ajcc.GetValue(i)), String)
                        Next i
                    End If

                    ' AJCC-7 text is built the same way, but only for diagnosis years 2010 and
                    ' later. Earlier years leave the box empty.
                    If lDxYear >= 2010 Then
                        If Not isBlank(objDataCard.ajcc7_t) Then
                            If New String(objDataCard.ajcc7_tdescr) <> New String(Nothing) Then
                                For i = 0 To UBound(objDataCard.ajcc7_tdescr)
                                    If objDataCard.ajcc7_tdescr.GetValue(i) = Nothing Then Exit For
                                    .txtAJCC7.Text = .txtAJCC7.Text & CType((objDataCard.ajcc7_tdescr.GetValue(i)), String)
                                Next i
                            End If
                            For i = 0 To UBound(objDataCard.ajcc7_t)
                                If objDataCard.ajcc7_t.GetValue(i) = Nothing Then
                                    .txtAJCC7.Text = .txtAJCC7.Text & " "
                                    Exit For
                                End If
                                .txtAJCC7.Text = .txtAJCC7.Text & CType((objDataCard.ajcc7_t.GetValue(i)), String)
                            Next i
                        Else
                            .txtAJCC7.Text = Space(5)
                        End If
                        If Not isBlank(objDataCard.ajcc7_n) Then
                            If New String(objDataCard.ajcc7_ndescr) <> New String(Nothing) Then
                                For i = 0 To UBound(objDataCard.ajcc7_ndescr)
                                    If objDataCard.ajcc7_ndescr.GetValue(i) = Nothing Then Exit For
                                    .txtAJCC7.Text = .txtAJCC7.Text & CType((objDataCard.ajcc7_ndescr.GetValue(i)), String)
                                Next i
                            End If
                            For i = 0 To UBound(objDataCard.ajcc7_n)
                                If objDataCard.ajcc7_n.GetValue(i) = Nothing Then
                                    .txtAJCC7.Text = .txtAJCC7.Text & " "
                                    Exit For
                                End If
                                .txtAJCC7.Text = .txtAJCC7.Text & CType((objDataCard.ajcc7_n.GetValue(i)), String)
                            Next i
                        Else
                            .txtAJCC7.Text = .txtAJCC7.Text & Space(5)
                        End If
                        If Not isBlank(objDataCard.ajcc7_m) Then
                            If New String(objDataCard.ajcc7_mdescr) <> New String(Nothing) Then
                                For i = 0 To UBound(objDataCard.ajcc7_mdescr)
                                    If objDataCard.ajcc7_mdescr.GetValue(i) = Nothing Then Exit For
                                    .txtAJCC7.Text = .txtAJCC7.Text & CType((objDataCard.ajcc7_mdescr.GetValue(i)), String)
                                Next i
                            End If
                            For i = 0 To UBound(objDataCard.ajcc7_m)
                                If objDataCard.ajcc7_m.GetValue(i) = Nothing Then
                                    .txtAJCC7.Text = .txtAJCC7.Text & " "
                                    Exit For
                                End If
                                .txtAJCC7.Text = .txtAJCC7.Text & CType((objDataCard.ajcc7_m.GetValue(i)), String)
                            Next i
                        Else
                            .txtAJCC7.Text = .txtAJCC7.Text & Space(5)
                        End If
                        If New String(objDataCard.ajcc7_stage) <> New String(Nothing) Then
                            For i = 0 To UBound(objDataCard.ajcc7_stage)
                                If objDataCard.ajcc7_stage.GetValue(i) = Nothing Then Exit For
                                .txtAJCC7.Text = .txtAJCC7.Text & CType((objDataCard.ajcc7_stage.GetValue(i)), String)
                            Next i
                        End If
                    Else
                        .txtAJCC7.Text = String.Empty
                    End If
                Else
                    ' When AJCC is not selected, both AJCC boxes are emptied and the check box is
                    ' cleared, so the form reflects the current selection.
                    .chkAJCC.Checked = False
                    .txtAJCC.Text = String.Empty
                    .txtAJCC7.Text = String.Empty
                End If
                If (g_iCSCalculation And 1) <> 0 Then
                    .chkSEER97.Checked = True
                    ' The SEER results are shown as their full character arrays, without trimming.
                    .txtSEER1997.Text = New String(objDataCard.ss77)
                Else
                    .chkSEER97.Checked = False
                    .txtSEER1997.Text = String.Empty
                End If
                If (g_iCSCalculation And 2) <> 0 Then
                    .chkSEER2000.Checked = True
                    .txtSEER2000.Text = New String(objDataCard.ss2000)
                Else
                    .chkSEER2000.Checked = False
                    .txtSEER2000.Text = String.Empty
                End If

                ' The engine's message buffer is converted to text. Null characters are handled by
                ' TrimNullChars before the text is used.
                sMessage = New String(objDataCard.messages)
                TrimNullChars(sMessage)
                If g_bShowMsgs = True Then
                    ' The message box is filled only when the engine reports a nonzero error code.
                    ' SummarizeErrorCode receives the code, the calculation selection and the raw
                    ' message text.
                    If objDataCard.ErrorCode <> 0 Then
                        sMessage = objCStage.SummarizeErrorCode(objDataCard.ErrorCode, g_iCSCalculation, sMessage)
                        .txtMessage.Text = sMessage
                    End If
                    ' The dialog is modal, so the write-back below happens only after the user
                    ' closes it. With g_bShowMsgs off, the form is filled but never shown, and the
                    ' results are still saved.
                    .ShowDialog(AbstractPlusMDI)
                End If
            End With

            ' The stored forms of the AJCC results go to fields 2940 to 3000. Field 3030 is set to
            ' "1" as a marker that AJCC values were derived.
            If (g_iCSCalculation And 4) <> 0 Then
                UpdateAbstractFieldData(New String(objDataCard.stor_t), "2940", False, True, "")
                UpdateAbstractFieldData(New String(objDataCard.stor_tdescr), "2950", False, True, "")
                UpdateAbstractFieldData(New String(objDataCard.stor_n), "2960", False, True, "")
                UpdateAbstractFieldData(New String(objDataCard.stor_ndescr), "2970", False, True, "")
                UpdateAbstractFieldData(New String(objDataCard.stor_m), "2980", False, True, "")
                UpdateAbstractFieldData(New String(objDataCard.stor_mdescr), "2990", False, True, "")
                UpdateAbstractFieldData(New String(objDataCard.stor_ajcc), "3000", False, True, "")
                ' AJCC-7 storage fields 3400 to 3430 are filled only for 2010 and later. For
                ' earlier years they are blanked, so no stale values remain.
                If lDxYear >= 2010 Then
                    UpdateAbstractFieldData(New String(objDataCard.stor_ajcc7_t), "3400", False, True, "")
                    UpdateAbstractFieldData(New String(objDataCard.stor_ajcc7_tdescr), "3402", False, True, "")
                    UpdateAbstractFieldData(New String(objDataCard.stor_ajcc7_n), "3410", False, True, "")
                    UpdateAbstractFieldData(New String(objDataCard.stor_ajcc7_ndescr), "3412", False, True, "")
                    UpdateAbstractFieldData(New String(objDataCard.stor_ajcc7_m), "3420", False, True, "")
                    UpdateAbstractFieldData(New String(objDataCard.stor_ajcc7_mdescr), "3422", False, True, "")
                    UpdateAbstractFieldData(New String(objDataCard.stor_ajcc7_stage), "3430", False, True, "")
                Else
                    UpdateAbstractFieldData(String.Empty, "3400", False, True, "")
                    UpdateAbstractFieldData(String.Empty, "3402", False, True, "")
                    UpdateAbstractFieldData(String.Empty, "3410", False, True, "")
                    UpdateAbstractFieldData(String.Empty, "3412", False, True, "")
                    UpdateAbstractFieldData(String.Empty, "3420", False, True, "")
                    UpdateAbstractFieldData(String.Empty, "3422", False, True, "")
                    UpdateAbstractFieldData(String.Empty, "3430", False, True, "")
                End If

                UpdateAbstractFieldData("1", "3030", False, True, "")
            Else
                UpdateAbstractFieldData(String.Empty, "2940", False, True, "")
                UpdateAbstractFieldData(String.Empty, "2950", False, True, "")
                UpdateAbstractFieldData(String.Empty, "2960", False, True, "")
                UpdateAbstractFieldData(String.Empty, "2970", False, True, "")
                UpdateAbstractFieldData(String.Empty, "2980", False, True, "")
                UpdateAbstractFieldData(String.Empty, "2990", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3000", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3400", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3402", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3410", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3412", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3420", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3422", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3430", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3030", False, True, "")
            End If

            ' The SEER 1997 result goes to field 3010. Its marker, field 3040, is set only when
            ' the stored value is still non-empty after null characters are trimmed. If the result
            ' is empty, the marker is left as it was.
            If (g_iCSCalculation And 1) <> 0 Then
                UpdateAbstractFieldData(New String(objDataCard.stor_ss77), "3010", False, True, "")
                If Not String.IsNullOrEmpty(TrimNullChars(New String(objDataCard.stor_ss77))) Then
                    UpdateAbstractFieldData("1", "3040", False, False, "")
                End If
            Else
                UpdateAbstractFieldData(String.Empty, "3010", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3040", False, True, "")
            End If
            ' SEER 2000 follows the same pattern with fields 3020 and 3050.
            If (g_iCSCalculation And 2) <> 0 Then
                UpdateAbstractFieldData(New String(objDataCard.stor_ss2000), "3020", False, True, "")
                If Not String.IsNullOrEmpty(TrimNullChars(New String(objDataCard.stor_ss2000))) Then
                    UpdateAbstractFieldData("1", "3050", False, False, "")
                End If
            Else
                UpdateAbstractFieldData(String.Empty, "3020", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3050", False, True, "")
            End If

            ' This exit keeps the successful path from falling through into the blanking block
            ' below.
            Exit Sub

' This block is reached only by GoTo from the validation failures. It clears just the outputs
' whose bits are selected, and unselected outputs keep their values. The successful path, by
' contrast, also clears the unselected outputs.
ReturnBlanks:
            If (g_iCSCalculation And 4) <> 0 Then
                UpdateAbstractFieldData(String.Empty, "2940", False, True, "")
                UpdateAbstractFieldData(String.Empty, "2950", False, True, "")
                UpdateAbstractFieldData(String.Empty, "2960", False, True, "")
                UpdateAbstractFieldData(String.Empty, "2970", False, True, "")
                UpdateAbstractFieldData(String.Empty, "2980", False, True, "")
                UpdateAbstractFieldData(String.Empty, "2990", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3000", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3400", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3402", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3410", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3412", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3420", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3422", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3430", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3030", False, True, "")
            End If
            If (g_iCSCalculation And 1) <> 0 Then
                UpdateAbstractFieldData(String.Empty, "3010", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3040", False, True, "")
            End If
            If (g_iCSCalculation And 2) <> 0 Then
                UpdateAbstractFieldData(String.Empty, "3020", False, True, "")
                UpdateAbstractFieldData(String.Empty, "3050", False, True, "")
            End If

        Catch ex As Exception
            ' The exception is logged under this routine's name and rethrown, so the caller still
            ' sees the failure.
            Log.Write("Problem occurred in General.csCalculateValues", ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Returns expression text to be evaluated elsewhere; it does not evaluate any date itself. For
    ''' a Field of DxDate, a six-character value gets "01" appended and a four-character value gets
    ''' "0101" appended, giving eight characters in both cases. Values of any other length are
    ''' returned unchanged. Field is inserted verbatim in three places, so it must already be a
    ''' valid column name or expression.
    ''' </summary>
    Public Function DatePadUnknowns(Field As String) As String

        Try
            ' For example, with Field = D the result is IIF(len(D) = 6, D+'01', IIF(len(D) = 4,
            ' D+'0101',D)).
            DatePadUnknowns = "IIF(len(" & Field & ") = 6, " & Field & "+'01', IIF(len(" & Field & ") = 4, " & Field & "+'0101'," & Field & "))"
        Catch ex As Exception
            ' Any failure is logged under this function's name and then rethrown to the caller.
            Log.Write("Problem occurred in General.DatePadUnknowns", ex.Message, True)
            Throw ex
        End Try

    End Function
End Module
