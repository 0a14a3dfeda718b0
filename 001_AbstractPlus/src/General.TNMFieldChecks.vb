' Checks whether the screen values needed for TNM staging are filled in, and reacts to staging
' error codes by showing messages, moving focus or writing fixed codes into TNM fields.
' DoErrorAction switches on an ErrorAction code. For requiredValueIsMissing it builds a table of
' required item numbers, and IsValueMissing checks that table against the screen through
' GetFieldValue. IsValueMissing returns blanks as a newline-separated list plus the first blank
' item to focus, and it also copies non-blank site-specific factor values into TNM7_DataCard. The
' Set routines write codes through SetDefaultValue, and SetTNMValueToUnknown mirrors them into
' TNM7_DataCard. Every routine branches on TNMType being "clinical" or "pathological", and each
' one logs and rethrows any exception.
Imports System.Text
Imports System.IO
Imports System.Net.Mail
Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Text.RegularExpressions.Regex
Imports System.Data.SqlClient


Imports System.Windows.Forms
Imports System.Data
Imports System.Drawing.Imaging
Imports AbstractPlus.BLL
Imports AbstractPlus.Entities
Imports AbstractPlus.TNM7
Imports AbstractPlus.Common
Imports AbstractPlus.DAL
Imports AbstractPlus.NAACCRLayout
Imports AbstractPlus.EditHelper
Imports AbstractPlus.TNM9
Imports AbstractPlus.Neoadjuvant
Imports System.Collections.Generic
Imports AbstractPlus.Logger
Imports TNM_Staging
Imports AbstractPlus.InterOp
Imports TNM9_Csharp_Staging
Imports System.Linq
Partial Module General

