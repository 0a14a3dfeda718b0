' Runs TNM 7 stage calculation for a clinical or pathological request and checks the abstract's
' fields beforehand. CallTNMStaging fills the shared TNM7_DataCard from the screen. It can stop at
' the first blank required field, then asks TNM7_StageObject to calculate and sends any non-zero
' error code through TNM_7_GetErrorMessage and DoErrorAction; on success it copies the derived
' stage into a panel control. IsSchemaDescriptorValueMissing also fills the data card, uses it to
' find the staging schema, and collects the blank fields among a fixed base set and the schema's
' required items into a prompt plus the first field to focus. Both run PopulateDataCard before any
' TNM7_StageObject call, because those calls read TNM7_DataCard, and both log and rethrow any
' exception.
Imports TNM_Staging
Imports TNM_7_Lookup

Partial Module TNM7_Method



    ''' <summary>
    ''' TNMType is matched case-insensitively against "clinical" and "pathological". Any other value
    ''' still fills the data card and the required-item output but calculates nothing.
    ''' SkipRequiredField lets the caller calculate even when required fields are blank.
    ''' </summary>
    Private Sub CallTNMStaging(ByVal TNMType As String, ByVal SkipRequiredField As Boolean)
        ' sOutput first receives the list of blank fields from PopulateRequiredDataItem and later
        ' the error text from TNM_7_GetErrorMessage. Only the blank-field list is shown to the
        ' user in this method.
        Dim sOutput As String = String.Empty
        ' nFocus stays 0 unless PopulateRequiredDataItem reports a blank field. A positive value
        ' both triggers the prompt and identifies the control that receives focus.
        Dim nFocus As Integer = 0
        Dim rStage, rClinStage, rPatStage As TNM_Staging.ErrorCode
        ' nBlockID is set by TNM_7_GetErrorMessage and handed to DoErrorAction along with the raw
        ' codes.
        Dim nBlockID As Integer = 0
        Dim sMsg As New Text.StringBuilder

        Try
            ' The data card must hold the current screen values for the requested type before the
            ' required-item check and before CalculateStage, which both depend on it.
            PopulateDataCard(TNMType)
            PopulateRequiredDataItem(nFocus, sOutput, TNMType)
            If TNMType.ToLower = "clinical" Then
                If Not SkipRequiredField Then
                    ' When required fields are blank, the user sees the list, focus moves to the
                    ' reported field and the method returns. The stage control is not updated and
                    ' keeps its previous text.
                    If nFocus > 0 Then
                        MessageBox.Show("Please enter value for the following field " & vbCrLf & sOutput.ToString.Trim, "Missing required field(s)", MessageBoxButtons.OK)
                        Abstract.SetFocusCtl(nFocus)
                        Exit Sub
                    End If
                End If
                sMsg.Clear()
                ' Both codes are reset before each calculation so that only values produced by
                ' this call are tested below.
                rStage = 0
                rClinStage = 0
                ' The returned code is kept in rPatStage, while rStage and rClinStage are passed
                ' along with the data card. Any non-zero code that is tested below ends the method
                ' before a stage is written.
                rPatStage = TNM7_StageObject.CalculateStage(TNM7_DataCard, rStage, rClinStage)
                ' For a clinical request rStage is tested first and then the returned code. The
                ' message lookup sets nBlockID, which DoErrorAction receives together with both
                ' codes.
                If rStage <> 0 Then
                    sOutput = TNM_7_GetErrorMessage(rStage, "clinical", nBlockID)
                    DoErrorAction(nBlockID, "clinical", rStage, rClinStage)
                    Exit Sub
                End If
                If rPatStage <> 0 Then
                    sOutput = TNM_7_GetErrorMessage(rPatStage, "clinical", nBlockID)
                    ' Only this clinical branch writes the error text and rStage to the log before
                    ' handling the error.
                    Logger.Log.Write(sOutput & vbCrLf & rStage.ToString, True, False)
                    DoErrorAction(nBlockID, "clinical", rStage, rClinStage)
                    Exit Sub
                End If

                ' A non-empty sMsg is shown in a dialog and stops the method before the stage
                ' control is updated.
                If sMsg.ToString.Trim.Length > 0 Then
                    MessageBox.Show(sMsg.ToString, "TNM Clinical Stage", MessageBoxButtons.OK)
                    Exit Sub
                End If
                ' Controls.Find with True also searches nested containers of the main panel. The
                ' trimmed derived clinical stage goes into the first control named "3650", and
                ' nothing is written if no such control exists.
                If g_pnlMain.Controls.Find("3650", True).Length > 0 Then
                    g_pnlMain.Controls.Find("3650", True)(0).Text = TNM7_DataCard.derived_clinical_stage.Trim

                End If
            End If
            ' Because the two type strings cannot both match, at most one of the two branches
            ' runs.
            If TNMType.ToLower = "pathological" Then
                If Not SkipRequiredField Then
                    If nFocus > 0 Then
                        ' Same early exit as the clinical branch, shown under a different dialog
                        ' title.
                        MessageBox.Show("Please enter value for the following field " & vbCrLf & sOutput.ToString.Trim, "Schema discriminator", MessageBoxButtons.OK)
                        Abstract.SetFocusCtl(nFocus)
                        Exit Sub
                    End If
                End If
                sMsg.Clear()
                ' Same per-call reset as in the clinical branch.
                rStage = 0
                rClinStage = 0
                rPatStage = TNM7_StageObject.CalculateStage(TNM7_DataCard, rStage, rClinStage)
                ' For a pathological request rClinStage is tested instead of rStage, and then the
                ' returned code. Both failures go to DoErrorAction without writing to the log.
                If rClinStage <> 0 Then
                    sOutput = TNM_7_GetErrorMessage(rClinStage, "pathological", nBlockID)
                    DoErrorAction(nBlockID, "pathological", rStage, rClinStage)
                    Exit Sub
                End If
                If rPatStage <> 0 Then
                    sOutput = TNM_7_GetErrorMessage(rPatStage, "pathological", nBlockID)
                    DoErrorAction(nBlockID, "pathological", rStage, rClinStage)
                    Exit Sub
                End If

                ' The derived pathological stage is written untrimmed into the first nested
                ' control named "3655", if one exists.
                If g_pnlMain.Controls.Find("3655", True).Length > 0 Then
                    g_pnlMain.Controls.Find("3655", True)(0).Text = TNM7_DataCard.derived_path_stage

                End If

            End If


        Catch ex As Exception
            ' The failure is logged under the name General.CallTNMStaging and then rethrown, so
            ' the caller still receives the exception.
            Logger.Log.Write("Problem found in General.CallTNMStaging", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when at least one checked field is blank. MissingFieldMsg receives the full
    ''' prompt, and focusField receives the item number of the first blank field found, or 0 if none
    ''' is blank. Fields are checked in a fixed order: base items, then common schema items, then
    ''' type-specific items, then site specific factors.
    ''' </summary>
    Public Function IsSchemaDescriptorValueMissing(ByVal TNMType As String, ByRef MissingFieldMsg As String, ByRef focusField As Integer) As Boolean
        focusField = 0
        Dim bResult As Boolean
        Dim sItemvalue As String
        Dim sMsg As New Text.StringBuilder
        ' Initial value passed to GetSchemaNumber together with the data card.
        Dim pVersion As TNM_Staging.DataElement = -1
        '2017-11-17: required data items are discovered from the respective staging schema
        Dim tbl As New DataTable
        Try
            ' The columns are added without a type, so they hold strings. That is why each row's
            ' item number is converted back with Integer.Parse in the loops below.
            tbl.Columns.Add("NAACCRItemNumber")
            tbl.Columns.Add("DataElementName")
            '2017_08_15: as a bare minimum need to check presence of required data items for TNM stage calculation
            sItemvalue = General.GetFieldValue(390)
            If sItemvalue.Trim.Length = 0 Then
                sMsg.Append("" & vbCrLf & "Date of Diagnosis")
                ' focusField is set only while it is still 0, so the earliest blank item in check
                ' order wins. For example, with 400 and 220 both blank, the message lists Primary
                ' Site and then Sex, and focusField ends as 400.
                If focusField = 0 Then focusField = 390
            End If
            sItemvalue = General.GetFieldValue(400)
            If sItemvalue.Trim.Length = 0 Then
                sMsg.Append("" & vbCrLf & "Primary Site")
                If focusField = 0 Then focusField = 400
            End If
            sItemvalue = General.GetFieldValue(522)
            If sItemvalue.Trim.Length = 0 Then
                sMsg.Append("" & vbCrLf & "Histologic Type ICD-0-3")
                If focusField = 0 Then focusField = 522
            End If
            Dim nSchemaID As Integer
            ' The data card is filled first because the schema number is derived from it. That
            ' schema number then decides which required items GetRequiredDataItems returns.
            PopulateDataCard(TNMType)
            Dim nResult As Integer = TNM7_StageObject.GetSchemaNumber(TNM7_DataCard, nSchemaID, pVersion)
            Dim aList As List(Of TableInfo)
            aList = TNM7_StageObject.GetRequiredDataItems(nSchemaID)

            '2017-08-15: TNM stage calculation data items contain TNM edition data item which is not mandatory and not required to collect
            '2017-11-17: only select those data item(s) that are actually collected by user. mandatory requirements are collected from TNM staging schema
            For Each item As TNM_Staging.TableInfo In aList
                ' Items 980 and 920 are never placed in tbl, so none of the loops below sees them.
                If item.naaccrItemNumber <> 980 AndAlso item.naaccrItemNumber <> 920 Then
                    tbl.Rows.Add(item.naaccrItemNumber, item.dataElement)
                End If
            Next
            ' Items in this loop are checked for both request types. An item the schema does not
            ' list is not checked even if it is blank, and entries follow the schema's row order
            ' rather than the order of the Case list.
            For Each oRow As DataRow In tbl.Rows
                ' Integer.Parse throws on a non-numeric value, which would reach the Catch below.
                ' Item numbers that match no Case are ignored.
                Select Case Integer.Parse(oRow("NAACCRItemNumber").ToString)
                    Case 220
                        sItemvalue = General.GetFieldValue(220)
                        If sItemvalue.Trim.Length = 0 Then
                            sMsg.Append("" & vbCrLf & "Sex")
                            If focusField = 0 Then focusField = 220
                        End If
                    Case 230
                        sItemvalue = General.GetFieldValue(230)
                        If sItemvalue.Trim.Length = 0 Then
                            sMsg.Append("" & vbCrLf & "Age")
                            If focusField = 0 Then focusField = 230
                        End If
                    Case 440
                        sItemvalue = General.GetFieldValue(440)
                        If sItemvalue.Trim.Length = 0 Then
                            sMsg.Append("" & vbCrLf & "Grade")
                            If focusField = 0 Then focusField = 440
                        End If
                    Case 523
                        sItemvalue = General.GetFieldValue(523)
                        If sItemvalue.Trim.Length = 0 Then
                            sMsg.Append("" & vbCrLf & "Behavior Code ICD-O-3")
                            If focusField = 0 Then focusField = 523
                        End If
                End Select
            Next
            ' For a clinical request only the clinical T, N, M and stage group items are checked.
            ' The pathological items are skipped even when the schema lists them.
            If TNMType.ToLower = "clinical" Then
                For Each oRow As DataRow In tbl.Rows
                    Select Case Integer.Parse(oRow("NAACCRItemNumber").ToString)
                        Case 940
                            sItemvalue = General.GetFieldValue(940)
                            If sItemvalue.Trim.Length = 0 Then
                                sMsg.Append("" & vbCrLf & "TNM Clinical  T")
                                If focusField = 0 Then focusField = 940
                            End If
                        Case 950
                            sItemvalue = General.GetFieldValue(950)
                            If sItemvalue.Trim.Length = 0 Then
                                sMsg.Append("" & vbCrLf & "TNM Clinical  N")
                                If focusField = 0 Then focusField = 950
                            End If
                        Case 960
                            sItemvalue = General.GetFieldValue(960)
                            If sItemvalue.Trim.Length = 0 Then
                                sMsg.Append("" & vbCrLf & "TNM Clinical  M")
                                If focusField = 0 Then focusField = 960
                            End If

                        Case 970
                            sItemvalue = General.GetFieldValue(970)
                            If sItemvalue.Trim.Length = 0 Then
                                sMsg.Append("" & vbCrLf & "TNM Clinical  Stage Group")
                                If focusField = 0 Then focusField = 970
                            End If
                        Case 980
                            sItemvalue = General.GetFieldValue(980)
                            If sItemvalue.Trim.Length = 0 Then
                                sMsg.Append("" & vbCrLf & "TNM Clin Descriptor")
                                If focusField = 0 Then focusField = 980
                            End If
                    End Select
                Next
            End If
            ' Mirrors the clinical loop for the pathological T, N, M and stage group items.
            If TNMType.ToLower = "pathological" Then
                For Each oRow As DataRow In tbl.Rows
                    Select Case Integer.Parse(oRow("NAACCRItemNumber").ToString)
                        Case 880
                            sItemvalue = General.GetFieldValue(880)
                            If sItemvalue.Trim.Length = 0 Then
                                sMsg.Append("" & vbCrLf & "TNM Pathological T")
                                If focusField = 0 Then focusField = 880
                            End If
                        Case 890
                            sItemvalue = General.GetFieldValue(890)
                            If sItemvalue.Trim.Length = 0 Then
                                sMsg.Append("" & vbCrLf & "TNM Pathological N")
                                If focusField = 0 Then focusField = 890
                            End If
                        Case 900
                            sItemvalue = General.GetFieldValue(900)
                            If sItemvalue.Trim.Length = 0 Then
                                sMsg.Append("" & vbCrLf & "TNM Pathological M")
                                If focusField = 0 Then focusField = 900
                            End If
                        Case 910
                            sItemvalue = General.GetFieldValue(910)
                            If sItemvalue.Trim.Length = 0 Then
                                sMsg.Append("" & vbCrLf & "TNM Path Stage Group")
                                If focusField = 0 Then focusField = 910
                            End If
                        Case 920
                            sItemvalue = General.GetFieldValue(920)
                            If sItemvalue.Trim.Length = 0 Then
                                sMsg.Append("" & vbCrLf & "TNM Path Descriptor")
                                If focusField = 0 Then focusField = 920
                            End If
                    End Select
                Next
            End If
            '2018-02-12: check blank as well as '988' value in Site Specific Factor data elements
            For Each oRow As DataRow In tbl.Rows
                ' A site specific factor counts as missing when it is blank or when its trimmed
                ' value equals "988". For example, " 988 " trims to "988" and is flagged, while
                ' "0988" is not.
                Select Case Integer.Parse(oRow("NAACCRItemNumber").ToString)
                    Case 2880
                        sItemvalue = General.GetFieldValue(2880)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 1")
                            If focusField = 0 Then focusField = 2880
                        End If
                    Case 2890
                        sItemvalue = General.GetFieldValue(2890)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 2")
                            If focusField = 0 Then focusField = 2890
                        End If
                    Case 2900
                        sItemvalue = General.GetFieldValue(2900)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 3")
                            If focusField = 0 Then focusField = 2900
                        End If
                    Case 2910
                        sItemvalue = General.GetFieldValue(2910)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 4")
                            If focusField = 0 Then focusField = 2910
                        End If
                    Case 2920
                        sItemvalue = General.GetFieldValue(2920)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 5")
                            If focusField = 0 Then focusField = 2920
                        End If
                    Case 2930
                        sItemvalue = General.GetFieldValue(2930)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 6")
                            If focusField = 0 Then focusField = 2930
                        End If
                    ' Factor labels 1 to 6 map to items 2880 to 2930 and labels 7 to 25 map to
                    ' items 2861 to 2879, so the label numbers do not follow the item numbers.
                    Case 2861
                        sItemvalue = General.GetFieldValue(2861)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 7")
                            If focusField = 0 Then focusField = 2861
                        End If
                    Case 2862
                        sItemvalue = General.GetFieldValue(2862)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 8")
                            If focusField = 0 Then focusField = 2862
                        End If
                    Case 2863
                        sItemvalue = General.GetFieldValue(2863)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 9")
                            If focusField = 0 Then focusField = 2863
                        End If
                    Case 2864
                        sItemvalue = General.GetFieldValue(2864)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 10")
                            If focusField = 0 Then focusField = 2864
                        End If
                    Case 2865
                        sItemvalue = General.GetFieldValue(2865)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 11")
                            If focusField = 0 Then focusField = 2865
                        End If
                    Case 2866
                        sItemvalue = General.GetFieldValue(2866)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 12")
                            If focusField = 0 Then focusField = 2866
                        End If
                    Case 2867
                        sItemvalue = General.GetFieldValue(2867)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 13")
                            If focusField = 0 Then focusField = 2867
                        End If
                    Case 2868
                        sItemvalue = General.GetFieldValue(2868)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 14")
                            If focusField = 0 Then focusField = 2868
                        End If
                    Case 2869
                        sItemvalue = General.GetFieldValue(2869)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 15")
                            If focusField = 0 Then focusField = 2869
                        End If
                    Case 2870
                        sItemvalue = General.GetFieldValue(2870)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 16")
                            If focusField = 0 Then focusField = 2870
                        End If
                    Case 2871
                        sItemvalue = General.GetFieldValue(2871)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 17")
                            If focusField = 0 Then focusField = 2871
                        End If
                    Case 2872
                        sItemvalue = General.GetFieldValue(2872)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 18")
                            If focusField = 0 Then focusField = 2872
                        End If
                    Case 2873
                        sItemvalue = General.GetFieldValue(2873)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 19")
                            If focusField = 0 Then focusField = 2873
                        End If
                    Case 2874
                        sItemvalue = General.GetFieldValue(2874)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 20")
                            If focusField = 0 Then focusField = 2874
                        End If
                    Case 2875
                        sItemvalue = General.GetFieldValue(2875)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 21")
                            If focusField = 0 Then focusField = 2875
                        End If
                    Case 2876
                        sItemvalue = General.GetFieldValue(2876)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 22")
                            If focusField = 0 Then focusField = 2876
                        End If
                    Case 2877
                        sItemvalue = General.GetFieldValue(2877)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 23")
                            If focusField = 0 Then focusField = 2877
                        End If
                    Case 2878
                        sItemvalue = General.GetFieldValue(2878)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 24")
                            If focusField = 0 Then focusField = 2878
                        End If
                    Case 2879
                        sItemvalue = General.GetFieldValue(2879)
                        If sItemvalue.Trim.Length = 0 Or sItemvalue.Trim = "988" Then
                            sMsg.Append("" & vbCrLf & "Site Specific Factor 25")
                            If focusField = 0 Then focusField = 2879
                        End If
                End Select
            Next
            ' The prompt is built even when nothing is blank. Callers must use the return value,
            ' not the text, to decide whether to show it.
            MissingFieldMsg = "Calculation of stage group may fail because the following field(s) are blank" & vbCrLf & sMsg.ToString & vbCrLf & vbCrLf & "Do you want to complete the field(s)?"
            ' Every appended entry contains a label after its line break, so the trimmed text is
            ' non-empty exactly when at least one field was flagged.
            If sMsg.ToString.Trim.Length > 0 Then
                bResult = True
            Else
                bResult = False
            End If
        Catch ex As Exception
            ' The failure is logged under the name General.IsMandatoryValueMissing and rethrown.
            ' In that case no value is returned, and MissingFieldMsg and focusField keep whatever
            ' they held when the exception occurred.
            Logger.Log.Write("Problem found in General.IsMandatoryValueMissing", ex.Message, True)
            Throw ex
        End Try

        Return bResult
    End Function

End Module
