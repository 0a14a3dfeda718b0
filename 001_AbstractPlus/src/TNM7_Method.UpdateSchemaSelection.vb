' Reads staging inputs from controls on the main panel into the shared TNM7_DataCard, driven by a
' caller-supplied table of item names, and reports which of those inputs are blank.
' UpdateSchemaSelection walks each row of the table and matches the upper-cased ItemName to a
' control whose Name is a fixed numeric string. It looks that control up anywhere beneath
' GlobalVariables.g_pnlMain and copies its trimmed text or combo box selection into the matching
' DataCard field. A blank input is not stored: it turns the result into Error, adds a label line
' to the message returned to the caller, and sets the focus field if no earlier item was blank.
' The panel must already hold the controls, and the DataCard keeps any value an earlier call
' stored for a field that is now blank.
Imports System.Net.Mail
Imports System.Text
Imports AbstractPlus.Common
Imports AbstractPlus.DataPersistenceLayer
Imports AbstractPlus.EditHelper
Imports AbstractPlus.InterOp
Imports AbstractPlus.TNM7
Imports AbstractPlus.TNM9
Imports AbstractPlus.Utility
Imports AbstractPlus.XMLAbstract
Imports AbstractPlus.Entities
Imports AbstractPlus.ExternalItems
Imports Stimulsoft.Report
Imports System.Windows.Forms
Imports System.Data.SqlClient

