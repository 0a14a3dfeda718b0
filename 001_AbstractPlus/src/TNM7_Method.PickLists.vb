' Opens TNM 7 staging lookup dialogs and writes the chosen code back into the data entry panel.
' TNM7_GetPickList branches on the shared g_strFieldName, asks TNM7_StageObject for the table of
' the matching stage role under TNM7_SchemaNumber, shows a PicklistForm over it, and on OK copies
' the selected code into the control on g_pnlMain named like the field. TNMSSFPicklist turns a
' site-specific factor field number into a data element through GetSSFID and returns the picked
' code. IsSSFField tests a field number against the same 25 numbers, and ResetNPCRDerivedFields
' blanks two derived fields and clears the reset flag. Each routine logs a failure under its own
' tag and rethrows it.
Imports System.Text.RegularExpressions
Imports AbstractPlus.BLL
Imports AbstractPlus.TNM7
Imports TNM_Staging.TNM
Partial Module TNM7_Method

    ''' <summary>
    ''' Shows the stage or T/N/M picklist for whichever field g_strFieldName names and writes the
    ''' choice into that same field, so the caller must set g_strFieldName before calling.
    ''' </summary>
    Public Sub TNM7_GetPickList()
        Dim objControl As Control
        Dim targetTable As TNM_Staging.TNMTable = Nothing

        Try
            ' The field name does two jobs: it picks the table role here and it is the control
            ' name searched for later. Fields 920 and 980 fall into empty cases, and any unlisted
            ' field also does nothing.
            Select Case g_strFieldName
                Case "920"

                Case "980" 'LEGACY REVIEW STAGE

                Case "910"
                    ' GetTableByRole fills targetTable through its last argument; the dialog is
                    ' shown only when it reports Success, so a missing table leaves the field
                    ' unchanged and raises no error.
                    If TNM7_StageObject.GetTableByRole(TNM7_SchemaNumber, TNM_Staging.TNMTableRole.PathologicStage, targetTable) = TNM_Staging.ErrorCode.Success Then
                        ' "TNMLOOKUP" puts the shared PicklistForm in stage lookup mode, unlike
                        ' the "SSFLOOKUP" mode used for site-specific factors.
                        Dim frm As PicklistForm = New PicklistForm("TNMLOOKUP")
                        With frm
                            .table = targetTable
                            .Text = TNM7_Schema.Title & " : Pathologic Stage"
                            If .ShowDialog() = DialogResult.OK Then
                                ' Find with True searches nested containers as well, and the
                                ' Length test keeps the (0) index below from failing when no
                                ' control has this name; if several match, only the first one is
                                ' written.
                                If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                                    objControl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                                    If objControl Is Nothing Then
                                        Exit Sub
                                    End If
                                    ' Only an OK result reaches this line, so cancelling the
                                    ' dialog keeps the field's previous text.
                                    objControl.Text = .selectedCode
                                End If
                            End If
                        End With
                    End If
                Case "970"
                    If TNM7_StageObject.GetTableByRole(TNM7_SchemaNumber, TNM_Staging.TNMTableRole.ClinicalStage, targetTable) = TNM_Staging.ErrorCode.Success Then
                        Dim frm As PicklistForm = New PicklistForm("TNMLOOKUP")
                        With frm
                            .table = targetTable
                            .Text = TNM7_Schema.Title & " : Clinical Stage"
                            If .ShowDialog() = DialogResult.OK Then
                                If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                                    objControl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                                    If objControl Is Nothing Then
                                        Exit Sub
                                    End If
                                    objControl.Text = .selectedCode
                                End If
                            End If
                        End With
                    End If

                Case "880"
                    If TNM7_StageObject.GetTableByRole(TNM7_SchemaNumber, TNM_Staging.TNMTableRole.PathologicTstage, targetTable) = TNM_Staging.ErrorCode.Success Then
                        Dim frm As PicklistForm = New PicklistForm("TNMLOOKUP")
                        With frm
                            .table = targetTable
                            .Text = TNM7_Schema.Title & " : Pathologic T"
                            If .ShowDialog() = DialogResult.OK Then
                                If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                                    objControl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                                    If objControl Is Nothing Then
                                        Exit Sub
                                    End If
                                    objControl.Text = .selectedCode
                                End If
                            End If
                        End With
                    End If
                Case "890"
                    If TNM7_StageObject.GetTableByRole(TNM7_SchemaNumber, TNM_Staging.TNMTableRole.PathologicNstage, targetTable) = TNM_Staging.ErrorCode.Success Then
                        Dim frm As PicklistForm = New PicklistForm("TNMLOOKUP")
                        With frm
                            .table = targetTable
                            .Text = TNM7_Schema.Title & " : Pathologic N"
                            If .ShowDialog() = DialogResult.OK Then
                                If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                                    objControl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                                    If objControl Is Nothing Then
                                        Exit Sub
                                    End If
                                    objControl.Text = .selectedCode
                                End If
                            End If
                        End With
                    End If
                Case "900"
                    If TNM7_StageObject.GetTableByRole(TNM7_SchemaNumber, TNM_Staging.TNMTableRole.PathologicMstage, targetTable) = TNM_Staging.ErrorCode.Success Then
                        Dim frm As PicklistForm = New PicklistForm("TNMLOOKUP")
                        With frm
                            .table = targetTable
                            .Text = TNM7_Schema.Title & " : Pathologic M"
                            If .ShowDialog() = DialogResult.OK Then
                                If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                                    objControl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                                    If objControl Is Nothing Then
                                        Exit Sub
                                    End If
                                    objControl.Text = .selectedCode
                                End If
                            End If
                        End With
                    End If
                Case "940"
                    If TNM7_StageObject.GetTableByRole(TNM7_SchemaNumber, TNM_Staging.TNMTableRole.ClinicalTstage, targetTable) = TNM_Staging.ErrorCode.Success Then
                    End If
                    If TNM7_StageObject.GetTableByRole(TNM7_SchemaNumber, TNM_Staging.TNMTableRole.ClinicalTstage, targetTable) = TNM_Staging.ErrorCode.Success Then
                        Dim frm As PicklistForm = New PicklistForm("TNMLOOKUP")
                        With frm
                            .table = targetTable
                            .Text = TNM7_Schema.Title & " : Clinical T"
                            If .ShowDialog() = DialogResult.OK Then
                                If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                                    objControl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                                    If objControl Is Nothing Then
                                        Exit Sub
                                    End If
                                    objControl.Text = .selectedCode
                                End If
                            End If
                        End With
                    End If
                Case "950"
                    targetTable = Nothing
                    If TNM7_StageObject.GetTableByRole(TNM7_SchemaNumber, TNM_Staging.TNMTableRole.ClinicalNstage, targetTable) = TNM_Staging.ErrorCode.Success Then
                        Dim frm As PicklistForm = New PicklistForm("TNMLOOKUP")
                        With frm
                            .table = targetTable
                            .Text = TNM7_Schema.Title & " : Clinical N"
                            If .ShowDialog() = DialogResult.OK Then
                                If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                                    objControl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                                    If objControl Is Nothing Then
                                        Exit Sub
                                    End If
                                    objControl.Text = .selectedCode
                                End If
                            End If
                        End With
                    End If
                Case "960"
                    targetTable = Nothing

                    If TNM7_StageObject.GetTableByRole(TNM7_SchemaNumber, TNM_Staging.TNMTableRole.ClinicalMstage, targetTable) = TNM_Staging.ErrorCode.Success Then
                        Dim frm As PicklistForm = New PicklistForm("TNMLOOKUP")
                        With frm
                            .table = targetTable
                            .Text = TNM7_Schema.Title & " : Clinical M"
                            If .ShowDialog() = DialogResult.OK Then
                                If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                                    objControl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                                    If objControl Is Nothing Then
                                        Exit Sub
                                    End If
                                    objControl.Text = .selectedCode
                                End If
                            End If
                        End With
                    End If
            End Select

        Catch ex As Exception
            ' The log tag differs from the method name; search logs for this tag when tracing pick
            ' list failures.
            Logger.Log.Write("AbstractPlus\TNM7_Method.ShowPickList_7", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns the code picked for a site-specific factor field, an empty string when the dialog is
    ''' cancelled, or "-1" when the schema has no table for that factor.
    ''' </summary>
    Public Function TNMSSFPicklist(fldName As String) As String
        Dim SSFCode As String = ""
        Dim targetTable As TNM_Staging.TNMTable = Nothing

        ' The form is created before Try so that Finally disposes it on every exit, including both
        ' Return statements and any exception.
        Dim frm As PicklistForm = New PicklistForm("SSFLOOKUP")

        Try

            ' Non-digit characters are removed before parsing, so "SSF2861" gives 2861, which
            ' GetSSFID maps to 7; a name with no digits makes Integer.Parse throw, which is logged
            ' and rethrown.
            Dim ssfId As Integer = GetSSFID(Integer.Parse(Regex.Replace(fldName, "[^\d]", "")))

            'Get TNM Schema
            TNM7_GetBasicSchema()

            ' The element is found by arithmetic on the enum: factor 7 gives SiteSpecificFactor1 +
            ' 6. An unrecognised number gives ssfId -1 and an offset of -2.
            Dim ssfElement As TNM_Staging.DataElement = CType(TNM_Staging.DataElement.SiteSpecificFactor1 + (ssfId - 1), TNM_Staging.DataElement)

            'Get SSF Table
            If TNM7_StageObject.GetTableByDataElement(TNM7_SchemaNumber, ssfElement,
                                                      targetTable) = TNM_Staging.ErrorCode.Success Then
                ' The table's Subtitle becomes the dialog title, unlike the stage pick lists,
                ' which build their title from the schema title.
                frm.table = targetTable
                frm.Text = targetTable.Subtitle
                If frm.ShowDialog() = DialogResult.OK Then
                    SSFCode = frm.selectedCode
                End If

                ' SSFCode stays empty unless OK was pressed, so an empty result means the user
                ' cancelled, not that the lookup failed.
                Return SSFCode
            Else
                ' "-1" marks a failed table lookup, kept apart from the empty string returned on
                ' cancel.
                Return "-1"
            End If

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\TNM7_Method.TNMSSFPicklist", ex.Message, True)
            Throw ex
        Finally
            ' Runs after the Return value is fixed, so the selected code has already been read
            ' from the form.
            frm.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Reports whether a field is one of the 25 site-specific factor fields, comparing only the
    ''' digits in its name.
    ''' </summary>
    Public Function IsSSFField(ByVal SSFFNAACCRNumber As String) As Boolean
        ' The parse sits outside Try, so a name without digits throws here without the log entry
        ' the Catch would write.
        Dim NAACCRNumber As Integer = Integer.Parse(Regex.Replace(SSFFNAACCRNumber, "[^\d]", ""))

        Try

            ' The order matches GetSSFID, so a number's index plus one is its factor position:
            ' 2863 sits at index 8 and maps to 9.
            Dim NAACCRNumberArray() As Integer = {2880, 2890, 2900, 2910, 2920, 2930, 2861, 2862, 2863, 2864, 2865, 2866, 2867, 2868, 2869, 2870, 2871,
               2872, 2873, 2874, 2875, 2876, 2877, 2878, 2879}

            ' IndexOf returns -1 when the number is absent, which the test below treats as not a
            ' site-specific factor field.
            Dim idx As Integer = Array.IndexOf(NAACCRNumberArray, NAACCRNumber)

            'No Entry for Field
            If idx < 0 Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\TNM7_Method.IsSSFField", ex.Message, True)
            Throw ex

        End Try

    End Function
    ''' <summary>
    ''' Maps a NAACCR item number to its site-specific factor position 1 through 25: 2880 to 2930 in
    ''' steps of ten give 1 to 6, and 2861 to 2879 give 7 to 25.
    ''' </summary>
    Private Function GetSSFID(SSFItemNumber As String) As Integer
        Try

            ' The parameter is a String but the cases are numeric, so each comparison converts the
            ' value to a number; callers pass an Integer that becomes text on the way in.
            Select Case SSFItemNumber
                Case 2880
                    Return 1
                Case 2890
                    Return 2
                Case 2900
                    Return 3
                Case 2910
                    Return 4
                Case 2920
                    Return 5
                Case 2930
                    Return 6
                Case 2861
                    Return 7
                Case 2862
                    Return 8
                Case 2863
                    Return 9
                Case 2864
                    Return 10
                Case 2865
                    Return 11
                Case 2866
                    Return 12
                Case 2867
                    Return 13
                Case 2868
                    Return 14
                Case 2869
                    Return 15
                Case 2870
                    Return 16
                Case 2871
                    Return 17
                Case 2872
                    Return 18
                Case 2873
                    Return 19
                Case 2874
                    Return 20
                Case 2875
                    Return 21
                Case 2876
                    Return 22
                Case 2877
                    Return 23
                Case 2878
                    Return 24
                Case 2879
                    Return 25
                ' -1 is the only result outside 1 to 25; TNMSSFPicklist does not check for it
                ' before using it as an offset.
                Case Else
                    Return -1
            End Select

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\TNM7_Method.GetNAACCRNumberForSSF", ex.Message, True)
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Blanks the fields named "3650" and "3655" wherever they sit in the panel, skipping either
    ''' one that is absent, then lowers TNM_IsResettingTNMValue.
    ''' </summary>
    Public Sub ResetNPCRDerivedFields()
        Try
            If g_pnlMain.Controls.Find("3650", True).Length > 0 Then
                g_pnlMain.Controls.Find("3650", True)(0).Text = ""
            End If

            If g_pnlMain.Controls.Find("3655", True).Length > 0 Then
                g_pnlMain.Controls.Find("3655", True)(0).Text = ""
            End If
            ' The flag is cleared only after both fields are handled; if clearing throws, the flag
            ' keeps its previous value.
            TNM_IsResettingTNMValue = False
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\TNM7_Method.ResetNPCRDerivedFields", ex.Message, True)
            Throw ex
        End Try

    End Sub

End Module
