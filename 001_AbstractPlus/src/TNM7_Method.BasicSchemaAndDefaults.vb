' Picks a TNM staging schema from the primary site, histology and diagnosis year typed into the
' main panel, and fills two code/description picklist tables. TNM7_GetBasicSchema reads the three
' controls and lists any that are missing. It then builds TNM7_DataCard and asks TNM7_StageObject
' for TNM7_SchemaNumber. If a discriminator is missing, it goes through
' GetRequiredSchemaDiscriminator and UpdateSchemaSelection and may ask again. TNM7_Schema is
' loaded only after a NONE result, and is set to Nothing on the missing-field and not-staged
' paths. SetTNMDefaultValues writes fixed codes into the stage fields while
' TNM_IsResettingTNMValue is True.
Imports TNM_Staging
Imports System.Text
Imports AbstractPlus.Logger

Partial Module TNM7_Method

    ''' <summary>
    ''' Both tables share the same two column objects. Rows are added first and then filled by
    ''' index, so each loop's upper bound must match the highest row index used below. Each Codes
    ''' list holds the code, then its description, in the same order as the columns.
    ''' </summary>
    Private Sub SetupPicklistTables()
        Dim col As New TNMTableColumn
        col.Title = "Code"
        Dim colDescription As New TNMTableColumn
        colDescription.Title = "Description"
        colDescription.IsDescription = True
        TNM7_GradeTable.Columns.Add(col)
        TNM7_GradeTable.Columns.Add(colDescription)
        ' 0 To 8 adds nine rows, one for each code 1 through 9.
        For i = 0 To 8
            TNM7_GradeTable.AddRow()
        Next
        TNM7_GradeTable.Rows(0).Codes = New List(Of String) From {"1", "Grade I"}
        TNM7_GradeTable.Rows(1).Codes = New List(Of String) From {"2", "Grade II"}
        TNM7_GradeTable.Rows(2).Codes = New List(Of String) From {"3", "Grade III"}
        TNM7_GradeTable.Rows(3).Codes = New List(Of String) From {"4", "Grade IV"}
        TNM7_GradeTable.Rows(4).Codes = New List(Of String) From {"5", "T-cell"}
        TNM7_GradeTable.Rows(5).Codes = New List(Of String) From {"6", "B-cell"}
        TNM7_GradeTable.Rows(6).Codes = New List(Of String) From {"7", "Null cell"}
        TNM7_GradeTable.Rows(7).Codes = New List(Of String) From {"8", "NK (natural killer) cell"}
        TNM7_GradeTable.Rows(8).Codes = New List(Of String) From {"9", "Grade/differentiation unknown, not stated, or not applicable."}
        TNM7_SexTable.Columns.Add(col)
        TNM7_SexTable.Columns.Add(colDescription)
        ' Seven rows for codes 1 to 6 and 9, so the row index and the code differ in the last row:
        ' row 6 holds code "9".
        For i = 0 To 6
            TNM7_SexTable.AddRow()
        Next
        TNM7_SexTable.Rows(0).Codes = New List(Of String) From {"1", "Male"}
        TNM7_SexTable.Rows(1).Codes = New List(Of String) From {"2", "Female"}
        TNM7_SexTable.Rows(2).Codes = New List(Of String) From {"3", "Other (intersex, disorders of sexual development/DSD).The word hermaphrodite formally classified under this code is an outdated term."}
        TNM7_SexTable.Rows(3).Codes = New List(Of String) From {"4", "Transsexual, NOS"}
        TNM7_SexTable.Rows(4).Codes = New List(Of String) From {"5", "Transsexual, natal male"}
        TNM7_SexTable.Rows(5).Codes = New List(Of String) From {"6", "Transsexual, natal female"}
        TNM7_SexTable.Rows(6).Codes = New List(Of String) From {"9", "Not stated/Unknown"}
    End Sub

    Public Function TNM7_GetBasicSchema() As TNM_Staging.ErrorCode
        ' Holds the NACCRField number of the first required field found missing, with 0 meaning
        ' none yet. It decides which control gets focus and is handed to the discriminator
        ' helpers.
        Dim ctrlIndex As Integer = 0
        Dim returnCode As TNM_Staging.ErrorCode = 0
        Dim discriminator As TNM_Staging.DataElement = -1
        Dim strSite As String = String.Empty
        Dim strHistotype As String = String.Empty
        Dim strDateOfDiagnosis As String = String.Empty
        Dim c1 As Control
        Dim errorFirstFound As String = String.Empty
        Dim sbError As New StringBuilder
        Try
            ' Find with True searches nested child controls too; only the first match is read.
            If g_pnlMain.Controls.Find(NACCRField.dateOfDiagnosis_Decoded, True).Length > 0 Then
                c1 = g_pnlMain.Controls.Find(NACCRField.dateOfDiagnosis_Decoded, True)(0)
                If Not c1 Is Nothing Then
                    If c1.Text.Trim.Length > 0 Then
                        ' The year is the first four characters of the date text, so text starting
                        ' "2015" gives "2015". Text shorter than four characters is kept whole and
                        ' is reported as missing below.
                        strDateOfDiagnosis = c1.Text.Substring(0, Math.Min(4, c1.Text.Length))
                    End If
                End If
            End If
            If g_pnlMain.Controls.Find(NACCRField.primarySite_Decoded, True).Length > 0 Then
                c1 = g_pnlMain.Controls.Find(NACCRField.primarySite_Decoded, True)(0)
                If Not c1 Is Nothing Then
                    If c1.Text.Trim.Length > 0 Then
                        strSite = c1.Text.Trim
                    End If
                End If
            End If
            If g_pnlMain.Controls.Find(NACCRField.histologicTypeIcdO3_Decoded, True).Length > 0 Then
                c1 = g_pnlMain.Controls.Find(NACCRField.histologicTypeIcdO3_Decoded, True)(0)
                If Not c1 Is Nothing Then
                    If c1.Text.Trim.Length > 0 Then
                        strHistotype = c1.Text.Trim
                    End If
                End If
            End If
            ' Site and histology must be exactly four characters after trimming, and the year
            ' exactly four. For example, a site of "C50" has length 3 and is reported. The date
            ' check below uses < 4, which matches here because the substring never exceeds four
            ' characters.
            If strSite.Trim.Length <> 4 OrElse strHistotype.Trim.Length <> 4 OrElse strDateOfDiagnosis.Length <> 4 Then
                If strSite.Trim.Length <> 4 Then
                    sbError.Append(vbCrLf & "Primary Site")
                    ' Only the first missing field, in the order site, histology, date, sets
                    ' ctrlIndex.
                    If ctrlIndex = 0 Then
                        ctrlIndex = CInt(NACCRField.primarySite_Decoded)
                    End If

                End If
                If strHistotype.Trim.Length <> 4 Then
                    sbError.Append(vbCrLf & "Histologic Type ICD-O-3")
                    If ctrlIndex = 0 Then
                        ctrlIndex = CInt(NACCRField.histologicTypeIcdO3_Decoded)
                    End If

                End If
                If strDateOfDiagnosis.Trim.Length < 4 Then
                    sbError.Append(vbCrLf & "Date of Diagnosis")
                    If ctrlIndex = 0 Then
                        ctrlIndex = CInt(NACCRField.dateOfDiagnosis_Decoded)
                    End If

                End If
                MessageBox.Show("Please fill-in value for the following field(s)" & vbCrLf & sbError.ToString, "Required Values for basic schema",
                                    MessageBoxButtons.OK)
                ' Clearing the schema means a failed lookup leaves no schema from an earlier call.
                ' The value returned is still the initial 0.
                TNM7_Schema = Nothing
                Return returnCode
            End If
            ' A new card is built on each call; the four-character year is guaranteed by the check
            ' above.
            TNM7_DataCard = New Datacard
            With TNM7_DataCard
                .site = strSite
                .histology = strHistotype
                .diagnosis_year = strDateOfDiagnosis.Substring(0, 4)
            End With
            ' TNM7_SchemaNumber and discriminator are filled by this call and reused by the
            ' discriminator path below.
            returnCode = TNM7_StageObject.GetSchemaNumber(TNM7_DataCard, TNM7_SchemaNumber, discriminator)
            If returnCode = TNM_Staging.ErrorCode.DISCRIMINATOR_INFO_MISSING Then
                'Need discriminator
                Dim drDeterminant As DataTable = GetRequiredSchemaDiscriminator(TNM7_SchemaNumber, discriminator, ctrlIndex)
                ' ctrlIndex is still 0 on reaching this block, so this branch runs only if
                ' GetRequiredSchemaDiscriminator set it and returned rows. Inside the block
                ' returnCode is DISCRIMINATOR_INFO_MISSING, so the middle test holds whenever that
                ' code differs from NONE.
                If drDeterminant.Rows.Count > 0 AndAlso returnCode <> TNM_Staging.ErrorCode.NONE AndAlso ctrlIndex > 0 Then
                    ' With a known field, the selection is updated and the user is prompted, and
                    ' the method returns without retrying the schema lookup.
                    returnCode = UpdateSchemaSelection(drDeterminant, ctrlIndex, errorFirstFound)
                    MessageBox.Show("Please fill in required value for the following field(s) " & vbCrLf & errorFirstFound.Trim,
               "Required Schema Discriminator", MessageBoxButtons.OK)
                    Return returnCode
                Else
                    ' Without a known field, the selection is updated and the lookup is retried
                    ' once with the same data card, but only if the update returned NONE.
                    returnCode = UpdateSchemaSelection(drDeterminant, ctrlIndex, errorFirstFound)
                    If returnCode = TNM_Staging.ErrorCode.NONE Then
                        returnCode = TNM7_StageObject.GetSchemaNumber(TNM7_DataCard, TNM7_SchemaNumber, discriminator)
                    End If
                End If
                ' Prompts only when the retry, or the update, still fails and a field index is
                ' known. Otherwise a failing code falls through to the checks below.
                If returnCode <> TNM_Staging.ErrorCode.NONE AndAlso ctrlIndex > 0 Then
                    MessageBox.Show("Please fill in required value for the following field(s) " & vbCrLf & errorFirstFound.Trim,
               "Required Schema Discriminator", MessageBoxButtons.OK)
                    Return returnCode
                End If
            End If
            ' Reached either directly from the first lookup or after the retry; the stage fields
            ' are then reset to their not-applicable defaults.
            If returnCode = TNM_Staging.ErrorCode.SITE_HISTOLOGY_IS_NOT_STAGED Then
                TNM7_Schema = Nothing
                MessageBox.Show("TNM Staging is not applicable", "Schema selection",
                    MessageBoxButtons.OK)
                SetTNMDefaultValues()
                Return TNM_Staging.ErrorCode.SITE_HISTOLOGY_IS_NOT_STAGED
            End If
            If returnCode = TNM_Staging.ErrorCode.NONE Then
                ' The schema object is loaded only for a NONE result. A -1 result prompts the user
                ' and moves focus to the control numbered by ctrlIndex, which may still be 0.
                returnCode = TNM7_StageObject.GetSchema(TNM7_SchemaNumber, TNM7_Schema)
                If CInt(returnCode) = -1 Then
                    MessageBox.Show("Please enter required value to select schema" & vbCrLf & errorFirstFound,
               "Schema selection", MessageBoxButtons.OK)
                    Abstract.SetFocusCtl(ctrlIndex)
                    Return returnCode
                End If
            End If
            Return returnCode
        Catch ex As Exception
            ' This path shows the message and has no Return, so the function yields the default
            ' value of ErrorCode.
            MessageBox.Show("Problem found in CalculateSelectedSchema", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes "88" into each T, N, M, stage, edition and summary stage field, and "0" into the two
    ''' prefix fields. Fields without a matching control are skipped.
    ''' </summary>
    Private Sub SetTNMDefaultValues()
        Try
            ' The flag is True only while these texts are being overwritten, so code reading it
            ' can tell a reset from user entry.
            TNM_IsResettingTNMValue = True
            If g_pnlMain.Controls.Find(NACCRField.tnmT_Decoded, True).Length > 0 Then
                g_pnlMain.Controls.Find(NACCRField.tnmT_Decoded, True)(0).Text = "88"
            End If
            If g_pnlMain.Controls.Find(NACCRField.tnmN_Decoded, True).Length > 0 Then
                g_pnlMain.Controls.Find(NACCRField.tnmN_Decoded, True)(0).Text = "88"
            End If
            If g_pnlMain.Controls.Find(NACCRField.tnmM_Decoded, True).Length > 0 Then
                g_pnlMain.Controls.Find(NACCRField.tnmM_Decoded, True)(0).Text = "88"
            End If
            If g_pnlMain.Controls.Find(NACCRField.tnmSstg_Decoded, True).Length > 0 Then
                g_pnlMain.Controls.Find(NACCRField.tnmSstg_Decoded, True)(0).Text = "88"
            End If
            If g_pnlMain.Controls.Find(NACCRField.tnmPrefix_Decoded, True).Length > 0 Then
                ' Prefix fields take "0" rather than "88".
                g_pnlMain.Controls.Find(NACCRField.tnmPrefix_Decoded, True)(0).Text = "0"
            End If
            If g_pnlMain.Controls.Find(NACCRField.ajccTstgEd51_Decoded, True).Length > 0 Then
                g_pnlMain.Controls.Find(NACCRField.ajccTstgEd51_Decoded, True)(0).Text = "88"
            End If
            If g_pnlMain.Controls.Find(NACCRField.ajccNstgEd51_Decoded, True).Length > 0 Then
                g_pnlMain.Controls.Find(NACCRField.ajccNstgEd51_Decoded, True)(0).Text = "88"
            End If
            If g_pnlMain.Controls.Find(NACCRField.ajccMstgEd51_Decoded, True).Length > 0 Then
                g_pnlMain.Controls.Find(NACCRField.ajccMstgEd51_Decoded, True)(0).Text = "88"
            End If
            If g_pnlMain.Controls.Find(NACCRField.ajccSstgEd51_Decoded, True).Length > 0 Then
                g_pnlMain.Controls.Find(NACCRField.ajccSstgEd51_Decoded, True)(0).Text = "88"
            End If
            If g_pnlMain.Controls.Find(NACCRField.ajccPrefixEd51_Decoded, True).Length > 0 Then
                g_pnlMain.Controls.Find(NACCRField.ajccPrefixEd51_Decoded, True)(0).Text = "0"
            End If
            If g_pnlMain.Controls.Find(NACCRField.TNM_Edition_Number_Decoded, True).Length > 0 Then
                g_pnlMain.Controls.Find(NACCRField.TNM_Edition_Number_Decoded, True)(0).Text = "88"
            End If
            If g_pnlMain.Controls.Find(NACCRField.summaryStagingFrom2004_2017_Decoded, True).Length > 0 Then
                g_pnlMain.Controls.Find(NACCRField.summaryStagingFrom2004_2017_Decoded, True)(0).Text = "88"
            End If
            If g_pnlMain.Controls.Find(NACCRField.SummaryStaging_Eod_Decoded, True).Length > 0 Then
                g_pnlMain.Controls.Find(NACCRField.SummaryStaging_Eod_Decoded, True)(0).Text = "88"
            End If
            TNM_IsResettingTNMValue = False
        Catch ex As Exception
            MessageBox.Show("Problem found in SetTNMDefaultValues", ex.Message)
            ' Failures are both shown to the user and written to the log under this method's name.
            Log.Write("AbstractPlus\Abstract.SetTNMDefaultValues", ex.Message, True)
        End Try
    End Sub


End Module