Partial Module TNM7_Method
    ''' <summary>
    ''' Returns OK when every listed item whose control exists has a value, and Error otherwise;
    ''' focusField is reset at once, while msgTxt is written only when the loop completes. Example:
    ''' rows SSF3 with a blank box, AGE with "65 " and SEX with no selection. DataCard.age becomes
    ''' "65", focusField becomes 2900, the result is Error, and msgTxt is a newline, "CS
    ''' Site-Specific Factor 3", a newline and "Sex".
    ''' </summary>
    Private Function UpdateSchemaSelection(ByVal fieldList As DataTable, ByRef focusField As Integer, ByRef msgTxt As String) As TNM_Staging.ErrorCode
        'D0048893 --------------------------------------------------------------
        Dim sbMSG As New System.Text.StringBuilder()
        ' Starts at OK and is only ever set to Error below, never back, so one blank item anywhere
        ' in the table makes the whole call return Error.
        Dim errCode As TNM_Staging.ErrorCode = TNM_Staging.ErrorCode.OK
        ' Reused by every branch for the control just found; no branch reads what an earlier row
        ' left in it.
        Dim tempControl As Control

        ' Any exception jumps to the Catch and skips the remaining rows. One example is a
        ' fieldList with no ItemName column. Another is a control under SEX or GRADE that is not
        ' an RPCombobox.
        Try
            ' Zero means no blank item has been found yet. Each branch sets focusField only while
            ' it is still zero, so it ends as the first blank control in fieldList row order, not
            ' in the order of the Case list.
            focusField = 0
            ' Rows are handled one at a time in table order; an empty table leaves the result OK,
            ' focusField 0 and msgTxt empty. A name listed twice is processed twice, so a blank
            ' item then adds its label to the message twice.
            For Each row As DataRow In fieldList.Rows
                ' Upper-casing makes the match case-insensitive, so "ssf1" and "Ssf1" both select
                ' the SSF1 branch. A DBNull ItemName becomes an empty string and, like any name
                ' not in the Case list, matches nothing and is skipped without error.
                Dim s1 As String = row("ItemName").ToString().ToUpper()
                ' Every branch follows the same steps: find the control by Name, skip the row if
                ' it is absent, store the trimmed value when present, otherwise flag the error.
                ' Branches differ only in control name, DataCard field and message label.
                Select Case (s1)
                    'Site Specific Factor Values
                    '-------------------------------------------------------------------------------------------------------
                    Case ("SSF1")
                        ' Controls.Find with True searches all nested child controls, not only the
                        ' panel's direct children. An item whose control is not on the panel is
                        ' treated as not applicable rather than blank, so it neither stores a
                        ' value nor raises an error.
                        If GlobalVariables.g_pnlMain.Controls.Find("2880", True).Length <= 0 Then
                            ' Continue For moves straight to the next row, leaving errCode,
                            ' focusField and the message unchanged for this item.
                            Continue For
                        End If
                        ' The search runs a second time to fetch the control; if several controls
                        ' share the name, the first element of the returned array is used.
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2880", True)(0)
                        ' Trim means text made only of spaces counts as blank, the same as an
                        ' empty box.
                        If tempControl.Text.Trim().Length > 0 Then
                            ' The trimmed text is stored as entered, with no format or range
                            ' check. A blank box leaves whatever ssf1 already held from an earlier
                            ' call untouched.
                            TNM7_DataCard.ssf1 = tempControl.Text.Trim()

                        Else
                            ' Only the first blank item claims the focus, so later blanks in the
                            ' table do not move it.
                            If focusField = 0 Then
                                ' The focus value uses the same digits as the control's Name, 2880
                                ' here.
                                focusField = 2880
                            End If
                            ' Setting Error does not stop the loop. The remaining rows are still
                            ' read, so every blank item is reported and every filled item is
                            ' stored.
                            errCode = TNM_Staging.ErrorCode.Error
                            ' Each label is preceded by a line break, so msgTxt begins with a
                            ' newline and lists one blank item per line.
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 1")

                        End If
                    ' SSF1 to SSF6 use controls named 2880 to 2930 in steps of ten, so SSF2 reads
                    ' 2890. The name for each item must match the panel's control exactly.
                    Case ("SSF2")
                        If GlobalVariables.g_pnlMain.Controls.Find("2890", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2890", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf2 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2890
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 2")

                        End If
                    ' SSF3 reads control 2900. As in each branch, the name string in both Find
                    ' calls and the focusField number must be changed together when a control is
                    ' renamed.
                    Case ("SSF3")
                        If GlobalVariables.g_pnlMain.Controls.Find("2900", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2900", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf3 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2900
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 3")

                        End If
                    Case ("SSF4")
                        If GlobalVariables.g_pnlMain.Controls.Find("2910", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2910", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf4 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2910
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 4")

                        End If
                    Case ("SSF5")
                        If GlobalVariables.g_pnlMain.Controls.Find("2920", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2920", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf5 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2920
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 5")

                        End If
                    Case ("SSF6")
                        If GlobalVariables.g_pnlMain.Controls.Find("2930", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2930", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf6 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2930
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 6")

                        End If
                    ' From SSF7 the control names switch to a consecutive series: SSF7 is 2861 and
                    ' each later item adds one, up to SSF25 at 2879.
                    Case ("SSF7")
                        If GlobalVariables.g_pnlMain.Controls.Find("2861", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2861", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf7 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2861
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 7")

                        End If
                    Case ("SSF8")
                        If GlobalVariables.g_pnlMain.Controls.Find("2862", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2862", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf8 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2862
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 8")

                        End If
                    ' As an example of the second series, a blank SSF9 reports focus 2863 and the
                    ' label "CS Site-Specific Factor 9".
                    Case ("SSF9")
                        If GlobalVariables.g_pnlMain.Controls.Find("2863", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2863", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf9 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2863
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 9")

                        End If
                    Case ("SSF10")
                        If GlobalVariables.g_pnlMain.Controls.Find("2864", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2864", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf10 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2864
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 10")

                        End If
                    Case ("SSF11")
                        If GlobalVariables.g_pnlMain.Controls.Find("2865", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2865", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf11 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2865
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 11")

                        End If
                    Case ("SSF12")
                        If GlobalVariables.g_pnlMain.Controls.Find("2866", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2866", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf12 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2866
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 12")

                        End If
                    Case ("SSF13")
                        If GlobalVariables.g_pnlMain.Controls.Find("2867", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2867", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf13 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2867
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 13")

                        End If
                    Case ("SSF14")
                        If GlobalVariables.g_pnlMain.Controls.Find("2868", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2868", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf14 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2868
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 14")

                        End If
                    Case ("SSF15")
                        If GlobalVariables.g_pnlMain.Controls.Find("2869", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2869", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf15 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2869
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 15")

                        End If
                    Case ("SSF16")
                        If GlobalVariables.g_pnlMain.Controls.Find("2870", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2870", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf16 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2870
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 16")

                        End If
                    Case ("SSF17")
                        If GlobalVariables.g_pnlMain.Controls.Find("2871", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2871", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf17 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2871
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 17")

                        End If
                    Case ("SSF18")
                        If GlobalVariables.g_pnlMain.Controls.Find("2872", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2872", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf18 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2872
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 18")

                        End If
                    Case ("SSF19")
                        If GlobalVariables.g_pnlMain.Controls.Find("2873", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2873", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf19 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2873
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 19")

                        End If
                    Case ("SSF20")
                        If GlobalVariables.g_pnlMain.Controls.Find("2874", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2874", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf20 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2874
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 20")

                        End If
                    Case ("SSF21")
                        If GlobalVariables.g_pnlMain.Controls.Find("2875", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2875", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf21 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2875
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 21")

                        End If
                    Case ("SSF22")
                        If GlobalVariables.g_pnlMain.Controls.Find("2876", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2876", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf22 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2876
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 22")

                        End If
                    Case ("SSF23")
                        If GlobalVariables.g_pnlMain.Controls.Find("2877", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2877", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf23 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2877
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 23")

                        End If
                    Case ("SSF24")
                        If GlobalVariables.g_pnlMain.Controls.Find("2878", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2878", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf24 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2878
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 24")

                        End If
                    ' SSF25's control 2879 sits just below SSF1's 2880, so the two series never
                    ' share a control name.
                    Case ("SSF25")
                        If GlobalVariables.g_pnlMain.Controls.Find("2879", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("2879", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.ssf25 = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 2879
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "CS Site-Specific Factor 25")

                        End If
                    ' HIST_ICD_O_3 reads control 522 into histology; like the site-specific items,
                    ' the text is stored without any code check.
                    Case ("HIST_ICD_O_3")
                        If GlobalVariables.g_pnlMain.Controls.Find("522", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("522", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.histology = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 522
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "Histologic Type ICD-O-3")

                        End If
                    ' Age is kept as text: "65 " becomes "65", and a non-numeric entry is stored
                    ' the same way, since only blankness is tested.
                    Case ("AGE")
                        If GlobalVariables.g_pnlMain.Controls.Find("230", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("230", True)(0)
                        If tempControl.Text.Trim().Length > 0 Then
                            TNM7_DataCard.age = tempControl.Text.Trim()

                        Else
                            If focusField = 0 Then
                                focusField = 230
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "Age")

                        End If
                    ' Sex, unlike the branches above, takes its value from the selected item of a
                    ' combo box rather than from the control's Text.
                    Case ("SEX")
                        If GlobalVariables.g_pnlMain.Controls.Find("220", True).Length <= 0 Then
                            Continue For
                        End If
                        tempControl = GlobalVariables.g_pnlMain.Controls.Find("220", True)(0)
                        ' The found control is treated as an RPCombobox. If it is some other
                        ' control type, the assignment raises a cast error that ends the loop in
                        ' the Catch.
                        Dim oSex As New AbstractPlus.RPCombobox.RPCombobox
                        oSex = tempControl
                        ' No selection and a selection whose Value trims to empty are both
                        ' reported as a blank Sex, with the same label and focus 220.
                        If oSex.SelectedItem IsNot Nothing Then
                            If oSex.SelectedItem.Value.ToString().Trim().Length > 0 Then
                                TNM7_DataCard.sex = oSex.SelectedItem.Value.ToString().Trim()

                            Else
                                If focusField = 0 Then
                                    focusField = 220
                                End If
                                errCode = TNM_Staging.ErrorCode.Error
                                sbMSG.Append(vbNewLine + "Sex")

                            End If

                        Else
                            ' This outer Else is reached when nothing is selected at all, the
                            ' first of the two blank cases.
                            If focusField = 0 Then
                                focusField = 220
                            End If
                            errCode = TNM_Staging.ErrorCode.Error
                            sbMSG.Append(vbNewLine + "Sex")

                        End If
                        'D0057653 - Updated 12/21/2018
                    Case ("GRADE")
                        'D0055873 - Updated 09/28/2018
                        If GlobalVariables.g_pnlMain.Controls.Find("440", True).Length > 0 Then
                            ' GRADE wraps its steps in a positive check instead of using Continue
                            ' For, with the same effect: a missing control 440 skips the row
                            ' silently.
                            tempControl = GlobalVariables.g_pnlMain.Controls.Find("440", True)(0)
                            Dim cmbGrade As New AbstractPlus.RPCombobox.RPCombobox
                            cmbGrade = tempControl
                            ' As with Sex, both a missing selection and an empty Value count as a
                            ' blank Grade.
                            If cmbGrade.SelectedItem IsNot Nothing Then
                                If cmbGrade.SelectedItem.Value.ToString().Trim().Length > 0 Then
                                    TNM7_DataCard.grade = cmbGrade.SelectedItem.Value.ToString().Trim()
                                Else
                                    ' Focus goes to 440 only if no earlier row was blank.
                                    If focusField = 0 Then
                                        focusField = 440
                                    End If
                                    errCode = TNM_Staging.ErrorCode.Error
                                    sbMSG.Append(vbNewLine + "Grade")
                                End If
                            Else
                                ' Same handling as the empty-Value case above, so the caller
                                ' cannot tell the two blank cases apart from the message.
                                If focusField = 0 Then
                                    focusField = 440
                                End If
                                errCode = TNM_Staging.ErrorCode.Error
                                sbMSG.Append(vbNewLine + "Grade")
                            End If
                        End If
                End Select
            Next

            ' The message is built only after every row is read, so it lists all blank items, not
            ' just the first; when nothing is blank it is an empty string.
            msgTxt = sbMSG.ToString()
            ' Returning Error does not undo values already stored in TNM7_DataCard from filled
            ' items in the same call.
            Return errCode

        Catch ex As Exception
            ' MessageBox.Show(text, caption) puts the exception message in the caption and the
            ' fixed text in the body. After the Catch the function reaches its end with no Return,
            ' so the caller gets the default ErrorCode value. msgTxt keeps its incoming value, and
            ' focusField keeps whatever was set before the failure.
            MessageBox.Show("Problem found in CalculateSelectedSchema", ex.Message)

        End Try
    End Function

End Module
