Imports System.Text

Partial Module TNM7_Method

    ''' <summary>
    ''' Resets the clinical fields 940–980, the pathological fields 880–920, and 930, 990, 1060,
    ''' 3650 and 3655.
    ''' </summary>
    Public Sub TNM7_ResetTNMInputField()
        Try
            ' The flag is raised before the first ResetField call and lowered after the last one,
            ' so it brackets every reset below.
            TNM_IsResettingTNMValue = True

            ' Find searches nested controls by name and returns an empty array when none match. A
            ' field absent from the screen is skipped, and only the first match is reset.
            If GlobalVariables.g_pnlMain.Controls.Find(CStr(940), True).Length > 0 Then
                ' Find runs twice for each field, once for the length test and once to fetch the
                ' control, and each call searches the whole panel tree.
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(940), True)(0))
            End If

            If GlobalVariables.g_pnlMain.Controls.Find(CStr(950), True).Length > 0 Then
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(950), True)(0))
            End If

            If GlobalVariables.g_pnlMain.Controls.Find(CStr(960), True).Length > 0 Then
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(960), True)(0))
            End If

            If GlobalVariables.g_pnlMain.Controls.Find(CStr(970), True).Length > 0 Then
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(970), True)(0))
            End If
            If GlobalVariables.g_pnlMain.Controls.Find(CStr(980), True).Length > 0 Then
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(980), True)(0))
            End If
            If GlobalVariables.g_pnlMain.Controls.Find(CStr(990), True).Length > 0 Then
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(990), True)(0))
            End If
            If GlobalVariables.g_pnlMain.Controls.Find(CStr(3650), True).Length > 0 Then
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(3650), True)(0))
            End If
            ' The pathological fields 880–920 are reset here, after the clinical fields and 990
            ' and 3650. The pathological fields are followed by 930, 1060 and 3655.
            If GlobalVariables.g_pnlMain.Controls.Find(CStr(880), True).Length > 0 Then
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(880), True)(0))
            End If
            If GlobalVariables.g_pnlMain.Controls.Find(CStr(890), True).Length > 0 Then
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(890), True)(0))
            End If

            If GlobalVariables.g_pnlMain.Controls.Find(CStr(900), True).Length > 0 Then
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(900), True)(0))
            End If
            If GlobalVariables.g_pnlMain.Controls.Find(CStr(910), True).Length > 0 Then
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(910), True)(0))
            End If

            If GlobalVariables.g_pnlMain.Controls.Find(CStr(920), True).Length > 0 Then
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(920), True)(0))
            End If

            If GlobalVariables.g_pnlMain.Controls.Find(CStr(930), True).Length > 0 Then
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(930), True)(0))
            End If

            If GlobalVariables.g_pnlMain.Controls.Find(CStr(1060), True).Length > 0 Then
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(1060), True)(0))
            End If

            If GlobalVariables.g_pnlMain.Controls.Find(CStr(3655), True).Length > 0 Then
                Abstract.ResetField(GlobalVariables.g_pnlMain.Controls.Find(CStr(3655), True)(0))
            End If
            ' This line runs only when every reset finishes without error. An exception jumps to
            ' the Catch, which does not change the flag, so the flag is still True when the
            ' exception reaches the caller.
            TNM_IsResettingTNMValue = False
        Catch ex As Exception
            ' Logged with the method name, then rethrown to the caller.
            AbstractPlus.Logger.Log.Write("AbstractPlus\TNM7_Method.TNM7_ResetTNMInputField", ex.Message, True)
            ' Throw ex passes the same exception object on, and its stack trace restarts at this
            ' method.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Copies screen field values into TNM7_DataCard. The common fields are always copied, and
    ''' TNMType then selects the clinical or the pathological set. Card members are overwritten and
    ''' never cleared, so a set that is not selected keeps its values from earlier calls. A Nothing
    ''' TNMType throws at ToLower after the common fields are already written.
    ''' </summary>
    Public Sub PopulateDataCard(ByVal TNMType As String)
        Dim sbTNMHint As New StringBuilder
        Dim sTNMCode As String
        Try

            sTNMCode = General.GetFieldValue(390)
            ' Trimmed length above 3 guarantees the untrimmed string has at least 4 characters, so
            ' Substring cannot throw. For "20150612" the year becomes "2015". A shorter value
            ' leaves the card's previous year in place.
            If sTNMCode.Trim.Length > 3 Then
                TNM7_DataCard.diagnosis_year = sTNMCode.Substring(0, 4)
            End If

            ' Values go into the card exactly as GetFieldValue returns them, with no trimming or
            ' checking.
            TNM7_DataCard.grade = General.GetFieldValue(440)
            TNM7_DataCard.histology = General.GetFieldValue(522)
            TNM7_DataCard.age = General.GetFieldValue(230)

            TNM7_DataCard.behavior = General.GetFieldValue(523)
            TNM7_DataCard.site = General.GetFieldValue(400)

            ' The match ignores case. Any other TNMType fills only the common fields above.
            If TNMType.ToLower = "clinical" Then

                ' The clinical result field 3650 is blanked before the card is refilled. The
                ' pathological branch blanks 3655 the same way.
                If GlobalVariables.g_pnlMain.Controls.Find("3650", True).Length > 0 Then
                    ' The result field is blanked by setting Text on the first matching control
                    ' directly, not through Abstract.ResetField as the reset method does.
                    GlobalVariables.g_pnlMain.Controls.Find("3650", True)(0).Text = ""
                End If
                ' These are the same fields 940–980 that TNM7_ResetTNMInputField resets, so a
                ' reset made just before this call puts the reset values into the card.
                TNM7_DataCard.clinical_T = General.GetFieldValue(940)
                TNM7_DataCard.clinical_N = General.GetFieldValue(950)
                TNM7_DataCard.clinical_M = General.GetFieldValue(960)
                TNM7_DataCard.clinical_stage = General.GetFieldValue(970)
                TNM7_DataCard.tnm_clin_descriptor = General.GetFieldValue(980)
            End If
            ' This is a separate If, not an ElseIf, but one lowered string cannot equal both
            ' literals, so at most one branch runs. For example, "Clinical" fills only the
            ' clinical set, and "both" fills neither.
            If TNMType.ToLower = "pathological" Then
                If GlobalVariables.g_pnlMain.Controls.Find("3655", True).Length > 0 Then
                    GlobalVariables.g_pnlMain.Controls.Find("3655", True)(0).Text = ""
                End If
                ' The pathological values are read from 880–920 into the path_ members and the
                ' pathological descriptor. The clinical members are left as they were.
                TNM7_DataCard.path_T = General.GetFieldValue(880)
                TNM7_DataCard.path_N = General.GetFieldValue(890)
                TNM7_DataCard.path_M = General.GetFieldValue(900)
                TNM7_DataCard.path_stage = General.GetFieldValue(910)
                TNM7_DataCard.tnm_path_descriptor = General.GetFieldValue(920)
            End If
        Catch ex As Exception
            ' The exception is logged under this source string and then rethrown. Any card members
            ' assigned before the failure keep their new values.
            AbstractPlus.Logger.Log.Write("\AbstractPlus\General.PopulateDataCard", ex.Message, True)
            Throw ex
        End Try
    End Sub

End Module
