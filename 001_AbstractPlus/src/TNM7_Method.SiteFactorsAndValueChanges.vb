' Copies abstract values from form controls into the staging state that this module holds.
' PopulateDataCard finds controls under g_pnlMain by their numeric names and copies site-specific
' factors, histology, age, sex and grade into TNM7_DataCard. RecordNewValue takes one changed
' field name, fetches that item's value through General.GetFieldValue, and stores it in
' module-level TNM8_ and n-prefixed variables. IsTNMField and the two IsSameValue overloads answer
' yes/no questions about item numbers and values. When an incoming value is skipped, the value
' already held stays in place, so the order in which these methods run decides which value is
' kept.
Imports System.Text.RegularExpressions
Partial Module TNM7_Method

#Region "members"

#End Region
    ''' <summary>
    ''' Each block looks the control up with Controls.Find, which also searches nested children, and
    ''' uses the first match. If no control has that name, the field is skipped silently. Controls
    ''' are named by field number, so the integer key is converted to a string such as "2880". SSF1
    ''' to SSF6 sit at 2880 to 2930 in steps of ten.
    ''' </summary>
    Sub PopulateDataCard()
        Dim uiControl As Windows.Forms.Control = Nothing
        Try
            If g_pnlMain.Controls.Find(2880, True).Length > 0 Then
                'SSF1
                uiControl = g_pnlMain.Controls.Find(2880, True)(0)
                ' A blank box or the code 988 leaves ssf1 as it was rather than clearing it, so
                ' TNM7_DataCard keeps its earlier value. For example, text " 988 " trims to "988"
                ' and is skipped, while " 010 " stores "010". Every SSF block below follows the
                ' same rule.
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf1 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2890, True).Length > 0 Then
                'SSF2
                uiControl = g_pnlMain.Controls.Find(2890, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf2 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2900, True).Length > 0 Then
                'SSF3
                uiControl = g_pnlMain.Controls.Find(2900, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf3 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2910, True).Length > 0 Then
                'SSF4
                uiControl = g_pnlMain.Controls.Find(2910, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf4 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2920, True).Length > 0 Then
                'SSF5
                uiControl = g_pnlMain.Controls.Find(2920, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf5 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2930, True).Length > 0 Then
                'SSF6
                uiControl = g_pnlMain.Controls.Find(2930, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf6 = uiControl.Text.Trim
                End If
            End If
            ' The numbering changes here: SSF7 to SSF25 use 2861 to 2879, one number per factor,
            ' instead of the step-of-ten pattern used above.
            If g_pnlMain.Controls.Find(2861, True).Length > 0 Then
                'SSF7
                uiControl = g_pnlMain.Controls.Find(2861, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf7 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2862, True).Length > 0 Then
                'SSF8
                uiControl = g_pnlMain.Controls.Find(2862, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf8 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2863, True).Length > 0 Then
                'SSF9
                uiControl = g_pnlMain.Controls.Find(2863, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf9 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2864, True).Length > 0 Then
                'SSF10
                uiControl = g_pnlMain.Controls.Find(2864, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf10 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2865, True).Length > 0 Then
                'SSF11
                uiControl = g_pnlMain.Controls.Find(2865, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf11 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2866, True).Length > 0 Then
                'SSF12
                uiControl = g_pnlMain.Controls.Find(2866, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf12 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2867, True).Length > 0 Then
                'SSF13
                uiControl = g_pnlMain.Controls.Find(2867, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf13 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2868, True).Length > 0 Then
                'SSF14
                uiControl = g_pnlMain.Controls.Find(2868, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf14 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2869, True).Length > 0 Then
                'SSF15
                uiControl = g_pnlMain.Controls.Find(2869, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf15 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2870, True).Length > 0 Then
                'SSF16
                uiControl = g_pnlMain.Controls.Find(2870, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf16 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2871, True).Length > 0 Then
                'SSF17
                uiControl = g_pnlMain.Controls.Find(2871, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf17 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2872, True).Length > 0 Then
                'SSF18
                uiControl = g_pnlMain.Controls.Find(2872, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf18 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2873, True).Length > 0 Then
                'SSF19
                uiControl = g_pnlMain.Controls.Find(2873, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf19 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2874, True).Length > 0 Then
                'SSF20
                uiControl = g_pnlMain.Controls.Find(2874, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf20 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2875, True).Length > 0 Then
                'SSF21
                uiControl = g_pnlMain.Controls.Find(2875, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf21 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2876, True).Length > 0 Then
                'SSF22
                uiControl = g_pnlMain.Controls.Find(2876, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf22 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2877, True).Length > 0 Then
                'SSF23
                uiControl = g_pnlMain.Controls.Find(2877, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf23 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2878, True).Length > 0 Then
                'SSF24
                uiControl = g_pnlMain.Controls.Find(2878, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf24 = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(2879, True).Length > 0 Then
                'SSF25
                uiControl = g_pnlMain.Controls.Find(2879, True)(0)
                If uiControl.Text.Trim.Length > 0 AndAlso uiControl.Text.Trim <> "988" Then
                    TNM7_DataCard.ssf25 = uiControl.Text.Trim
                End If
            End If
            ' Histology and age have no 988 check. Any non-blank trimmed text is copied, and blank
            ' text leaves the earlier value.
            If g_pnlMain.Controls.Find(522, True).Length > 0 Then
                'HISTOLOGY
                uiControl = g_pnlMain.Controls.Find(522, True)(0)
                If uiControl.Text.Trim.Length > 0 Then
                    TNM7_DataCard.histology = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(230, True).Length > 0 Then
                'AGE
                uiControl = g_pnlMain.Controls.Find(230, True)(0)
                If uiControl.Text.Trim.Length > 0 Then
                    TNM7_DataCard.age = uiControl.Text.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(220, True).Length > 0 Then
                'SEX
                uiControl = g_pnlMain.Controls.Find(220, True)(0)
                Dim rp As New RPCombobox.RPCombobox
                ' Assigning the found Control to an RPCombobox variable is a narrowing cast. If
                ' the control named 220 is another type, this throws, and the Catch below logs and
                ' rethrows the exception. Sex comes from the selected item's Value, not from its
                ' display text.
                rp = uiControl
                If rp.SelectedItem IsNot Nothing AndAlso rp.SelectedItem.Value.ToString.Trim.Length > 0 Then
                    TNM7_DataCard.sex = rp.SelectedItem.Value.ToString.Trim
                End If
            End If
            If g_pnlMain.Controls.Find(440, True).Length > 0 Then
                'GRADE
                uiControl = g_pnlMain.Controls.Find(440, True)(0)
                Dim rp As New RPCombobox.RPCombobox
                rp = uiControl
                ' Grade follows the same rule as sex. Nothing is stored when no item is selected
                ' or when the selected Value is blank.
                If rp.SelectedItem IsNot Nothing AndAlso rp.SelectedItem.Value.ToString.Trim.Length > 0 Then
                    TNM7_DataCard.grade = rp.SelectedItem.Value.ToString.Trim
                End If
            End If


        Catch ex As Exception
            ' Any failure is logged and rethrown. Fields copied before the failure stay in
            ' TNM7_DataCard, and the fields after it are never read.
            Logger.Log.Write("AbstractPlus\Abstract.PopulateSSFToDataCard", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub UpdateSchemaDisplay(statusText As String)
        If TNM7_Schema Is Nothing Then Exit Sub

    End Sub
    ''' <summary>
    ''' Returns True only for the eighteen item numbers listed, and False for any other number. Most
    ''' of them match RecordNewValue's cases, but 220 and 230 are handled there and do not appear
    ''' here, while 910, 980, 3845 and 3859 appear only here.
    ''' </summary>
    Function IsTNMField(fieldNumber As Integer) As Boolean
        Try
            If fieldNumber = 390 Then Return True
            If fieldNumber = 400 Then Return True
            If fieldNumber = 522 Then Return True
            If fieldNumber = 523 Then Return True
            If fieldNumber = 880 Then Return True
            If fieldNumber = 890 Then Return True
            If fieldNumber = 900 Then Return True
            If fieldNumber = 910 Then Return True
            If fieldNumber = 940 Then Return True
            If fieldNumber = 950 Then Return True
            If fieldNumber = 960 Then Return True
            If fieldNumber = 970 Then Return True
            If fieldNumber = 980 Then Return True
            If fieldNumber = 3845 Then Return True 'T Context
            If fieldNumber = 3859 Then Return True 'N Context
            If fieldNumber = 3926 Then Return True
            If fieldNumber = 3927 Then Return True
            If fieldNumber = 3928 Then Return True
            Return False
        Catch ex As Exception
            ' If anything throws, a message box is shown and the error is logged. The function
            ' then ends without reaching a Return, so it yields Boolean's default, False.
            MessageBox.Show("Problem found in IsTNMField", ex.Message)
            Logger.Log.Write("AbstractPlus\Abstract.IsTNMField", ex.Message, True)
        End Try
    End Function
    ''' <summary>
    ''' This overload does not compare two values. It reports whether NAACCRItemNo appears in the
    ''' NAACCR_Item_No column of any row in Abstract.MTypeRecordFields, scanning rows in order and
    ''' stopping at the first match. An empty table gives False. The function declares no return
    ''' type, so it returns an Object that holds the Boolean.
    ''' </summary>
    Function IsSameValue(NAACCRItemNo As Integer)
        Try
            For Each toRow As DataRow In Abstract.MTypeRecordFields.Rows
                If toRow("NAACCR_Item_No") = NAACCRItemNo Then Return True
            Next
            Return False
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.IsExistsInMTypeRecordFieldList", ex.Message, True)
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' An empty or Nothing old value counts as matching any new value, so a field with nothing
    ''' recorded before never counts as changed. Otherwise the trimmed strings are compared ignoring
    ''' case. For example: old " T2a" and new "t2A " give True; old "T2" and new "" give False; old
    ''' "" and new "T3" give True.
    ''' </summary>
    Public Function IsSameValue(oldVal As String, newVal As String) As Boolean
        Try
            ' In Visual Basic a Nothing string compares equal to "", so these lines also run for
            ' empty input. Replacing Nothing with "" keeps the Trim calls below from failing on a
            ' null reference.
            If oldVal = Nothing Then oldVal = ""
            If newVal = Nothing Then newVal = ""
            If oldVal.Trim = "" Then Return True
            If String.Compare(oldVal.Trim, newVal.Trim, True) = 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.IsSameValue", ex.Message, True)
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Keeps only the digits of the given name and converts them to an Integer item number, so
    ''' "txt3926" gives 3926. A name with no digits leaves an empty string, and the implicit
    ''' conversion to Integer then throws. Digits in two places are joined together, so "f3926b2"
    ''' gives 39262, which matches no case.
    ''' </summary>
    Public Sub RecordNewValue(fieldNumber As String)
        Dim iNAACCRItemNumber As Integer = 0
        Dim NewFieldValue As String = ""
        iNAACCRItemNumber = Regex.Replace(fieldNumber, "[^\d]", "")
        ' The current value is fetched by item number, and each case below decides whether to keep
        ' it.
        NewFieldValue = General.GetFieldValue(iNAACCRItemNumber)
        ' Cases compare the stripped digits, so "txt390" matches the 390 case.
        Select Case iNAACCRItemNumber
            ' Sex, age, the three side/feature items and the clinical and pathological T, N and M
            ' items are stored exactly as fetched. A blank value therefore overwrites whatever was
            ' held before.
            Case 220 'Sex
                TNM8_nSex = NewFieldValue
            Case 230 'Age at Dx
                TNM8_nAge = NewFieldValue
            Case 3926 'Side/feature of Disc 1
                TNM8_nSDisc1 = NewFieldValue
            Case 3927 'Side/feature of Disc 2
                TNM8_nSDisc2 = NewFieldValue
            Case 3928 'Side/feature of Disc 3
                TNM8_nSDisc3 = NewFieldValue
            ' The first four characters are stored only when the trimmed value has at least four
            ' characters; for example, "20150612" stores "2015". Shorter or blank values leave
            ' nDxDate unchanged.
            Case 390 'Year DX
                If NewFieldValue.Trim <> "" Then
                    If NewFieldValue.Trim.Length >= 4 Then
                        nDxDate = NewFieldValue.Substring(0, 4)
                    End If
                End If
            ' Primary site and histology are stored whole, but only when the trimmed value has at
            ' least four characters. For example, "C34" has three, so it is ignored and nPSite
            ' keeps its earlier value.
            Case 400 'Primary site
                If NewFieldValue.Trim <> "" Then
                    If NewFieldValue.Trim.Length >= 4 Then
                        nPSite = NewFieldValue
                    End If
                End If
            Case 522 'mor1
                If NewFieldValue.Trim <> "" Then
                    If NewFieldValue.Trim.Length >= 4 Then
                        nHisto = NewFieldValue
                    End If
                End If
            ' Any non-blank behavior value is stored. A blank value leaves nBehavior as it was.
            Case 523 'behavior
                If NewFieldValue.Trim <> "" Then
                    If NewFieldValue.Trim.Length >= 1 Then
                        nBehavior = NewFieldValue
                    End If
                End If
            Case 880 'nT
                ncT = NewFieldValue
            Case 890 'nN
                ncN = NewFieldValue
            Case 900 'nM
                ncM = NewFieldValue
            Case 940 'npT
                npT = NewFieldValue
            Case 950 'npN
                npN = NewFieldValue
            Case 960 'npM
                npM = NewFieldValue
            ' Item 970, and any item number without a case here (such as 910), changes no
            ' variable.
            Case 970
        End Select
    End Sub

End Module