#Region "TNM Field Checking Logic"
    '' Sometimess during staging process we need to check whether required TNM data iteme has invalud values or no values measn default value or blank.
    Private Function IsValueMissing(ByVal fieldList As DataTable, ByVal TNMType As String, ByRef MissingValueList As String, ByRef focusField As Integer) As Boolean
        ' The rows of fieldList drive the loop, so labels are added in row order, not in the order
        ' of the Case list below. fieldList must have NAACCRItemNumber and DataElementName
        ' columns, like the table DoErrorAction builds. focusField is written only while it is 0.
        ' A caller that passes a nonzero value keeps it; otherwise it ends up as the first blank
        ' item met.
        Dim missingValue As New Text.StringBuilder
        Try
            ' Reused by every Case; each Case overwrites it before reading it, so no value carries
            ' over from one row to the next.
            Dim valueFromScreen As String
            ' A row whose item number matches no Case is skipped without a message, so a new
            ' required item is checked only once a Case is added for it.
            For Each Row As DataRow In fieldList.Rows
                Dim fieldAlias As Integer
                Dim fieldName As String
                ' Integer.Parse throws on an empty or non-numeric item number. That ends the whole
                ' check in the Catch, where it is logged and rethrown.
                fieldAlias = Integer.Parse(Row.Item("NAACCRItemNumber").ToString)
                fieldName = Row.Item("DataElementName").ToString
                ' Every Case reads the current screen value and treats it as missing when it is
                ' empty after Trim, so a field holding only spaces counts as blank.
                Select Case fieldAlias

                    Case 220
                        valueFromScreen = GetFieldValue(220)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Sex")
                            ' Example: focusField starts at 0 and rows 220 then 440 are both
                            ' blank. focusField becomes 220 and stays there when 440 is checked,
                            ' because it is no longer 0.
                            If focusField = 0 Then
                                focusField = 220
                            End If
                        Else

                        End If
                    ' Sex, Age, Grade and Behavior Code are checked for every TNMType; no clinical
                    ' or pathological test guards them.
                    Case 230
                        valueFromScreen = General.GetFieldValue(230)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Age")
                            If focusField = 0 Then
                                focusField = 230
                            End If
                        Else

                        End If
                    ' Same pattern as Sex and Age: a blank adds the label and, if none was set
                    ' yet, makes this item the focus target.
                    Case 440
                        valueFromScreen = General.GetFieldValue(440)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Grade")
                            If focusField = 0 Then
                                focusField = 440
                            End If
                        Else

                        End If

                    ' Behavior Code is the last item checked regardless of staging type; the items
                    ' after it depend on TNMType.
                    Case 523
                        valueFromScreen = General.GetFieldValue(523)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Behavior Code ICD-O-3")
                            If focusField = 0 Then
                                focusField = 523
                            End If
                        Else

                        End If
                    ' The clinical items T, N, M, stage group and descriptor are checked only when
                    ' TNMType in lower case equals "clinical". There is no Trim, so " clinical"
                    ' with a space skips all five, unlike the trimmed comparisons in
                    ' DoErrorAction.
                    Case 940

                        If TNMType.ToLower = "clinical" Then
                            valueFromScreen = General.GetFieldValue(940)
                            If valueFromScreen.Trim.Length = 0 Then
                                missingValue.Append(ControlChars.NewLine + "TNM Clinical  T")
                                If focusField = 0 Then
                                    focusField = 940
                                End If
                            Else

                            End If
                        End If
                    ' Clinical N follows the same TNMType gate as clinical T; for a pathological
                    ' call this row is matched but nothing is read or added.
                    Case 950
                        If TNMType.ToLower = "clinical" Then
                            valueFromScreen = General.GetFieldValue(950)
                            If valueFromScreen.Trim.Length = 0 Then
                                missingValue.Append(ControlChars.NewLine + "TNM Clinical  N")
                                If focusField = 0 Then
                                    focusField = 950
                                End If
                            Else

                            End If
                        End If
                    ' Clinical M: a blank makes it the focus target only if T and N, or an earlier
                    ' row, did not already claim focusField.
                    Case 960
                        If TNMType.ToLower = "clinical" Then
                            valueFromScreen = General.GetFieldValue(960)
                            If valueFromScreen.Trim.Length = 0 Then
                                missingValue.Append(ControlChars.NewLine + "TNM Clinical  M")
                                If focusField = 0 Then
                                    focusField = 960
                                End If
                            Else

                            End If
                        End If
                    ' Item 970 is also the field DoErrorAction writes "99" or "88" to, so a
                    ' default written there counts as filled on a later check.
                    Case 970
                        If TNMType.ToLower = "clinical" Then
                            valueFromScreen = General.GetFieldValue(970)
                            If valueFromScreen.Trim.Length = 0 Then
                                missingValue.Append(ControlChars.NewLine + "TNM Clinical  Stage Group")
                                If focusField = 0 Then
                                    focusField = 970
                                End If
                            Else
                            End If
                        End If
                    ' DoErrorAction drops items 980 and 920 before calling here, so through that
                    ' path this Case and the 920 Case never match.
                    Case 980
                        If TNMType.ToLower = "clinical" Then
                            valueFromScreen = General.GetFieldValue(980)
                            If valueFromScreen.Trim.Length = 0 Then
                                missingValue.Append(ControlChars.NewLine + "TNM Clin Descriptor")
                                If focusField = 0 Then
                                    focusField = 980
                                End If
                            Else

                            End If
                        End If
                    ' The pathological items 880 to 920 mirror the clinical block and are checked
                    ' only when TNMType in lower case equals "pathological".
                    Case 880
                        If TNMType.ToLower = "pathological" Then
                            valueFromScreen = General.GetFieldValue(880)
                            If valueFromScreen.Trim.Length = 0 Then
                                missingValue.Append(ControlChars.NewLine + "TNM Pathological T")
                                If focusField = 0 Then
                                    focusField = 880
                                End If
                            Else

                            End If
                        End If
                    Case 890
                        If TNMType.ToLower = "pathological" Then
                            valueFromScreen = General.GetFieldValue(890)
                            If valueFromScreen.Trim.Length = 0 Then
                                missingValue.Append(ControlChars.NewLine + "TNM Pathological N")
                                If focusField = 0 Then
                                    focusField = 890
                                End If
                            Else

                            End If
                        End If
                    ' Pathological M uses the same blank test; a value of "99" written by
                    ' SetTNMValueToUnknown is not blank and passes.
                    Case 900
                        If TNMType.ToLower = "pathological" Then
                            valueFromScreen = General.GetFieldValue(900)
                            If valueFromScreen.Trim.Length = 0 Then
                                missingValue.Append(ControlChars.NewLine + "TNM Pathological M")
                                If focusField = 0 Then
                                    focusField = 900
                                End If
                            Else

                            End If
                        End If
                    ' Item 910 is the pathological stage group; a default of "88" or "99" written
                    ' elsewhere in this file makes it non-blank.
                    Case 910
                        If TNMType.ToLower = "pathological" Then
                            valueFromScreen = General.GetFieldValue(910)
                            If valueFromScreen.Trim.Length = 0 Then
                                missingValue.Append(ControlChars.NewLine + "TNM Path Stage Group")
                                If focusField = 0 Then
                                    focusField = 910
                                End If
                            Else
                            End If
                        End If
                    ' Like 980, item 920 is filtered out of the table DoErrorAction passes, so
                    ' this Case runs only for other callers.
                    Case 920
                        If TNMType.ToLower = "pathological" Then
                            valueFromScreen = General.GetFieldValue(920)
                            If valueFromScreen.Trim.Length = 0 Then
                                missingValue.Append(ControlChars.NewLine + "TNM Path Descriptor")
                                If focusField = 0 Then
                                    focusField = 920
                                End If
                            Else

                            End If
                        End If
                    ' The Site Specific Factor cases add one more rule. A non-blank value is
                    ' copied into the matching TNM7_DataCard ssf field unless its trimmed text
                    ' equals unavailable_value. So this check also fills the data card, not only
                    ' the missing list.
                    Case 2880
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2880)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 1")
                            If focusField = 0 Then
                                focusField = 2880
                            End If
                        Else
                            ' The comparison uses the trimmed text, but the untrimmed text is
                            ' stored: " 010 " is stored with its spaces, and " 988 " is not
                            ' stored. When nothing is stored, this code leaves the card field as
                            ' it was.
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf1 = valueFromScreen
                            End If

                        End If
                    ' Factors 1 to 6 sit on items 2880 to 2930 in steps of 10. Item 2890 goes to
                    ' ssf2 and item 2900 to ssf3.
                    Case 2890
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2890)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 2")
                            If focusField = 0 Then
                                focusField = 2890
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf2 = valueFromScreen
                            End If
                        End If
                    ' Factor 3 follows the same blank test and card copy as factors 1 and 2.
                    Case 2900
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2900)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 3")
                            If focusField = 0 Then
                                focusField = 2900
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf3 = valueFromScreen
                            End If
                        End If
                    ' Factor 4, item 2910, writes ssf4 under the same rule.
                    Case 2910
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2910)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 4")
                            If focusField = 0 Then
                                focusField = 2910
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf4 = valueFromScreen
                            End If
                        End If
                    ' Factor 5, item 2920: a blank is reported, any other value except
                    ' unavailable_value reaches ssf5.
                    Case 2920
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2920)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 5")
                            If focusField = 0 Then
                                focusField = 2920
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf5 = valueFromScreen
                            End If
                        End If
                    ' Factor 6, item 2930, is the last of the steps-of-10 numbering.
                    Case 2930
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2930)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 6")
                            If focusField = 0 Then
                                focusField = 2930
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf6 = valueFromScreen
                            End If
                        End If
                    ' From here, factor numbers run on items 2861 to 2879, one per item. 2861 is
                    ' ssf7 and 2879 is ssf25, so the item number alone does not show the factor
                    ' order.
                    Case 2861
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2861)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 7")
                            If focusField = 0 Then
                                focusField = 2861
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf7 = valueFromScreen
                            End If
                        End If
                    ' Factor 8 is item 2862 and writes ssf8.
                    Case 2862
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2862)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 8")
                            If focusField = 0 Then
                                focusField = 2862
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf8 = valueFromScreen
                            End If
                        End If
                    Case 2863
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2863)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 9")
                            If focusField = 0 Then
                                focusField = 2863
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf9 = valueFromScreen
                            End If
                        End If
                    ' Factor 10 is item 2864 and writes ssf10.
                    Case 2864
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2864)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 10")
                            If focusField = 0 Then
                                focusField = 2864
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf10 = valueFromScreen
                            End If
                        End If
                    Case 2865
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2865)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 11")
                            If focusField = 0 Then
                                focusField = 2865
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf11 = valueFromScreen
                            End If
                        End If
                    ' Factor 12 is item 2866; its label and card field both carry the number 12.
                    Case 2866
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2866)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 12")
                            If focusField = 0 Then
                                focusField = 2866
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf12 = valueFromScreen
                            End If
                        End If
                    Case 2867
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2867)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 13")
                            If focusField = 0 Then
                                focusField = 2867
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf13 = valueFromScreen
                            End If
                        End If
                    Case 2868
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2868)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 14")
                            If focusField = 0 Then
                                focusField = 2868
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf14 = valueFromScreen
                            End If
                        End If
                    ' Factor 15 is item 2869 and writes ssf15.
                    Case 2869
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2869)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 15")
                            If focusField = 0 Then
                                focusField = 2869
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf15 = valueFromScreen
                            End If
                        End If
                    Case 2870
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2870)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 16")
                            If focusField = 0 Then
                                focusField = 2870
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf16 = valueFromScreen
                            End If
                        End If
                    ' Factor 17 is item 2871 and writes ssf17.
                    Case 2871
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2871)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 17")
                            If focusField = 0 Then
                                focusField = 2871
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf17 = valueFromScreen
                            End If
                        End If
                    Case 2872
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2872)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 18")
                            If focusField = 0 Then
                                focusField = 2872
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf18 = valueFromScreen
                            End If
                        End If
                    Case 2873
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2873)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 19")
                            If focusField = 0 Then
                                focusField = 2873
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf19 = valueFromScreen
                            End If
                        End If


                    ' Factor 20 is item 2874 and writes ssf20.
                    Case 2874
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2874)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 20")
                            If focusField = 0 Then
                                focusField = 2874
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf20 = valueFromScreen
                            End If
                        End If
                    Case 2875
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2875)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 21")
                            If focusField = 0 Then
                                focusField = 2875
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf21 = valueFromScreen
                            End If
                        End If
                    ' Factor 22 is item 2876 and writes ssf22.
                    Case 2876
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2876)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 22")
                            If focusField = 0 Then
                                focusField = 2876
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf22 = valueFromScreen
                            End If
                        End If
                    Case 2877
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2877)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(ControlChars.NewLine + "Site Specific Factor 23")
                            If focusField = 0 Then
                                focusField = 2877
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf23 = valueFromScreen
                            End If
                        End If
                    ' vbNewLine and ControlChars.NewLine are both carriage return plus line feed,
                    ' so factors 24 and 25 are separated like every other entry.
                    Case 2878
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2878)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(vbNewLine + "Site Specific Factor 24")
                            If focusField = 0 Then
                                focusField = 2878
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf24 = valueFromScreen
                            End If
                        End If
                    ' Factor 25, item 2879, is the last case. Any item number after it in
                    ' fieldList falls through the Select unchecked.
                    Case 2879
                        Dim unavailable_value As String = "988"
                        valueFromScreen = General.GetFieldValue(2879)
                        If valueFromScreen.Trim.Length = 0 Then
                            missingValue.Append(vbNewLine + "Site Specific Factor 25")
                            If focusField = 0 Then
                                focusField = 2879
                            End If
                        Else
                            If valueFromScreen.Trim <> unavailable_value Then
                                TNM7_DataCard.ssf25 = valueFromScreen
                            End If
                        End If
                End Select
            Next
            ' This assignment runs on every normal return, even when the list is empty, so
            ' whatever the caller passed in MissingValueList is replaced.
            MissingValueList = missingValue.ToString
            ' Every entry starts with a newline followed by a non-empty label, so a non-empty
            ' trimmed result means at least one blank. Example: only Grade blank gives NewLine +
            ' "Grade" and returns True.
            If missingValue.ToString.Trim.Length > 0 Then
                Return True
            Else
                ' False means no row hit a blank Case. The ssf copies into TNM7_DataCard may still
                ' have happened.
                Return False
            End If
        Catch ex As Exception
            ' On failure, focusField and any ssf fields keep the changes made so far, while
            ' MissingValueList stays as the caller passed it, because it is assigned only after
            ' the loop.
            Log.Write("Problem found in General.IsValueMissing", ex.Message, True)
            Throw ex
        End Try

    End Function

