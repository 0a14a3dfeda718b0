' Tracks edits to staging-related abstract fields and decides when staging must be recalculated or
' its input fields cleared. RecordOldValue copies a field's value into module-level snapshot
' variables, IsSameTNMValue later compares the field's current value with that snapshot, and
' IsRecalculationNeeded combines that test with the fixed list in IsSSDIRecalculateField before
' RecalculateSSDI hands off to TNM9_FindSchema. Screen controls are found on g_pnlMain, and when
' clearing also on AbstractPlusMain.pnlText, by a control name equal to the item number's text.
' Clear_InputField_TNM7 compares the new diagnosis year, site and histology with stored values to
' reset fields or re-derive the schema number, asking the user first when staging values already
' exist.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Text.RegularExpressions
Imports AbstractPlus.Logger

Friend Module TNM_Method

    ''' <summary>
    ''' Returns True for exactly seven item numbers and False for every other number. If an
    ''' exception occurs, the message is shown and logged and the function falls out of the Catch
    ''' with the Boolean default, False.
    ''' </summary>
    Function IsSSDIRecalculateField(ByVal fieldNumber As Integer) As Boolean
        Try
            If fieldNumber = 390 Then Return True 'Date of Diagnosis
            If fieldNumber = 400 Then Return True 'Primary Site
            If fieldNumber = 522 Then Return True 'Histology
            If fieldNumber = 523 Then Return True 'Behavior
            If fieldNumber = 3926 Then Return True 'Surgical Discharge - Subsite 1
            If fieldNumber = 3927 Then Return True 'Surgical Discharge - Subsite 2
            If fieldNumber = 3928 Then Return True 'Surgical Discharge - Subsite 3
            Return False

        Catch ex As Exception
            MessageBox.Show("Problem found in IsSSDIRecalculateField", ex.Message)
            Log.Write("AbstractPlus\TNM_Method.IsSSDIRecalculateField", ex.Message, True)
        End Try
    End Function

    ''' <summary>
    ''' Gives True only when both tests pass: the field is one of the SSDI trigger fields and its
    ''' current value differs from the snapshot taken by RecordOldValue. For example, editing field
    ''' 400 from C340 to C341 after a snapshot of C340 yields True, while editing field 880 always
    ''' yields False here because 880 is not in the trigger list.
    ''' </summary>
    Function IsRecalculationNeeded(ByVal fieldNumber As Integer) As Boolean
        Try
            If IsSSDIRecalculateField(fieldNumber) Then
                ' The Integer item number is passed to a String parameter; Option Strict Off
                ' converts it implicitly.
                If Not IsSameTNMValue(fieldNumber) Then Return True
                Return False
            End If
            Return False

        Catch ex As Exception
            MessageBox.Show("Problem found in IsRecalculationNeeded", ex.Message)
            Log.Write("AbstractPlus\TNM_Method.IsRecalculationNeeded", ex.Message, True)
        End Try
    End Function

    ''' <summary>
    ''' Forwards the event's sender and arguments unchanged to TNM9_FindSchema. Exceptions are shown
    ''' and logged but not rethrown, so the calling event handler continues.
    ''' </summary>
    Sub RecalculateSSDI(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            TNM9_FindSchema(sender, e)


        Catch ex As Exception
            MessageBox.Show("Problem found in RecalculateSSDI", ex.Message)
            Log.Write("AbstractPlus\TNM_Method.RecalculateSSDI", ex.Message, True)
        End Try
    End Sub


    ''' <summary>
    ''' Must run before the user changes the field, because IsSameTNMValue compares against whatever
    ''' these module variables hold at the moment of comparison.
    ''' </summary>
    Sub RecordOldValue(ByVal fieldNumber As String)

        'Record the old value of the field that is being changed such that TNM does not get recalculated untill this value is changed
        Dim DataValue As String = ""
        Try
            ' Keeps only the digits of the incoming name, so a value such as "txt390" becomes
            ' "390" and matches Case 390. The digit string is compared numerically with the
            ' Integer cases.
            Dim sItemNumber As String = Regex.Replace(fieldNumber, "[^\d]", "")
            DataValue = General.GetFieldValue(sItemNumber)
            ' Item numbers without a Case, and 970, leave every snapshot variable unchanged.
            Select Case sItemNumber
                Case 220 : TNM8_oSex = DataValue  'SEX
                Case 230 : TNM8_oAge = DataValue 'DATE_OF_BIRTH_YEAR, DATE_OF_BIRTH_MONTH, DATE_OF_BIRTH_DAY
                Case 3926 : TNM8_oSDisc1 = DataValue 'D_SSDI_1
                Case 3927 : TNM8_oSDisc2 = DataValue 'D_SSDI_2
                Case 3928 : TNM8_oSDisc3 = DataValue 'D_SSDI_3
                Case 390 : oDxDate = DataValue
                Case 400 : oPSite = DataValue
                Case 522 : oHisto = DataValue
                Case 523 : oBehavior = DataValue
                Case 880 : opT = DataValue
                Case 890 : opN = DataValue
                Case 900 : opM = DataValue
                Case 940 : ocT = DataValue
                Case 950 : ocN = DataValue
                Case 960 : ocM = DataValue
                Case 970 'No pN8 is added for 2014
            End Select
        Catch ex As Exception
            Log.Write("AbstractPlus\TNM_Method.RecordOldValue", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when diagnosis date, primary site and histology each have at least four
    ''' characters and behavior is a single character. For example, date text "20180315", site
    ''' "C509", histology "8500" and behavior "3" pass. A field whose control is not on the form is
    ''' skipped by its Find check, but its string stays empty, so the final test still fails.
    ''' </summary>
    Function IsReadyForBasicSchema() As Boolean
        Dim stPrimarySite As String = String.Empty
        Dim stHistology As String = String.Empty
        Dim stDxYear As String = String.Empty
        Dim stDxMonth As String = String.Empty
        Dim stbTNMinfo As New StringBuilder
        Dim objCtrl As Control
        Dim stBehav As String = String.Empty
        Try


            'Get pDate Of Diagnosis
            If g_pnlMain.Controls.Find(390, True).Length > 0 Then
                objCtrl = g_pnlMain.Controls.Find(390, True)(0)
                If objCtrl IsNot Nothing Then
                    ' Only the first four characters are kept, so only the year part of the date
                    ' is checked.
                    If objCtrl.Text.Trim.Length >= 4 Then stDxYear = objCtrl.Text.Substring(0, 4)

                Else
                    Return False
                End If
            End If

            'Get pPrimary Site
            If g_pnlMain.Controls.Find(400, True).Length > 0 Then
                objCtrl = g_pnlMain.Controls.Find(400, True)(0)
                If objCtrl IsNot Nothing Then
                    ' A site shorter than four characters returns False immediately, without
                    ' reading the remaining fields.
                    If objCtrl.Text.Trim.Length >= 4 Then
                        stPrimarySite = objCtrl.Text.Trim
                    Else
                        Return False
                    End If
                End If
            End If

            'Get pHistology 
            If g_pnlMain.Controls.Find(522, True).Length > 0 Then
                objCtrl = g_pnlMain.Controls.Find(522, True)(0)
                If objCtrl IsNot Nothing Then
                    If objCtrl.Text.Trim.Length >= 4 Then stHistology = objCtrl.Text.Trim
                Else
                    Return False
                End If
            End If

            'Get Behav Code
            If g_pnlMain.Controls.Find(523, True).Length > 0 Then
                ' Behavior is read through TNM9_Method.GetFieldValue rather than the control's
                ' Text, though the control's presence is still required to enter this block.
                stBehav = TNM9_Method.GetFieldValue(523)
                If stBehav.Trim = "" Then Return False
            End If

            ' Uses And rather than AndAlso; all operands are already non-null strings, so
            ' evaluating every comparison is harmless.
            If stPrimarySite.Length >= 4 And stHistology.Length >= 4 And stDxYear.Length >= 4 And stBehav.Trim.Length = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show("Problem occurred in IsReadyForBasicSchema", ex.Message)
            Log.Write("AbstractPlus\TNM_Method.IsReadyForBasicSchema", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Despite the variable's name, stOldValue holds the value read now; the stored snapshot is the
    ''' module variable passed first to IsSameValue. Fields 910 and 970 always report a change, and
    ''' any item number not listed falls through and returns the Boolean default, False.
    ''' </summary>
    Function IsSameTNMValue(ByVal fieldNumber As String) As Boolean
        Try
            Dim stOldValue As String
            stOldValue = TNM9_Method.GetFieldValue(fieldNumber)

            If fieldNumber = 880 Then
                Return IsSameValue(opT, stOldValue)
            ElseIf fieldNumber = 890 Then
                Return IsSameValue(opN, stOldValue)
            ElseIf fieldNumber = 900 Then
                Return IsSameValue(opM, stOldValue)
            ElseIf fieldNumber = 910 Then
                Return False
            ElseIf fieldNumber = 940 Then
                Return IsSameValue(ocT, stOldValue)
            ElseIf fieldNumber = 950 Then
                Return IsSameValue(ocN, stOldValue)
            ElseIf fieldNumber = 960 Then
                Return IsSameValue(ocM, stOldValue)
            ElseIf fieldNumber = 970 Then
                Return False
            ElseIf fieldNumber = 522 Then
                Return IsSameValue(oHisto, stOldValue)
            ElseIf fieldNumber = 523 Then
                Return IsSameValue(oBehavior, stOldValue)
            ElseIf fieldNumber = 400 Then
                Return IsSameValue(oPSite, stOldValue)
            ElseIf fieldNumber = 390 Then
                ' For the diagnosis date only the first four characters are compared, so changing
                ' the month or day of a date in the same year counts as unchanged.
                If stOldValue.Trim.Length >= 4 Then stOldValue = stOldValue.Substring(0, 4)
                ' This also overwrites the oDxDate snapshot with its four-character year, so later
                ' checks of oDxDate's year still work but its month and day are no longer kept.
                If oDxDate.Trim.Length >= 4 Then oDxDate = oDxDate.Substring(0, 4)
                Return IsSameValue(oDxDate, stOldValue)
            ElseIf fieldNumber = 3926 Then
                Return IsSameValue(TNM8_oSDisc1, stOldValue)
            ElseIf fieldNumber = 3927 Then
                Return IsSameValue(TNM8_oSDisc2, stOldValue)
            ElseIf fieldNumber = 3928 Then
                Return IsSameValue(TNM8_oSDisc3, stOldValue)
            End If

        Catch ex As Exception
            Log.Write("AbstractPlus\TNM_Method.IsSameTNMValue", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Walks the item numbers in FieldListToClearValue, looking each one up first on g_pnlMain and,
    ''' only if it is not there, on AbstractPlusMain.pnlText.
    ''' </summary>
    Sub Clear_InputField(ByVal NAACCRDictionary As DataTable)
        'Clear the input field and the screen field
        Try
            'Clear TNM and CS inputfield field completely... to avoid possible duplicate value issue 
            Dim ctrlName As Control
            For Each row As DataRow In FieldListToClearValue.Rows
                Dim iItemnumber As Integer = row.Item("NAACCRItemNumber")
                If g_pnlMain.Controls.Find(iItemnumber, True).Length > 0 Then
                    ctrlName = g_pnlMain.Controls.Find(iItemnumber, True)(0)
                    If ctrlName IsNot Nothing Then
                        ' The match is on the exact runtime type name, so only plain TextBox and
                        ' RPCombobox controls on g_pnlMain are cleared; any other control type
                        ' found there is left as is.
                        If ctrlName.GetType.ToString = "System.Windows.Forms.TextBox" Then
                            ctrlName.Text = String.Empty
                        ElseIf ctrlName.GetType.ToString = "AbstractPlus.RPCombobox.RPCombobox" Then
                            Dim cbx As New AbstractPlus.RPCombobox.RPCombobox
                            cbx = ctrlName
                            ' Setting SelectedIndex to -1 deselects the item so the combo box
                            ' shows no value.
                            If cbx IsNot Nothing Then cbx.SelectedIndex = -1
                        End If
                    End If
                ElseIf AbstractPlusMain.pnlText.Controls.Find(iItemnumber, True).Length > 0 Then
                    ctrlName = AbstractPlusMain.pnlText.Controls.Find(iItemnumber, True)(0)
                    If ctrlName IsNot Nothing Then
                        ' Controls found on pnlText are cleared through Text whatever their type.
                        ctrlName.Text = String.Empty
                    End If
                End If
            Next


        Catch ex As Exception
            Log.Write("AbstractPlus\TNM_Method.Clear_InputField", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Writes an empty value through Abstract.UpdateAbstractFieldData for each item number in the
    ''' fixed list, rather than touching screen controls directly.
    ''' </summary>
    Public Sub xClear_InputField()
        'Clear the input field and the screen field

        Try
            Dim objList() As Integer = {2800, 2810, 2820, 2830, 2840, 2850, 2851, 2852, 2853, 2854, 2860, 2861, 2862, 2863, 2864, 2865, 2866, 2867, 2868, 2869, 2870, 2871, 2872, 2873, 2874, 2875, 2876, 2877, 2878, 2879, 2880, 2890, 2900, 2910, 2920, 2930, 2935, 2936, 2937}

            For I As Integer = 0 To objList.Length - 1
                Dim iItemNumber As Integer = objList(I)
                Abstract.UpdateAbstractFieldData(String.Empty, iItemNumber, False, False, "")
            Next

        Catch ex As Exception
            Log.Write("AbstractPlus\TNM_Method.Clear_InputField", ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Reads the new diagnosis year, site and histology from the screen and compares them with
    ''' stored values to decide which fields to reset. All of this work happens only when
    ''' objAppConfig.EnableCSFor2016 is False.
    ''' </summary>
    Sub Clear_InputField_TNM7()
        Dim pDxYear As Integer
        Dim stPrimarySite As String = String.Empty
        Dim stHistology As String = String.Empty
        Dim stDxYear As String
        Dim stDxMonth As String
        Dim stDxDay As String

        Try
            ' Starts with the flag cleared, and the Finally block clears it again, so it reads
            ' True only while the collaborative stage fields are being cleared below.
            TNM_IsResettingTNMValue = False

            'Ask pYear of Diagnosis field number and pPrimary Site field number from the active form
            Dim ctrlName As Control = Nothing

            If g_pnlMain.Controls.Find(390, True).Length > 0 Then
                ctrlName = g_pnlMain.Controls.Find(390, True)(0)
                If ctrlName IsNot Nothing Then
                    If ctrlName.Text.Trim.Length >= 4 Then
                        stDxYear = ctrlName.Text.Trim
                        ' The first four characters are converted implicitly to Integer;
                        ' non-numeric text throws, and the Catch logs and rethrows the error. If
                        ' the date has fewer than four characters, pDxYear stays 0 and no year
                        ' branch below runs.
                        pDxYear = ctrlName.Text.Substring(0, 4)
                    End If
                End If
            End If

            If g_pnlMain.Controls.Find(400, True).Length > 0 Then
                ctrlName = g_pnlMain.Controls.Find(400, True)(0)
                If ctrlName IsNot Nothing Then
                    If ctrlName.Text.Trim.Length > 0 Then
                        ' Left keeps up to four characters, so shorter entries are compared as
                        ' typed.
                        stPrimarySite = Microsoft.VisualBasic.Left(ctrlName.Text, 4)
                    End If
                End If
            End If

            'Get pHistology 
            If g_pnlMain.Controls.Find(522, True).Length > 0 Then
                ctrlName = g_pnlMain.Controls.Find(522, True)(0)
                If ctrlName IsNot Nothing Then
                    If ctrlName.Text.Trim.Length > 0 Then
                        stHistology = Microsoft.VisualBasic.Left(ctrlName.Text, 4)
                    End If
                End If
            End If

            If objAppConfig.EnableCSFor2016 = False Then

                ' A string compared with Nothing in Visual Basic also equals an empty string, so
                ' an empty date snapshot skips every year branch. Example: a stored "2015..." and
                ' a new year 2017 reset fields for 2017 here; the following If-ElseIf chain then
                ' finds no matching branch.
                If pDxYear <> 0 And oDxDate <> Nothing AndAlso CDbl(oDxDate.Substring(0, 4)) <= 2015 AndAlso pDxYear >= 2016 Then
                    'dxyear change from pre2016 to post2016 from the UI... year change
                    Abstract.DxYearChangeResetInputField(pDxYear)
                End If

                ' Separate from the If above, so this chain is evaluated even after the reset
                ' above has run. A post-2016 to pre-2016 change resets fields and re-derives the
                ' schema only when staging values have already been entered.
                If pDxYear <> 0 And oDxDate <> Nothing AndAlso CDbl(oDxDate.Substring(0, 4)) >= 2016 AndAlso pDxYear <= 2015 Then
                    'dxyear change from post2016 to pre2016 from the UI... year change
                    If IsTNMFieldsValueEntered() = True Then
                        Abstract.DxYearChangeResetInputField(pDxYear)
                        'Set the new schema number
                        Dim iSchemaNumber As Integer
                        ' On lookup failure the sub exits with g_iSchemaNumber unchanged; the
                        ' Finally block still runs.
                        If Not RetrieveSchemaNumber(iSchemaNumber) Then Exit Sub
                        g_iSchemaNumber = iSchemaNumber
                    End If
                ElseIf pDxYear <> 0 And oDxDate <> Nothing AndAlso CDbl(oDxDate.Substring(0, 4)) >= 2016 And pDxYear >= 2016 _
                                        AndAlso (oPSite <> stPrimarySite Or oHisto <> stHistology Or pDxYear <> CDbl(oDxDate.Substring(0, 4))) Then
                    'when dxyear >= 2016... No need re-collect site specific factor at this stage... just reset the UI accordingly
                    oPSite = stPrimarySite
                    oHisto = stHistology
                    If IsTNMFieldsValueEntered() = True Then
                        Dim I As System.Windows.Forms.DialogResult = MessageBox.Show("Revision of primary site and/or histology has changed the schema and TNM stage input fields may need to be recoded. Click Yes to clear all TNM stage fields, re-default site-specific factors, and code from the beginning. Click No to keep and modify existing values (site-specific factors will be re-defaulted.)" & vbCrLf & vbCrLf _
                                & "Would you like to clear all these fields?", "Clear and Re-code TNM Stage", MessageBoxButtons.YesNo)
                        ' No keeps the staging values and only resets derived fields. Yes clears
                        ' the staging inputs, and the sub then ends after the If chain.
                        If I = System.Windows.Forms.DialogResult.No Then
                            ResetNPCRDerivedFields()
                            Exit Sub
                        ElseIf I = System.Windows.Forms.DialogResult.Yes Then
                            'Clear All TNM field and Get Site specific factor
                            TNM7_ResetTNMInputField()
                        End If
                    End If

                ElseIf pDxYear <> 0 And oDxDate <> Nothing AndAlso CDbl(oDxDate.Substring(0, 4)) <= 2015 And pDxYear <= 2015 _
                        AndAlso (TNM_PrimarySite <> stPrimarySite Or TNM_HistoCode <> stHistology) Then
                    'pre 2016... schema might change...
                    TNM_PrimarySite = stPrimarySite
                    TNM_HistoCode = stHistology
                    ' With no staging values entered, only the stored site and histology are
                    ' updated and nothing is cleared.
                    If IsTNMFieldsValueEntered() Then
                        If MessageBox.Show("Revision of primary site and/or histology has changed the schema and Collaborative Stage input fields may need to be recoded. Click Yes to clear all Collaborative Stage fields, re-default site-specific factors, and code from the beginning.  Click No to keep and modify existing values (site-specific factors will be re-defaulted.)" & vbCrLf & vbCrLf _
                        & "Would you like to clear all these fields?", "Clear and Re-code Collaborative Stage", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                            'Clear All CS field 
                            TNM_IsResettingTNMValue = True
                            ' TNM_IsResettingTNMValue stays True from here until the new schema
                            ' number is stored below or the sub exits.
                            General.Clear_InputField_CS()

                            'Delete SSF value
                            General.ClearCS_SSF_Values(False)

                            'Delete CS Version 
                            General.ClearCS_Version_Values()

                            'Delete Derived CS value
                            General.Clear_DerivedCSValues()

                            ' Set after the clearing calls and before the schema lookup, so it is
                            ' already True even if the lookup fails and the sub exits.
                            GlobalVariables.g_bGetDefaultSSF = True
                            'Set the new schema number
                            Dim iSchemaNumber As Integer
                            ' If RetrieveSchemaNumber fails, the sub exits and g_iSchemaNumber
                            ' keeps its old value.
                            If Not RetrieveSchemaNumber(iSchemaNumber) Then Exit Sub
                            g_iSchemaNumber = iSchemaNumber
                            TNM_IsResettingTNMValue = False
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Log.Write("AbstractPlus\TNM_Method.Clear_TNM7_CSInputField", ex.Message, True)
            Throw ex
        Finally
            TNM_IsResettingTNMValue = False
        End Try

    End Sub

    ''' <summary>
    ''' Return true if any TNM Field has data value
    ''' </summary>
    Function IsTNMFieldsValueEntered() As Boolean

        Try
            Dim ctrlName As Control = Nothing

            '2c. Clinical T
            If g_pnlMain.Controls.Find(940, True).Length > 0 Then
                If g_pnlMain.Controls.Find(940, True)(0).Text.Trim.Length > 0 Then Return True
            End If

            '7c. Clinical N
            If g_pnlMain.Controls.Find(950, True).Length > 0 Then
                If g_pnlMain.Controls.Find(950, True)(0).Text.Trim.Length > 0 Then Return True
            End If

            If g_pnlMain.Controls.Find(960, True).Length > 0 Then
                If g_pnlMain.Controls.Find(960, True)(0).Text.Trim.Length > 0 Then Return True
            End If

            '15c. Clinical Stage Group
            If g_pnlMain.Controls.Find(970, True).Length > 0 Then
                If g_pnlMain.Controls.Find(970, True)(0).Text.Trim.Length > 0 Then Return True
            End If

            '18d. Clinical prefix
            If g_pnlMain.Controls.Find(980, True).Length > 0 Then
                If g_pnlMain.Controls.Find(980, True)(0).Text.Trim.Length > 0 Then Return True
            End If

            'pT
            If g_pnlMain.Controls.Find(880, True).Length > 0 Then
                If g_pnlMain.Controls.Find(880, True)(0).Text.Trim.Length > 0 Then Return True
            End If

            'pN
            If g_pnlMain.Controls.Find(890, True).Length > 0 Then
                If g_pnlMain.Controls.Find(890, True)(0).Text.Trim.Length > 0 Then Return True
            End If

            'pM
            If g_pnlMain.Controls.Find(900, True).Length > 0 Then
                If g_pnlMain.Controls.Find(900, True)(0).Text.Trim.Length > 0 Then Return True
            End If

            'pM8
            If g_pnlMain.Controls.Find(910, True).Length > 0 Then
                If g_pnlMain.Controls.Find(910, True)(0).Text.Trim.Length > 0 Then Return True
            End If

            'pPrefix
            If g_Pnlmain.Controls.Find(920, True).Length > 0 Then
                If g_pnlMain.Controls.Find(920, True)(0).Text.Trim.Length > 0 Then Return True
            End If

            'pStage Group
            If g_Pnlmain.Controls.Find(1060, True).Length > 0 Then
                If g_pnlMain.Controls.Find(1060, True)(0).Text.Trim.Length > 0 Then Return True
            End If

            'pT Descriptor (pT : c, p, r, y)
            If g_pnlMain.Controls.Find(3650, True).Length > 0 Then
                If g_pnlMain.Controls.Find(3650, True)(0).Text.Trim.Length > 0 Then Return True
            End If

            'pN Descriptor (pN : c, p, r, y)
            If g_pnlMain.Controls.Find(3655, True).Length > 0 Then
                If g_pnlMain.Controls.Find(3655, True)(0).Text.Trim.Length > 0 Then Return True
            End If

        Catch ex As Exception
            Log.Write("AbstractPlus\TNM_Method.IsTNMFieldsValueEntered", ex.Message, True)
            Throw ex
        End Try

    End Function

End Module
