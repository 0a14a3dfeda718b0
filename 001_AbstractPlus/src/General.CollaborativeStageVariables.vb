Imports EDITNAACCRBLL
Imports AbstractPlus.Common
Imports AbstractPlus.Entities
Imports EDITSWrapper = EDITS50Wrapper
Imports AbstractPlus.Logger

Partial Module General


#Region "Manage Collaborative Stage Variables (2800-3700)"


    Public Function Default_CS_SSF_Values(Optional blnSilent As Boolean = False) As Boolean

        Dim blnPresent As Boolean
        Dim strDefault25 As String = String.Empty
        Dim strDefault As String = String.Empty

        ' g_bRunningDefaultSSF stays True only while this runs, and every exit path resets it.
        ' g_bGetDefaultSSF is set False only on the success path. Each failure leaves it True so
        ' defaults are requested again.
        g_bRunningDefaultSSF = True
        g_bGetDefaultSSF = True

        Dim i As Integer
        Dim iTableNum As Integer
        Dim bSilent As Boolean = False
        If blnSilent Then
            bSilent = True
        End If

        'Check to ensure required schema values are present
        If Not VerifySchemaRequiredValues(bSilent) Then
            If Not blnSilent Then MessageBox.Show(My.Resources.MissingCSLookupRequiredValues, My.Resources.CSLookupMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            g_bRunningDefaultSSF = False
            g_bGetDefaultSSF = True
            Return False
        End If

        'No stage for pre2004, so skip if pre2004
        If Not g_bPre2004NoCS Then
            'Check SSF Item 25 for default value
            strDefault25 = GetAbstractValues("2879", blnPresent)

            ' Uses And, not AndAlso, so Trim is still evaluated when blnPresent is False.
            If blnPresent And strDefault25.Trim = String.Empty Then
                'Go to common dialog function and fill in default
                If Not Populate_SSF25() Then
                    g_bRunningDefaultSSF = False
                    g_bGetDefaultSSF = True
                    Return False
                End If
                'assign current schema number
                If Not RetrieveSchemaNumber(g_iSchemaNumber) Then
                    g_bRunningDefaultSSF = False
                    g_bGetDefaultSSF = True
                    Return False
                End If

                iTableNum = 10
                ' The loop index i maps to library table i + 9. For example, i = 1 reads table 10
                ' into item 2880, and i = 7 reads table 16 into item 2861, so the order of these
                ' cases must match the table order.
                For i = 1 To 24
                    'Either populates the SSFs with software values,
                    'or clears them and puts focus on them, depending on the current abstract's site and histology.
                    Select Case i
                        Case 1 : strDefault = "2880"
                        Case 2 : strDefault = "2890"
                        Case 3 : strDefault = "2900"
                        Case 4 : strDefault = "2910"
                        Case 5 : strDefault = "2920"
                        Case 6 : strDefault = "2930"
                        Case 7 : strDefault = "2861"
                        Case 8 : strDefault = "2862"
                        Case 9 : strDefault = "2863"
                        Case 10 : strDefault = "2864"
                        Case 11 : strDefault = "2865"
                        Case 12 : strDefault = "2866"
                        Case 13 : strDefault = "2867"
                        Case 14 : strDefault = "2868"
                        Case 15 : strDefault = "2869"
                        Case 16 : strDefault = "2870"
                        Case 17 : strDefault = "2871"
                        Case 18 : strDefault = "2872"
                        Case 19 : strDefault = "2873"
                        Case 20 : strDefault = "2874"
                        Case 21 : strDefault = "2875"
                        Case 22 : strDefault = "2876"
                        Case 23 : strDefault = "2877"
                        Case 24 : strDefault = "2878"
                    End Select
                    Process_SSF_Defaults(strDefault, iTableNum, True)
                    iTableNum += 1
                Next

                'item 2935 cs version 
                Populate_CSVersion_SSF()

            End If

            ' This also runs when item 2879 is already filled or not present, so defaults count as
            ' fetched without refilling the 24 factors.
            g_bGetDefaultSSF = False
            g_bRunningDefaultSSF = False

        Else
            g_bRunningDefaultSSF = False
            g_bGetDefaultSSF = True
            Return False
        End If

        Return True

    End Function

    Public Function Recheck_CS_SSF_Values() As Boolean
        Dim iTableNum As Integer
        Dim strDefault As String = String.Empty

        g_bRunningDefaultSSF = True
        'Check to ensure  schema required values are represent
        If Not VerifySchemaRequiredValues() Then
            MessageBox.Show(My.Resources.MissingCSLookupRequiredValues, My.Resources.CSLookupMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            g_bRunningDefaultSSF = False
            Return False
        End If

        ' Item 2879 is re-prompted only when it is the control being edited. The other factors are
        ' always rechecked.
        If g_Control.Tag = "2879" Then
            If Not Populate_SSF25() Then
                g_bRunningDefaultSSF = False
                Return False
            End If
        End If

        'assign current schema number
        If Not RetrieveSchemaNumber(g_iSchemaNumber) Then
            g_bRunningDefaultSSF = False
            Return False
        End If

        iTableNum = 10
        'Make sure CS variables have defaults values read (their own separate input dialog box), if available
        For i As Integer = 1 To 24

            Select Case i
                Case 1 : strDefault = "2880"
                Case 2 : strDefault = "2890"
                Case 3 : strDefault = "2900"
                Case 4 : strDefault = "2910"
                Case 5 : strDefault = "2920"
                Case 6 : strDefault = "2930"
                Case 7 : strDefault = "2861"
                Case 8 : strDefault = "2862"
                Case 9 : strDefault = "2863"
                Case 10 : strDefault = "2864"
                Case 11 : strDefault = "2865"
                Case 12 : strDefault = "2866"
                Case 13 : strDefault = "2867"
                Case 14 : strDefault = "2868"
                Case 15 : strDefault = "2869"
                Case 16 : strDefault = "2870"
                Case 17 : strDefault = "2871"
                Case 18 : strDefault = "2872"
                Case 19 : strDefault = "2873"
                Case 20 : strDefault = "2874"
                Case 21 : strDefault = "2875"
                Case 22 : strDefault = "2876"
                Case 23 : strDefault = "2877"
                Case 24 : strDefault = "2878"
            End Select

            ' Passing False means factors with no library default are cleared and unlocked, not
            ' left as they are.
            Process_SSF_Defaults(strDefault, iTableNum, False)
            iTableNum += 1
        Next

        'item 2935 cs version 
        Populate_CSVersion_SSF()
        g_bRunningDefaultSSF = False
        Return True

    End Function

    Private Function Populate_SSF25() As Boolean
        ' Uses the default CSLookup form instance, which is closed on both outcomes.
        Dim frmCSLookup As CSLookup = CSLookup

        Try
            With frmCSLookup
                DisableWindowCloseButton(CSLookup)
                .sFieldLabel = GetNAACCRDescription(2879)
                .sFieldNumber = "2879"
                .sTable = CStr(CommonLookups.CollabLookup)
                ' Keeps the combo drop-down from opening on focus while the lookup form is shown.
                ShowComboDropDownOnFocus = False
                .CalculateCSLookupValues("CollabLookup", True)

                'This populates the array with the values from the table
                If Not .bReturn Then
                    .Close()
                    Return False
                Else
                    .Close()
                    frmCSLookup = Nothing
                End If
            End With
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function RetrieveSchemaNumber(ByRef iSchemaNum As Integer) As Boolean
        Dim strSiteRange As String = String.Empty
        Dim strHist As String = String.Empty
        Dim strDateDx As String = String.Empty

        Try
            strDateDx = GetAbstractValues("2879")

            'Get Schema value to determine which set of info to retrieve
            strSiteRange = GetAbstractValues("400")

            'Handle Histology and Behavior codes
            strHist = GetAbstractValues("522")

            ' Returns False with no message when site or histology is empty. A message is shown
            ' only when the library rejects the combination.
            If strSiteRange = String.Empty Or strHist = String.Empty Then
                Return False
            End If

            'Get Schema number
            If Not objCStage.GetSchemaNumber(strSiteRange, strHist, strDateDx, iSchemaNum) Then
                g_bInvalidSchema = True
                MessageBox.Show(My.Resources.CSLookupSite_HistErrorMsg, My.Resources.CSLookupSite_HistErrorMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' The caller passes g_iSchemaNumber by reference, so a failed lookup resets the
                ' stored schema to 0. ValidateSchemaNumber treats 0 as "not yet retrieved".
                iSchemaNum = 0
                Return False
            Else
                g_bInvalidSchema = False
            End If

            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Sub Populate_CSVersion_SSF()
        Dim strCSVersion As String = String.Empty

        Try
            'Retrieve CS version from stage dll for use as the default
            strCSVersion = objCStage.getVersion.Substring(0, 6)

            'Check if item 2935 has an entry
            If GetAbstractValues("2935").Trim = "" Then
                UpdateAbstractFieldData(strCSVersion, "2935")
            End If

            'Check if item 2937 has an entry
            If GetAbstractValues("2937").Trim = "" Then
                UpdateAbstractFieldData(strCSVersion, "2937")
            ElseIf g_bCSInputChanged Then
                UpdateAbstractFieldData(strCSVersion, "2937")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns no value. With bDefaultOnly True, a field with no library default is left alone.
    ''' With False, as in a recheck, such a field is cleared and unlocked, but only when the field
    ''' is not present and not FieldProtected.
    ''' </summary>
    Private Function Process_SSF_Defaults(ByVal strField As String, ByVal iTableNum As Integer, ByVal bDefaultOnly As Boolean) As Boolean
        Dim strDefault25 As String
        Dim blnPresent As Boolean
        Dim strAbsValue As String

        Try
            'Reads SSF defaults (from NAACCR-specified table)
            strDefault25 = objCStage.GetDefaultSSFValue(g_iSchemaNumber, iTableNum)

            'If a default value has been read from the stage dll, make sure to fill in
            If Not strDefault25.Trim = String.Empty Then

                Dim iRow As Integer
                iRow = objNAACCRDict.GetIndexByNAACCRNumber(CStr(CInt(strField)), objbuffer)

                strAbsValue = GetAbstractValues(strField, blnPresent)

                ' An unprotected field is always overwritten with the library default. A
                ' FieldProtected field gets the default only while its current value is empty. In
                ' both cases the field and its button are locked and flagged FieldProtectedSSF.
                If Not CBool(objbuffer.Rows(iRow)("FieldProtected")) Then
                    UpdateAbstractFieldData(strDefault25, strField)
                    objbuffer.Rows(iRow)("FieldProtectedSSF") = True
                    SetAbstractFieldsStatus(strField, False)
                    SetAbstractFieldsStatus("btn" & strField, False)

                ElseIf strAbsValue = "" Then
                    Abstract.UpdateAbstractFieldData(strDefault25, strField)
                    objbuffer.Rows(objNAACCRDict.GetIndexByNAACCRNumber(CStr(CInt(strField)), objbuffer)).Item("FieldProtectedSSF") = True
                    SetAbstractFieldsStatus(strField, False)
                    SetAbstractFieldsStatus("btn" & strField, False)
                End If
            Else
                If Not bDefaultOnly And strDefault25.Trim = String.Empty Then

                    Call GetAbstractValues(strField, blnPresent)
                    If Not blnPresent Then
                        If Not CBool(objbuffer.Rows(objNAACCRDict.GetIndexByNAACCRNumber(CStr(CInt(strField)), objbuffer)).Item("FieldProtected")) Then
                            UpdateAbstractFieldData(String.Empty, strField)
                            objbuffer.Rows(objNAACCRDict.GetIndexByNAACCRNumber(CStr(CInt(strField)), objbuffer)).Item("FieldProtectedSSF") = False
                            SetAbstractFieldsStatus(strField, True)
                            SetAbstractFieldsStatus("btn" & strField, True)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Private Function VerifySchemaRequiredValues(Optional ByVal blnNofocus As Boolean = False) As Boolean
        Dim strSiteRange As String = String.Empty
        Dim strHist As String = String.Empty
        Dim strDateDx As String = String.Empty
        Dim strReportSrc As String = String.Empty

        Try
            strSiteRange = GetAbstractValues("400")
            strHist = GetAbstractValues("522")
            strDateDx = GetAbstractValues("390")
            If Not String.IsNullOrEmpty(strDateDx) Then
                ' Keeps only the year. For example, "20051231" becomes "2005".
                strDateDx = strDateDx.Substring(0, 4)
            End If

            strReportSrc = GetAbstractValues("523")

            If String.IsNullOrEmpty(strDateDx) Then
                strDateDx = CStr(0)
            End If

            ' An empty diagnosis date has become "0" here, so CInt succeeds and the case counts as
            ' pre-2004. Focus goes to the first missing item in this order: site, histology, date,
            ' reporting source, then the pre-2004 date.
            If strSiteRange.Trim = String.Empty Or strHist.Trim = String.Empty Or strDateDx.Trim = String.Empty Or strReportSrc.Trim = String.Empty Or CInt(strDateDx) < 2004 Then

                If strSiteRange.Trim = String.Empty Then
                    If Not blnNofocus Then Call SetFocusCtl("400")
                ElseIf strHist.Trim = String.Empty Then
                    If Not blnNofocus Then Call SetFocusCtl("522")
                ElseIf strDateDx.Trim = String.Empty Then
                    If Not blnNofocus Then Call SetFocusCtl("390")

                ElseIf strReportSrc.Trim = String.Empty Then
                    If Not blnNofocus Then Call SetFocusCtl("523")

                ElseIf CInt(strDateDx) < 2004 Then
                    ' Only the pre-2004 case sets g_bPre2004NoCS, and the method still returns
                    ' False. Callers therefore stop before filling any staging fields.
                    g_bPre2004NoCS = True
                    If Not blnNofocus Then Call SetFocusCtl("390")
                End If
                Return False
            ElseIf CInt(strDateDx) >= 2004 Then
                g_bPre2004NoCS = False
            End If

            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Sub ClearCS_SSF_Values(Optional ByVal ClearDefault As Boolean = False)
        Try
            ' Walks every number from 2861 to 2930. Numbers with no dictionary row return -1 and
            ' are skipped.
            For i As Integer = 2861 To 2930
                Dim iRow As Integer
                iRow = objNAACCRDict.GetIndexByNAACCRNumber(CStr(i), objbuffer)
                If iRow <> -1 Then
                    If Not CBool(objbuffer.Rows(iRow).Item("FieldProtected")) Then
                        UpdateAbstractFieldData(String.Empty, (CStr(i)))
                        objbuffer.Rows(iRow).Item("FieldProtectedSSF") = False
                        SetAbstractFieldsStatus(i, True)
                        SetAbstractFieldsStatus("btn" & i, True)
                    ElseIf ClearDefault Then
                        UpdateAbstractFieldData(String.Empty, (CStr(i)))
                        objbuffer.Rows(iRow).Item("FieldValue") = ""
                        objbuffer.Rows(iRow).Item("FieldProtectedSSF") = False
                        SetAbstractFieldsStatus(i, True)
                        SetAbstractFieldsStatus("btn" & i, True)
                    End If
                End If
            Next

            ' Forces the next Default_CS_SSF_Values call to fetch library defaults again.
            g_bGetDefaultSSF = True

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub ClearCS_Version_Values()
        For i As Integer = 2935 To 2937
            UpdateAbstractFieldData(String.Empty, (CStr(i)))
        Next
    End Sub

    Public Sub Clear_InputField_CS()
        Try
            ' Covers CS inputs 2800–2937, including items 2861–2878, 2879 and the version items.
            Dim CSinputItems() As Integer = {2800, 2810, 2820, 2830, 2840, 2850, 2851, 2852, 2853, 2854, 2860, 2861, 2862, 2863, 2864, 2865, _
                                             2866, 2867, 2868, 2869, 2870, 2871, 2872, 2873, 2874, 2875, 2876, 2877, 2878, _
                                             2879, 2880, 2890, 2900, 2910, 2920, 2930, 2935, 2936, 2937}

            For Each item As Integer In CSinputItems
                UpdateAbstractFieldData(String.Empty, (CStr(item)))
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub Clear_DerivedCSValues()
        Try
            ' CS derived output items are cleared as a single explicit list.
            Dim csDerivedItems() As Integer = {2940, 2950, 2960, 2970, 2980, 2990, 3000, 3010, 3020, 3030, _
                                               3040, 3050, 3400, 3402, 3410, 3412, 3420, 3422, 3430, 3440, 3442, _
                                               3450, 3452, 3460, 3462, 3470, 3480, 3482, 3490, 3492, 3600}

            For Each item As Integer In csDerivedItems
                UpdateAbstractFieldData(String.Empty, (CStr(item)))
            Next

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub ValidateSchemaNumber()
        Dim strItem2935 As String = String.Empty
        Dim strCSVersion As String = String.Empty
        Dim iSchemaNum As Integer

        Try

            'Get value for item 2935
            strItem2935 = GetAbstractValues("2935")

            'if empty (no value entered yet), skip out of subroutine
            If strItem2935 = String.Empty Then Exit Sub

            'Get the version of the loaded dll
            strCSVersion = objCStage.getVersion.Substring(0, 6)

            'If item 2935 came later than the version of the dll, then check
            'item 2937 (schema), otherwise skip because it won't exist
            If StrComp(strItem2935, strCSVersion, CompareMethod.Text) <= 0 Then
                'Get the current value stored for item 2937
                strItem2935 = GetAbstractValues("2937")

                'if empty (no value entered yet), skip out of subroutine
                If strItem2935 = String.Empty Then Exit Sub
            End If

            'Get new schema number
            If Not RetrieveSchemaNumber(iSchemaNum) Then Exit Sub

            'Compare schema number
            'Not previously retrieved, now there is a value
            If g_iSchemaNumber = 0 Then
                g_iSchemaNumber = iSchemaNum

                'Current schema is NOT the same as the previously stored one, there is a change
            ElseIf g_iSchemaNumber <> iSchemaNum Then
                g_iSchemaNumber = iSchemaNum
                ShowComboDropDownOnFocus = False
                SchemaChgDialog.ShowDialog()

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub ValidateHistologyBehavior()
        Dim strReceivedHeme As String = "0"
        Dim strHistCode As String = String.Empty
        Dim strDateDx As String = String.Empty

        Try

            'Histology date
            strDateDx = GetAbstractValues("390")

            strHistCode = GetAbstractValues("522")
            ' Four-character codes compare as strings in numeric order. For example, "9600" falls
            ' inside the range 9590–9992.
            If strHistCode >= "9590" And strHistCode <= "9992" Then
                'Only look up if there's a Behavior entry in addition to a Histology one
                strReceivedHeme = GetAbstractValues("523")
                If strReceivedHeme.Length = 0 Then strReceivedHeme = "0"
                'If an appropriate heme code exists, but date of diagnosis has no entry or is
                'from 2010 or later, then provide pop up warning the heme field already exists
                If strReceivedHeme = "3" And g_bRecvHemeWarning = False Then
                    If AbstractPlusMain.Visible() Then
                        If strDateDx.ToString.Length = 0 Then
                            g_bRecvHemeWarning = True
                            ShowComboDropDownOnFocus = False
                            MessageBox.Show(My.Resources.HistologyMsg, My.Resources.HistologyMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ElseIf strDateDx.Substring(0, 4) >= "2010" Then
                            g_bRecvHemeWarning = True
                            ShowComboDropDownOnFocus = False
                            MessageBox.Show(My.Resources.HistologyMsg, My.Resources.HistologyMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Log.Write("Problem found in ValidateHistologyBehavior", ex.Message, True)
            Throw ex
        End Try

    End Sub

    Public Sub ValidateDxDate()
        Dim strDxDate As String
        Dim strDxDateBuff As String
        Dim iYear As Integer

        Try
            If g_bDXDateChg Then
                If objApp.AutoFillAge = 1 Then GetAgeAtDx()

                'Get the dx date, in case the histology and behavior are empty
                'Shouldn't ever be EMPTY Dx date - also be checking when the user tries to leave the site to add a new record
                'Just make sure that new schema items have been added in case CS Needs to be repopulated)
                If Not CheckCSFieldsForData() Then Exit Sub

                strDxDate = GetAbstractValues("390")
                strDxDateBuff = GetAbstractValueFromBuffer("390")

                'Make sure that there is a Dx date.  If not, return back to abstract
                If strDxDate.Trim.Length < 4 Then
                    SetFocusCtl("390")
                    Exit Sub
                End If

                If strDxDateBuff.Trim.Length < 4 Then
                    Exit Sub
                End If

                If Not String.IsNullOrEmpty(strDxDateBuff) Then
                    If Not String.IsNullOrEmpty(strDxDate) Then
                        iYear = CInt(strDxDate.Substring(0, 4))
                    End If


                    'Compare the date of diagnosis and if they cross the year 2004 line, 
                    'then ask if they want to clear the CS values and remove them.
                    'There are new CS questions for 2004 cases, so this must be a decision that
                    'the user makes.
                    If iYear < 2004 Or String.IsNullOrEmpty(strDxDate) Then
                        ' g_bProcessingDxDate is True only while the reset dialog is open.
                        g_bProcessingDxDate = True

                        If MessageBox.Show(My.Resources.ResetCSSSFMsgDate, My.Resources.ResetCSSSFMsgDateTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                            ' Inputs are cleared first. ClearCS_SSF_Values then unlocks the
                            ' unprotected factor fields and resets their FieldProtectedSSF flags.
                            Clear_InputField_CS()
                            'Clear out CS SSF values on Item 25
                            ClearCS_SSF_Values()
                            'remove values from item 2935 & item 2937 values
                            ClearCS_Version_Values()

                            'CS Derived Values
                            Clear_DerivedCSValues()

                            'Reset pre2004 for current year
                            g_bGetDefaultSSF = True
                        End If

                        g_bProcessingDxDate = False
                        ' The case is marked pre-2004 whether or not the user agreed to clear the
                        ' values.
                        g_bPre2004NoCS = True

                    Else
                        g_bPre2004NoCS = False
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns True as soon as any CS input (2800–2930), version (2935–2937) or derived item
    ''' (2940–3050, 3400–3430) has a non-blank value.
    ''' </summary>
    Private Function CheckCSFieldsForData() As Boolean

        Try
            'Make sure that there is at least ONE CS SSF value present (site-specific dialog box appears each time)
            For i As Integer = 2800 To 2860
                If Not GetAbstractValues(CStr(i)).Trim = String.Empty Then
                    'If any item has a value, return back true
                    Return True
                End If
            Next

            For i As Integer = 2861 To 2930
                If Not GetAbstractValues(CStr(i)).Trim = String.Empty Then
                    'If any item has a value, return back True
                    Return True
                End If
            Next

            For i As Integer = 2935 To 2937
                If Not GetAbstractValues(CStr(i)).Trim = String.Empty Then
                    'If any item has a value, return back True
                    Return True
                End If
            Next

            For i As Integer = 2940 To 3050
                If Not GetAbstractValues(CStr(i)).Trim = String.Empty Then
                    'If any item has a value, return back True
                    Return True
                End If
            Next

            For i As Integer = 3400 To 3430
                If Not GetAbstractValues(CStr(i)).Trim = String.Empty Then
                    'If any item has a value, return back True
                    Return True
                End If
            Next

            Return False

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#Region "Check Edit Code Range List"


    ''' <summary>
    ''' Returns the first matching row's PromptingValue. Returns an empty string when no row matches
    ''' or the value is DBNull.
    ''' </summary>
    Public Function GetLookUpTableName(ByVal NAACCRItem As Integer) As String

        Dim row As DataRow

        Try

            For Each row In objbuffer.Rows
                If row.Item("FieldNumber") = NAACCRItem Then
                    Return CStr(IIf(IsDBNull(row.Item("PromptingValue")), String.Empty, row.Item("PromptingValue")))
                End If
            Next

            Return String.Empty

        Catch ex As Exception
            Log.Write("\AbstractPlus\General.GetLookUpTableName", ex.Message, True)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns the field label for the first matching row, or an empty string when none matches.
    ''' Unlike GetLookUpTableName, errors are not logged here.
    ''' </summary>
    Public Function GetNAACCRDescription(ByVal NAACCRItem As Integer) As String

        Dim row As DataRow

        For Each row In objbuffer.Rows
            If row.Item("FieldNumber") = NAACCRItem Then
                Return CStr(IIf(IsDBNull(row.Item("FieldLabel")), String.Empty, row.Item("FieldLabel")))
            End If
        Next

        Return String.Empty

    End Function



#End Region



End Module