#End Region

#Region " Set TNM value"
    '' This part contains log for the value in the TNM fields, such as set unknown value or blank after human entered an invalud value or unknown stage group was derived after staging derivation within NCI TNM staging EXE.
    '' All schema have the code for unknow value except few schemas do not have unknow value like penis, anus, appendix etc which are listed in AbstractPlus.TNM7.Method.
    Public Sub DoErrorAction(ByVal ErrorActionCode As Integer, ByVal TNMType As String, Optional ByVal clinicalStagingError As TNM_Staging.ErrorCode = Nothing, Optional ByVal pathologicError As TNM_Staging.ErrorCode = Nothing)

        ' Shows a message for the error code and then, depending on the code, moves focus to the
        ' offending field, writes a default through the Set routines, or runs the blank-field
        ' check. Codes with empty Cases, and codes with no Case at all, do nothing.
        Try

            ' ErrorActionCode is an Integer compared with ErrorAction members, so any integer can
            ' arrive, and one with no match passes through with no effect.
            Select Case ErrorActionCode
                ' SetDefaultValueForTNMField writes "88" to item 3650 for clinical or 3655 for
                ' pathological. The T, N and M items themselves are not changed by this branch.
                Case ErrorAction.setTNMToDefaultValue
                    MessageBox.Show("TNM staging is not applicable for this diagnosis. TNM fields be defaulted with 88", "TNM Staging", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    SetDefaultValueForTNMField(TNMType)
                ' Makes the same write as the case above, but shows it as an information message
                ' instead of an error.
                Case ErrorAction.setSchemaDesctriptorToDefaultValue
                    MessageBox.Show("A valid schema discriminator is required" + ControlChars.NewLine + "T, N, and M Fields reset to default value 88", "Schema Discriminator", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    SetDefaultValueForTNMField(TNMType)
                    Exit Sub
                ' Each invalid-factor case only informs the user and moves the cursor to the field
                ' holding the bad value. No value is changed, and TNMType is not consulted.
                Case ErrorAction.clinical_T_factor_error
                    MessageBox.Show("Entered value for Clinical T is not valid. Please check", "TNM Staging", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Abstract.SetFocusCtl(940)
                    Exit Sub
                Case ErrorAction.clinical_N_factor_error
                    MessageBox.Show("Entered value for Clinical N is not valid. Please check", "TNM Staging", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Abstract.SetFocusCtl(950)
                    Exit Sub
                Case ErrorAction.clinical_M_factor_error
                    MessageBox.Show("Entered value for Clinical M is not valid. Please check", "TNM Staging", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Clinical M maps to item 960, the same number IsValueMissing uses for that
                    ' label.
                    Abstract.SetFocusCtl(960)
                    Exit Sub
                Case ErrorAction.clinical_stage_group_factor_error
                    MessageBox.Show("Entered value for TNM Clin Stage Group is not valid. Please check", "TNM Staging", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Abstract.SetFocusCtl(970)
                    Exit Sub
                Case ErrorAction.pathological_T_factor_error
                    MessageBox.Show("Entered value for Pathological T is not valid. Please check", "TNM Staging", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' The pathological focus targets are 880, 890, 900 and 910, matching the
                    ' pathological Cases in IsValueMissing.
                    Abstract.SetFocusCtl(880)
                    Exit Sub
                Case ErrorAction.pathological_N_factor_error
                    MessageBox.Show("Entered value for Pathological N is not valid. Please check", "TNM Staging", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Abstract.SetFocusCtl(890)
                    Exit Sub
                Case ErrorAction.pathological_M_factor_error
                    MessageBox.Show("Entered value for Pathological M is not valid. Please check", "TNM Staging", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Abstract.SetFocusCtl(900)
                    Exit Sub
                Case ErrorAction.pathological_stage_group_factor_error
                    MessageBox.Show("Entered value for Pathological Stage Group is not valid. Please check", "TNM Staging", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Abstract.SetFocusCtl(910)
                    Exit Sub
                ' Only a Debug trace is written. Debug output is left out of builds without DEBUG,
                ' so the user sees nothing from this code.
                Case ErrorAction.showErrorMsgOnly
                    Debug.WriteLine("Calling program must identify required data items and notify user that an element was missing and allow user to enter a value for the missing element.")
                ' This case calls SetDefaultValueForDerivedStageGroup, a different routine from
                ' SetDefaultValueForStageGroup used by the next case.
                Case ErrorAction.schemaDoesNotHaveStageGroup
                    MessageBox.Show("Stage Groups are not defined for this schema" + ControlChars.NewLine + "Derived stage group field will be set to default for Not Applicable", "Stage Group", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    SetDefaultValueForDerivedStageGroup(TNMType)
                ' After telling the user to change values, this case writes "88" to stage group
                ' item 970 or 910 through SetDefaultValueForStageGroup.
                Case ErrorAction.cannotDeriveStageGroup
                    MessageBox.Show("Combination of T, N, and M values does not allow derivation of stage group" + ControlChars.NewLine + "Please enter different values(s)", "Stage Group", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    SetDefaultValueForStageGroup(TNMType)
                ' Unlike the case above, no field is written; the user has to edit T, N or M
                ' before staging again.
                Case ErrorAction.tnmStagingAlgorithmError
                    MessageBox.Show("Combination of T, N, and M values produces an error" + ControlChars.NewLine + "Please change the T, N, and/or M values", "Stage Group", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case ErrorAction.unknownStageGroup
                    MessageBox.Show("Combination of T, N, and M values is an unknown stage group" + ControlChars.NewLine + TNMType + " Stage Group fields will be set to default for Unknown", "Stage Group", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' These comparisons ignore case, like the ToLower checks elsewhere.
                    ' Only "clinical" or "pathological", with surrounding spaces allowed, sets the
                    ' stage group to "99". The message above is shown in every case and repeats
                    ' TNMType as given.
                    If TNMType.Trim.ToLower = "clinical" Then
                        SetDefaultValue(970, "99")
                    End If
                    If TNMType.Trim.ToLower = "pathological" Then
                        SetDefaultValue(910, "99")
                    End If
                ' Builds a two-column table in the shape IsValueMissing reads, fills it with the
                ' schema's required items, and asks the user whether to continue when any are
                ' blank.
                Case ErrorAction.requiredValueIsMissing
                    Dim item As TNM_Staging.TableInfo
                    ' Columns added without a type hold strings, so IsValueMissing parses the item
                    ' number back with Integer.Parse.
                    Dim dt As New DataTable

                    dt.Columns.Add("NAACCRItemNumber")
                    dt.Columns.Add("DataElementName")

                    Dim missingValue As New Text.StringBuilder
                    Dim missingValueList As String = String.Empty
                    ' focusField starts at 0 and is passed ByRef first to
                    ' IsSchemaDescriptorValueMissing and then to IsValueMissing. If the first call
                    ' leaves it nonzero, IsValueMissing keeps that value.
                    Dim focusField As Integer
                    ' Required items are loaded only when IsSchemaDescriptorValueMissing returns
                    ' True. Otherwise dt stays empty, and IsValueMissing below returns False with
                    ' no prompt.
                    If TNMType.ToLower = "clinical" Then

                        If TNM9_Method.IsSchemaDescriptorValueMissing(Nothing, TNMType, missingValueList, focusField) Then
                            ' CType to List(Of TableInfo) raises InvalidCastException if
                            ' GetRequiredDataItems returns any other type, which ends in the
                            ' Catch.
                            For Each item In CType(TNM7_Method.TNM7_StageObject.GetRequiredDataItems(TNM7_Method.TNM7_SchemaNumber), List(Of TNM_Staging.TableInfo))
                                ' Items 980 and 920 are kept out of the table, so the descriptor
                                ' Cases in IsValueMissing are not reached from here.
                                If item.naaccrItemNumber <> 980 AndAlso item.naaccrItemNumber <> 920 Then
                                    Debug.WriteLine(item.naaccrItemNumber)
                                    dt.Rows.Add(item.naaccrItemNumber, item.dataElement)
                                End If
                            Next
                        End If
                    End If

                    ' The pathological block repeats the clinical one with the same TNM7 schema
                    ' number and required list. Only the TNMType gate differs, so at most one
                    ' block runs.
                    If TNMType.ToLower = "pathological" Then

                        If TNM9_Method.IsSchemaDescriptorValueMissing(Nothing, TNMType, missingValueList, focusField) Then
                            For Each item In CType(TNM7_Method.TNM7_StageObject.GetRequiredDataItems(TNM7_Method.TNM7_SchemaNumber), List(Of TNM_Staging.TableInfo))
                                If item.naaccrItemNumber <> 980 AndAlso item.naaccrItemNumber <> 920 Then
                                    Debug.WriteLine(item.naaccrItemNumber)
                                    dt.Rows.Add(item.naaccrItemNumber, item.dataElement)
                                End If
                            Next
                        End If
                    End If


                    ' IsValueMissing replaces missingValueList with its own list, so text left by
                    ' IsSchemaDescriptorValueMissing is not shown in the prompt. A True result
                    ' always comes with a nonzero focusField, because IsValueMissing sets it at
                    ' the first blank while it is still 0.
                    If IsValueMissing(dt, TNMType, missingValueList, focusField) Then
                        ' Example: with Sex and Grade blank, the message body lists "Sex" and
                        ' "Grade" on separate lines under the first line. Yes writes the default;
                        ' No returns the user to the first blank field.
                        If MessageBox.Show("Data item needed to derive stage group(s) is blank" + ControlChars.NewLine + missingValueList + ControlChars.NewLine + ControlChars.NewLine + "Would you like to calculate staging?", "Stage Group", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

                            ' Answering Yes writes "99" to item 3650 or 3655 instead of moving the
                            ' cursor. This comparison uses Trim and ToLower, so "Clinical"
                            ' matches here as it does in the ToLower checks above.
                            If TNMType.Trim.ToLower = "clinical" Then
                                SetDefaultValue(3650, "99")
                            End If
                            If TNMType.Trim.ToLower = "pathological" Then
                                SetDefaultValue(3655, "99")
                            End If

                        Else
                            ' The target is the first blank item in table order, unless
                            ' IsSchemaDescriptorValueMissing had already set focusField.
                            Abstract.SetFocusCtl(focusField)
                        End If

                    End If

                ' These codes match but run nothing, so the call returns without a message or
                ' field change.
                Case ErrorAction.cannotDeriveTAndNFromTNM
                Case ErrorAction.cannotDeriveTFromT1
                Case ErrorAction.cannotDeriveMFromM1
                Case ErrorAction.clinicalValuesMustBeFromSameChart
                Case ErrorAction.pathologicalValuesMustBeFromSameChart
                Case ErrorAction.pathologicValuesUnknown
            End Select

        Catch ex As Exception
            ' An exception from a Set routine or from IsValueMissing is already logged there, and
            ' is logged again here under this routine's name before being rethrown.
            Log.Write("Problem occurred  in General.DoErrorAction", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Sets TNM fields to unknown
    ''' </summary>
    ''' <param name="TNMType"></param>
    ''' <remarks></remarks>
    Public Sub SetTNMValueToUnknown(ByVal TNMType As String)
        ' Clears the 3650 or 3655 control, then writes "99" to T, N and M and blanks the stage
        ' group, both on screen through SetDefaultValue and in TNM7_DataCard, so screen and card
        ' agree. A TNMType other than the two names, compared after ToLower without Trim, changes
        ' nothing.
        Try
            If TNMType.ToLower = "clinical" Then
                ' Controls.Find with True searches every nested control of g_pnlMain by Name. The
                ' Length check avoids indexing an empty array when the control is not on the
                ' panel.
                If g_pnlMain.Controls.Find("3650", True).Length > 0 Then
                    g_pnlMain.Controls.Find("3650", True)(0).Text = ""
                End If
                ' Each pair writes the screen first and the card second. If SetDefaultValue
                ' throws, the card field for that item keeps its old value.
                SetDefaultValue("940", "99") : TNM7_DataCard.clinical_T = "99"
                SetDefaultValue("950", "99") : TNM7_DataCard.clinical_N = "99"
                SetDefaultValue("960", "99") : TNM7_DataCard.clinical_M = "99"
                ' The stage group gets an empty string rather than "99", both in item 970 and in
                ' clinical_stage.
                SetDefaultValue("970", "") : TNM7_DataCard.clinical_stage = ""

            End If

            If TNMType.ToLower = "pathological" Then
                ' Item 3655 is cleared only when a control with that name exists; a missing
                ' control is skipped and the field writes below still run.
                If g_pnlMain.Controls.Find("3655", True).Length > 0 Then
                    g_pnlMain.Controls.Find("3655", True)(0).Text = ""
                End If
                ' In the pathological branch the screen T, N and M get "99", and
                ' TNM7_DataCard.path_T, path_N and path_M get the same code.
                SetDefaultValue("880", "99") : TNM7_DataCard.path_T = "99"
                SetDefaultValue("890", "99") : TNM7_DataCard.path_N = "99"
                SetDefaultValue("900", "99") : TNM7_DataCard.path_M = "99"
                ' As in the clinical branch, the pathological stage group is blanked rather than
                ' set to "99".
                SetDefaultValue("910", "") : TNM7_DataCard.path_stage = ""

            End If
        Catch ex As Exception
            ' Writes made before a failure stay in place, since nothing here rolls them back.
            Log.Write("Problem found in General.SetTNMValueToUnknown", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Writes "88" to item 3650 for "clinical" or 3655 for "pathological"; any other TNMType writes
    ''' nothing. DoErrorAction calls it for setTNMToDefaultValue and
    ''' setSchemaDesctriptorToDefaultValue.
    ''' </summary>
    Public Sub SetDefaultValueForTNMField(ByVal TNMType As String)
        Try

            If TNMType.ToLower = "clinical" Then
                SetDefaultValue(3650, "88")
            End If

            If TNMType.ToLower = "pathological" Then
                SetDefaultValue(3655, "88")
            End If
        Catch ex As Exception
            ' The log entry names General.SetDefaultValueForTNM, so that is the text to search for
            ' when tracing this routine.
            Log.Write("Problem found in General.SetDefaultValueForTNM", ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Writes "88" to stage group item 970 for clinical or 910 for pathological. DoErrorAction uses
    ''' it for cannotDeriveStageGroup, while its unknownStageGroup case writes "99" to the same
    ''' items directly.
    ''' </summary>
    Public Sub SetDefaultValueForStageGroup(ByVal TNMType As String)
        Try

            If TNMType.ToLower = "clinical" Then
                SetDefaultValue(970, "88")
            End If
            If TNMType.ToLower = "pathological" Then
                SetDefaultValue(910, "88")
            End If
        Catch ex As Exception
            ' The exception is logged here and rethrown, so DoErrorAction logs it a second time
            ' under its own name.
            Log.Write("Problem found in General.SetDefaultValueForStageGroup", ex.Message, True)
            Throw ex
        End Try
    End Sub


#End Region

End Module
