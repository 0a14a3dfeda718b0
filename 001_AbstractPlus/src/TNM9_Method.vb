Imports System.Data.DataTable
Imports System.Windows.Forms
Imports System.Text
Imports TNM9_Staging
Imports System.Reflection
Imports AbstractPlus.Entities.LayoutComponent
Imports AbstractPlus.TNM9
Imports AbstractPlus.Logger
''' <summary>
''' Every member is a module procedure or a module-level field, so the fields below keep their
''' values between calls and are shared by every caller in the application.
''' </summary>
Public Module TNM9_Method

    ''' <summary>
    ''' Read by SetDirtyFlag after the initialization check, so while this is True a text change in
    ''' a generated SSDI box always leaves g_isabstractdirty False.
    ''' </summary>
    Public IsReadOnlyMode As Boolean
    ''' <summary>
    ''' While this is True, SetDirtyFlag does not raise the dirty flag. Text changes made while an
    ''' abstract is being loaded into the SSDI boxes therefore do not count as user edits.
    ''' </summary>
    Public g_InitAbstract As Boolean
    ''' <summary>
    ''' Set to True by SetDirtyFlag when a generated SSDI text box changes outside initialization.
    ''' It is forced back to False whenever IsReadOnlyMode is True.
    ''' </summary>
    Public g_isabstractdirty As Boolean
    ''' <summary>
    ''' Shared input/result object filled by GetSchemaIDAJCCID and ShowValueLookup_Click. Because it
    ''' lives for the whole session, a property that a call does not overwrite keeps its earlier
    ''' value; for example, DxYear stays at the previous year when the date field holds fewer than
    ''' four characters.
    ''' </summary>
    Public schemaAJCCObj As TNM9_SchemaAJCC = New TNM9_SchemaAJCC
    ''' <summary>
    ''' Set by SelectBasicSchema_9 to the schema ID (a string implicitly converted to Double) when
    ''' one is present, and to -1 otherwise.
    ''' </summary>
    Public TNM9_SchemaNumber As Double = 0.0
    Public TNM9_SchemaIndex As Integer = -1
    Public TNM9_Helper As SSDI = New TNM9.SSDI
    ''' <summary>
    ''' Receives the ByRef error code written by TNM9_GetSchemaIndex. FindSchema declares a local
    ''' with the same name, which hides this field inside that method.
    ''' </summary>
    Public schemaError As ErrorCode = Nothing
    Public ajccError As ErrorCode = Nothing
    Public TNM9_StageObject As New TNM9_Stage
    Public TNM9_Schema As Object
    Private dtDisplay As DataTable

    ''' <summary>
    ''' Blanks every input that depends on the schema: the AJCC ID and Schema ID text, the generated
    ''' SSDI rows, the TNM7 and CS inputs, and the values listed in GlobalVariables.dtControlTable.
    ''' It then raises the TNM7 reset flag so that code reading TNM_IsResettingTNMValue can tell the
    ''' values were cleared on purpose.
    ''' </summary>
    Public Sub TNM9_ResetTNMInputField()
        Dim dtControlTable As New DataTable()
        Try
            ' Empty schema id, AJCC ID and SSDI
            If g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_AJCCID, True).Length > 0 Then
                g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_AJCCID, True)(0).Text = ""
            End If
            If g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SchemaID, True).Length > 0 Then
                g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SchemaID, True)(0).Text = ""
            End If
            ' Clear_SSDIPanel removes and disposes the generated SSDI rows. The next schema search
            ' rebuilds them from scratch instead of reusing stale controls.
            Clear_SSDIPanel()
            '' Empty TNM7 input field and panel
            TNM_Method.Clear_InputField_TNM7()
            '' Empty CS input fields

            General.Clear_InputField_CS()
            '' Remove field values 
            TNM_Method.Clear_InputField(GlobalVariables.dtControlTable)
            ' Set flag that TNM7 field has been resetted.
            TNM7_Method.TNM_IsResettingTNMValue = True

        Catch ex As Exception
            Log.Write("AbstractPlus\TNM8_Method.IsTNM8_ResetTNMInputField", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Clear input field for TNM9 related fields value.
    ''' Clear the input field only if field value has been entered
    ''' </summary>
    ''' <param name="naccrItemNumber"></param>
    ''' <remarks></remarks>
    Public Sub TNM9_ClearInputField(ByVal naccrItemNumber As String)
        ' Runs after a source field is edited. It records the new value, checks whether the change
        ' affects the schema, and, if staging fields already hold values, offers to wipe the
        ' schema-dependent fields and the saved eod values so the case can be recoded.
        Dim answer As DialogResult
        Dim IsFieldRevised As Boolean = False
        Dim fldName As String = String.Empty

        Try
            ' Record new value to the buffer
            If naccrItemNumber.Trim <> "" Then
                ' The trimmed item number drives both calls. A blank number skips them and leaves
                ' IsFieldRevised False, so the method returns without prompting.
                TNM7_Method.RecordNewValue(naccrItemNumber.Trim)
                ' IsResetNeeded also fills fldName with a readable label such as "Primary Site",
                ' which is used in the prompt text below.
                IsFieldRevised = IsResetNeeded(naccrItemNumber.Trim, fldName)
            End If
            ' Nothing is cleared and no question is asked unless IsResetNeeded reported that the
            ' old value was non-blank and differs from the new one.
            If Not IsFieldRevised Then Exit Sub


            ' Crosswalk changes probably affect age, sex, derived SDISs, SDISs - in that case clear AJCC ID, Schema ID, and SSDI values and recode.
            ' Check whether these data item(s) have a valid values
            If IsTNM9_FieldsValueEntered() Then
                answer = MessageBox.Show("Revision of " & fldName & " has changed the AJCC ID, Schema ID, SSDI, and AJCC TNM 8th edition input fields may need to be recoded. Click Yes to clear all of these, and code from the beginning. Click No to keep and modify existing values (site-specific factors will be re-defaulted.)" & vbNewLine & vbNewLine & "Would you like to clear all these fields?", "Clear and Re-code TNM 8th Edition", MessageBoxButtons.YesNo)
                ' Reset all dependent TNM9_Fields 
                If answer <> DialogResult.No Then
                    If answer = DialogResult.Yes Then
                        ' Clears the form side first (IDs, SSDI rows, TNM7, CS and control-table
                        ' values). The buffer and the database are cleared afterwards.
                        TNM9_ResetTNMInputField()

                        '' Empty TNM7 input field and panel
                        TNM_Method.Clear_InputField_TNM7()
                        '' Empty CS input fields

                        General.Clear_InputField_CS()
                        '' Remove field values 
                        objbuffer = ClearSSDIValue_FromDatabase(objbuffer, dtControlTable)

                        'Always Close and reopen Edit Errors
                        Dim openControls As New List(Of Form)()

                        For Each frm As Form In My.Application.OpenForms()
                            openControls.Add(frm)
                        Next
                        For Each activeControl As Form In openControls
                            ' Only forms named exactly "DisplayEditErrors" are closed, so an
                            ' edit-error window listing errors from before the reset is not left
                            ' on screen.
                            If activeControl.Name = "DisplayEditErrors" Then
                                activeControl.Close()
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus\TNM9_Method.TNM9_ClearInputField", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns True as soon as any one of thirteen controls holds non-blank text: clinical T, N, M,
    ''' stage and descriptor, pathological T, N, M, stage and descriptor, then the controls named
    ''' "1060", "3650" and "3655". A control that does not exist counts as empty. For example, if
    ''' only the pathological N box contains "1", the checks fall through the first six tests and
    ''' the seventh returns True.
    ''' </summary>
    Private Function IsTNM9_FieldsValueEntered() As Boolean
        Dim nRet As Boolean
        Try
            If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_cliT, True).Length > 0 AndAlso g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_cliT, True)(0).Text.Trim.Length > 0) Then
                nRet = True
            Else
                If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_cliN, True).Length > 0 AndAlso g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_cliN, True)(0).Text.Trim.Length > 0) Then
                    nRet = True
                Else
                    If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_cliM, True).Length > 0 AndAlso g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_cliM, True)(0).Text.Trim.Length > 0) Then
                        nRet = True
                    Else
                        If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_cliStage, True).Length > 0 AndAlso g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_cliStage, True)(0).Text.Trim.Length > 0) Then
                            nRet = True
                        Else
                            If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_cliDesc, True).Length > 0 AndAlso g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_cliDesc, True)(0).Text.Trim.Length > 0) Then
                                nRet = True
                            Else
                                If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_pstT, True).Length > 0 AndAlso g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_pstT, True)(0).Text.Trim.Length > 0) Then
                                    nRet = True
                                Else
                                    If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_pstN, True).Length > 0 AndAlso g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_pstN, True)(0).Text.Trim.Length > 0) Then
                                        nRet = True
                                    Else
                                        If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_pstM, True).Length > 0 AndAlso g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_pstM, True)(0).Text.Trim.Length > 0) Then
                                            nRet = True
                                        Else
                                            If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_pstStage, True).Length > 0 AndAlso g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_pstStage, True)(0).Text.Trim.Length > 0) Then
                                                nRet = True
                                            Else
                                                If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_pstDesc, True).Length > 0 AndAlso g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_pstDesc, True)(0).Text.Trim.Length > 0) Then
                                                    nRet = True
                                                Else
                                                    If (g_pnlMain.Controls.Find("1060", True).Length > 0 AndAlso g_pnlMain.Controls.Find("1060", True)(0).Text.Trim.Length > 0) Then
                                                        nRet = True
                                                    Else
                                                        If (g_pnlMain.Controls.Find("3650", True).Length > 0 AndAlso g_pnlMain.Controls.Find("3650", True)(0).Text.Trim.Length > 0) Then
                                                            nRet = True
                                                        Else
                                                            If (g_pnlMain.Controls.Find("3655", True).Length > 0 AndAlso g_pnlMain.Controls.Find("3655", True)(0).Text.Trim.Length > 0) Then
                                                                nRet = True
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' nRet starts as False, so the result is False only when every one of the thirteen
            ' checks found the control missing or blank.
            Return nRet

        Catch ex As Exception
            Log.Write("AbstractPlus\TNM7_Method.IsTNMValueEntered", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Is TNM source data field revised so rest of TNM_8 Field is needed?
    ''' </summary>
    ''' <param name="naaccrItemNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsResetNeeded(ByVal naaccrItemNumber As String, ByRef fldName As String) As Boolean
        ' Decides whether an edited source item invalidates the derived schema values. Each case
        ' sets fldName for the prompt, then compares the old value with the new one through
        ' IsSameValue. It returns True only when the old value was non-blank and differs; for
        ' example, an old Sex of "1" changed to "2" returns True, while a first entry (old value
        ' blank) returns False.
        Try
            ' Crosswalk changes probably affect age, sex, derived SDISs, SDISs - in that case clear AJCC ID, Schema ID, and SSDI values and recode.
            ' Age, Sex, SDISs have to be checked here
            Select Case naaccrItemNumber.Trim
                Case GlobalVariables.naaccrItem_Sex
                    fldName = "Sex"
                    If TNM8_oSex.Trim <> "" AndAlso Not IsSameValue(TNM8_oSex.Trim, TNM8_nSex) Then
                        Return True
                    End If
                Case GlobalVariables.naaccrItem_Age
                    fldName = "Age"
                    If TNM8_oAge.Trim <> "" AndAlso Not IsSameValue(TNM8_oAge.Trim, TNM8_nAge) Then
                        Return True
                    End If
                Case GlobalVariables.naaccrItem_SDisc1
                    fldName = "Schema Discriminator 1"
                    If TNM8_oSDisc1.Trim <> "" AndAlso Not IsSameValue(TNM8_oSDisc1.Trim, TNM8_nSDisc1) Then
                        Return True
                    End If
                Case GlobalVariables.naaccrItem_SDisc2
                    fldName = "Schema Discriminator 2"
                    If TNM8_oSDisc2.Trim <> "" AndAlso Not IsSameValue(TNM8_oSDisc2.Trim, TNM8_nSDisc2) Then
                        Return True
                    End If
                Case GlobalVariables.naaccrItem_SDisc3
                    fldName = "Schema Discriminator 3"
                    If TNM8_oSDisc3.Trim <> "" AndAlso Not IsSameValue(TNM8_oSDisc3.Trim, TNM8_nSDisc3) Then
                        Return True
                    End If
                Case GlobalVariables.naaccrItem_DxDate
                    fldName = "Date of Diagnosis"
                    ' For the diagnosis date only the first four characters (the year) of the old
                    ' value are compared with nDxDate. A change of day or month within the same
                    ' year therefore does not request a reset.
                    If oDxDate.Trim <> "" AndAlso oDxDate.Substring(0, 4).Length = 4 AndAlso Not IsSameValue(oDxDate.Trim.Substring(0, 4), nDxDate) Then
                        Return True
                    End If
                Case GlobalVariables.naaccrItem_PriSite
                    fldName = "Primary Site"
                    ' Unlike the Sex, Age and discriminator cases, primary site, histology and
                    ' behavior pass the untrimmed old value to IsSameValue. Only the blank test is
                    ' done on the trimmed value.
                    If oPSite.Trim <> "" AndAlso Not IsSameValue(oPSite, nPSite) Then
                        Return True
                    End If
                Case GlobalVariables.naaccrItem_Histo
                    fldName = "Histologic Type ICD-O-3"
                    If oHisto.Trim <> "" AndAlso Not IsSameValue(oHisto, nHisto) Then
                        Return True
                    End If
                Case GlobalVariables.naaccrItem_Behavior
                    fldName = "Behavior Code ICD-O-3"
                    If oBehavior.Trim <> "" AndAlso Not IsSameValue(oBehavior, nBehavior) Then
                        Return True
                    End If
            End Select

            Return False
        Catch ex As Exception
            Log.Write("AbstractPlus\TNM8_Method.IsResetNeeded", ex.Message, True)
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Reads the edit-set preference row for the given display ID and returns its StagingLibrary
    ''' flag. Zero rows or more than one row both return False, so the library is shown only when
    ''' the preference is unambiguous.
    ''' </summary>
    Public Function ShowTNM9Library(ByVal dispalyID As Integer) As Boolean
        Dim myComboTable As New DataTable
        Try
            myComboTable = GlobalVariables.objDBManager.GetEditsetPreference(dispalyID)
            If (myComboTable.Rows.Count = 1) Then
                ' CBool converts the stored column value. A DBNull in StagingLibrary makes the
                ' conversion throw, and the exception is logged and rethrown by the Catch below.
                Return CBool(myComboTable.Rows(0)("StagingLibrary"))
            Else
                Return False
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus\TNM9_Method.ShowTNM9Library", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Find ssdi container panel - depends on type of code helper
    ''' </summary>
    ''' <param name="pnlName"> Name of SSDI panel</param>
    ''' <returns>Panel object </returns>
    ''' <remarks></remarks>
    Private Function FindPanel(ByVal pnlName As String) As Panel
        ' Starts as a fresh Control that is not a Panel. If pnlName is not found, the CType below
        ' raises InvalidCastException, which the Catch logs and rethrows; the same happens when
        ' the control found under that name is not a Panel.
        Dim ctl As Control = New Control
        Try
            If GlobalVariables.g_pnlMain.Controls.Find(pnlName, True).Length > 0 Then
                ctl = GlobalVariables.g_pnlMain.Controls.Find(pnlName, True)(0)
            End If
            Return CType(ctl, Panel)
        Catch ex As Exception
            Log.Write("AbstractPlus\TNM9_Method.FindSSDIPanel", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Button handler for the schema search that works on the shared Abstract.tnm9_SchemaAJCCObj.
    ''' It takes the year from the diagnosis date, loads the other inputs into the object, and
    ''' checks readiness with the two-argument overload. It then either asks for a discriminator,
    ''' moves focus to a missing field, or writes the Schema ID and AJCC ID and builds the SSDI
    ''' rows.
    ''' </summary>
    Public Sub TNM9_FindTNMSchema(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim focusTNM9Field As Integer = 0
        Dim dxyear As String = ""
        Dim fldName As String
        Try
            dxyear = GetFieldValue(GlobalVariables.naaccrItem_DxDate)
            ' The year is the first four characters of the date text, e.g. "20190312" gives
            ' "2019". With fewer than four characters the user is told the date is missing and
            ' focus moves to the date field.
            If dxyear.Trim.Length >= 4 Then
                dxyear = dxyear.Substring(0, 4)
            Else
                MessageBox.Show("Date of diagnosis is not specified", "Finding Schema", MessageBoxButtons.OK)
                SetFocus(GlobalVariables.naaccrItem_DxDate)
                Exit Sub
            End If

            ' If find schema is clicked, then SSDI should be cleared
            If sender.name = "btn995" Then
                Clear_SSDIPanel()
            End If

            ' Save input fields value that will be used for
            ' searching schema and ajcc id
            Abstract.tnm9_SchemaAJCCObj.DxYear = dxyear
            Abstract.tnm9_SchemaAJCCObj.Sex = GetFieldValue(GlobalVariables.naaccrItem_Sex)
            Abstract.tnm9_SchemaAJCCObj.DxAge = GetFieldValue(GlobalVariables.naaccrItem_Age)
            Abstract.tnm9_SchemaAJCCObj.PrimarySite = GetFieldValue(GlobalVariables.naaccrItem_PriSite)
            Abstract.tnm9_SchemaAJCCObj.Histology = GetFieldValue(GlobalVariables.naaccrItem_Histo)
            Abstract.tnm9_SchemaAJCCObj.Behavior = GetFieldValue(GlobalVariables.naaccrItem_Behavior)
            Abstract.tnm9_SchemaAJCCObj.SchemaDiscriminator1 = GetFieldValue(GlobalVariables.naaccrItem_SDisc1)
            Abstract.tnm9_SchemaAJCCObj.SchemaDiscriminator2 = GetFieldValue(GlobalVariables.naaccrItem_SDisc2)

            ' Find schema
            If (dxyear >= 2018) Then
                If TNM9_IsReadyForBasicSchema(Abstract.tnm9_SchemaAJCCObj, focusTNM9Field) Then
                    ' Enters the failure branch when the AJCC lookup reports a non-zero error and
                    ' the AJCC ID is anything other than "XX". The Else branch therefore runs
                    ' either when AJCCError is 0 or when the ID is "XX".
                    If (CInt(Abstract.tnm9_SchemaAJCCObj.AJCCError) <> 0) And Abstract.tnm9_SchemaAJCCObj.AJCCID <> "XX" Then 'if schema id is not found and can't determine the schema id
                        ' A discriminator prompt is raised when the object says one is required or
                        ' when SchemaError is 12 or 13, the two codes that GetErrorMessage maps to
                        ' discriminator 1 and discriminator 2.
                        If Abstract.tnm9_SchemaAJCCObj.IsDiscriminatorRequired Or Abstract.tnm9_SchemaAJCCObj.SchemaError = 12 Or Abstract.tnm9_SchemaAJCCObj.SchemaError = 13 Then
                            MessageBox.Show("Discriminator is required to find schema" & vbNewLine & "Please select a discriminator from the lookup that follows.", "Discriminator", MessageBoxButtons.OK)
                            ShowDistriminatorLookup(Abstract.tnm9_SchemaAJCCObj)
                            Exit Sub
                        Else 'if discriminator is not required then set focus on the field that is not complete
                            ' focusTNM9Field was filled ByRef by TNM9_IsReadyForBasicSchema with
                            ' the first incomplete field. Focus moves there without any message.
                            SetFocus(focusTNM9Field)
                            Exit Sub
                        End If
                    Else 'if schema id found
                        ' The enum name is compared as text. Since this branch runs when AJCCError
                        ' is 0 or the AJCC ID is "XX", these two names can only match in the "XX"
                        ' case. Either match clears the SSDI rows and sends the user to the named
                        ' discriminator.
                        If Abstract.tnm9_SchemaAJCCObj.AJCCError.ToString = "INVALID_SCHEMA_DISCRIMINATOR1" Then
                            MessageBox.Show("Discriminator 1 is required to find schema." & vbNewLine & vbNewLine & "Please select discriminator 1", "Discriminator", MessageBoxButtons.OK)
                            Clear_SSDIPanel()
                            SetFocus(GlobalVariables.naaccrItem_SDisc1)
                            Exit Sub
                        ElseIf Abstract.tnm9_SchemaAJCCObj.AJCCError.ToString = "INVALID_SCHEMA_DISCRIMINATOR2" Then
                            MessageBox.Show("Discriminator 2 is required to find schema." & vbNewLine & vbNewLine & "Please select discriminator 2", "Discriminator", MessageBoxButtons.OK)
                            Clear_SSDIPanel()
                            SetFocus(GlobalVariables.naaccrItem_SDisc2)
                            Exit Sub
                        End If

                        ' CType to TextBox assumes the Schema ID control is a plain TextBox. If
                        ' another control type has that name, the cast throws and the exception is
                        ' logged and rethrown.
                        If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SchemaID, True).Length > 0) Then
                            Dim txtSchemaID As New TextBox
                            txtSchemaID = CType(g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SchemaID, True)(0), TextBox)
                            txtSchemaID.Text = Abstract.tnm9_SchemaAJCCObj.SchemaID

                        End If
                        If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_AJCCID, True).Length > 0) Then
                            Dim txtAJCCID As New TextBox
                            txtAJCCID = CType(g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_AJCCID, True)(0), TextBox)
                            txtAJCCID.Text = Abstract.tnm9_SchemaAJCCObj.AJCCID

                        End If
                        ' SSDI rows are built only when the schema lookup itself succeeded.
                        ' Otherwise focus goes to the first incomplete field when one was
                        ' recorded; focusTNM9Field stays 0 when none was.
                        If Abstract.tnm9_SchemaAJCCObj.SchemaError = 0 Then
                            LoadSSDI(Abstract.tnm9_SchemaAJCCObj)
                        Else
                            If (focusTNM9Field > 0) Then
                                SetFocus(focusTNM9Field)
                            End If
                        End If
                    End If 'end schema id found
                End If
            Else
                ' For a year before 2018 the SSDI rows are removed, so fields from an earlier
                ' schema do not stay visible for a case where they do not apply.
                Clear_SSDIPanel()
                MessageBox.Show("Not Applicable, Date of diagnosis not equal to 2018 or later.", "Finding Schema", MessageBoxButtons.OK)
            End If


        Catch ex As Exception
            Log.Write("AbstractPlus\TNM9_Method.TNM9_FindTNMSchema", ex.Message, True)
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Refreshes the module-level schemaAJCCObj from the form and writes its IDs back through
    ''' GetSchemaIDAJCCID. The local schemaError and ajccError hide the module fields of the same
    ''' names, so the module fields are not touched here.
    ''' </summary>
    Public Sub FindSchema()

        Dim schemaError As ErrorCode = Nothing
        Dim ajccError As ErrorCode = Nothing
        Dim dt As New DataTable("SSDI")
        Try
            GetSchemaIDAJCCID(schemaError, ajccError, Nothing)
        Catch ex As Exception
            Log.Write("AbstractPlus\TNM9_Method.FindSchema", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Create SSDI fields to be mapped into an abstract
    ''' </summary>
    ''' <param name="schemaAJCCObj"></param>
    ''' <remarks></remarks>
    Public Function TNM9_CreateSSDIFields(schemaAJCCObj As TNM9_SchemaAJCC) As List(Of DataItem)
        ' Rebuilds the SSDI section inside the panel titled with either the current or the older
        ' header text. It adds one label, lookup button and text box per SSDI item of
        ' schemaAJCCObj, skipping excluded items, then sizes the panel and restacks the sections
        ' below it. It returns the SSDI item list, or Nothing when the 2018 staging library is
        ' disabled.
        Dim ctl As Control = New Control
        Dim pnl As Panel = New Panel
        Dim naaccrItemPromptValue As String = ""
        Dim naaccrItemDescription As String = ""
        Dim recordcounter As Integer

        Dim tooltipimage As Bitmap

        Dim strHeaderTitle As String = "SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD"
        Dim strOldFormatHeaderTitle As String = "SSDI - 2018 FORWARD"
        Dim panelname As String = ""

        Dim yPos As Integer = 10
        Dim xPos As Integer = 5
        Dim ssdiField As List(Of DataItem)
        Try
            ' The magnifier image is loaded from Resources under the application start-up folder
            ' before the library check. A missing file therefore throws even when the library is
            ' disabled.
            tooltipimage = New Bitmap(Path.Combine(Application.StartupPath, "Resources", "magnifier.png"))
            ' Exit Function leaves the return value at its default, so callers get Nothing and no
            ' controls are touched.
            If Not Abstract.enable2018StagingLibrary Then Exit Function

            ssdiField = schemaAJCCObj.SSDIField

            ' The current header title is tried first and the older one second. Whichever matches
            ' names the panel, and that name is reused for the header label text.
            If g_pnlMain.Controls.Find(strHeaderTitle, True).Length > 0 Then
                panelname = strHeaderTitle
            ElseIf g_pnlMain.Controls.Find(strOldFormatHeaderTitle, True).Length > 0 Then
                panelname = strOldFormatHeaderTitle
            End If

            ' If neither title exists, panelname stays empty. The rows are then built on the Panel
            ' created at the top of this method, which is not added to g_pnlMain here.
            If panelname.Trim <> "" Then
                If (g_pnlMain.Controls.Find(panelname, True).Length > 0) Then
                    pnl = CType(g_pnlMain.Controls.Find(panelname, True)(0), Panel)
                    ' Clearing the panel first means repeated searches replace the rows instead of
                    ' stacking a second set under the first.
                    pnl.Controls.Clear()
                    g_pnlMain.Anchor = AnchorStyles.Bottom Or AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

                    pnl.Name = panelname
                    pnl.Width = g_pnlMain.Width
                    pnl.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right

                    Dim headerlbl As New Label
                    headerlbl.Top = yPos
                    headerlbl.Left = xPos
                    headerlbl.Height = 25
                    headerlbl.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                    headerlbl.Width = g_pnlMain.Width
                    ' The " - " prefix marks the section as expanded. SectionHeader_Click swaps
                    ' the first two characters between "- " and "+ " when it collapses or expands
                    ' the panel.
                    headerlbl.Text = " - " & panelname
                    headerlbl.Name = panelname.ToString.Replace(" ", String.Empty)
                    headerlbl.ForeColor = Color.White
                    headerlbl.BackColor = Color.MidnightBlue
                    headerlbl.AutoSize = False
                    headerlbl.BorderStyle = BorderStyle.None
                    headerlbl.TabStop = False
                    ' Clicking the header toggles the panel between 30 pixels and the height
                    ' stored in its Tag, which is set at the end of this method.
                    AddHandler headerlbl.Click, AddressOf SectionHeader_Click
                    pnl.Controls.Add(headerlbl)
                    ' The first item row starts at 10 + 25 + 10 = 45 pixels: the top margin, the
                    ' header height and a 10-pixel gap.
                    yPos = yPos + headerlbl.Height + 10

                End If
            End If

            If ssdiField IsNot Nothing Then
                For Each field As Integer In ssdiField
                    Dim na As New Label
                    Dim naaccrItemLabel As String = ""
                    Dim naaccrItemColumnStart As Integer = 0
                    Dim naaccrItemColumnLength As Integer = 0

                    ' Excluded items are skipped before any control is made, so they take up no
                    ' vertical space and do not count in recordcounter.
                    If IsExistsInExclusionList(field) Then Continue For

                    'construct SSDIs field to make an integration with the backend
                    recordcounter = recordcounter + 1
                    ' Fills the label, column start, length and prompt values from the control
                    ' table. An unknown item shows a message and leaves the label blank and the
                    ' length 0.
                    GetNAACCRItemProperty(field, naaccrItemLabel, naaccrItemColumnStart, naaccrItemColumnLength, naaccrItemPromptValue, naaccrItemDescription)

                    na.TabStop = False 'always set tab stop to false
                    na.Text = naaccrItemLabel
                    na.Top = yPos
                    na.Left = 10
                    na.Width = 220
                    Dim btn As New Button
                    With btn
                        .TabStop = False 'always set tab stop to false
                        .Name = "btn" & field.ToString
                        .Tag = field.ToString
                        ' Items whose prompt value contains "107|Stage2018Lookup" open the staging
                        ' lookup through ShowValueLookup_Click. Every other item's button goes to
                        ' Abstract.btnClick.
                        If naaccrItemPromptValue.Trim.IndexOf("107|Stage2018Lookup") >= 0 Then
                            AddHandler btn.Click, AddressOf ShowValueLookup_Click
                        Else
                            AddHandler btn.Click, AddressOf AbstractPlus.Abstract.btnClick
                        End If
                        .Image = tooltipimage
                        .Width = 24
                        .Font = New System.Drawing.Font("Arial", 10.0!, Drawing.FontStyle.Regular)
                        .Top = yPos
                        .Left = na.Left + na.Width + 5
                        .Anchor = AnchorStyles.Left Or AnchorStyles.Top
                    End With

                    Dim txt As New TextBox
                    ' The text box width tracks the main panel minus 350 pixels, which leaves room
                    ' for the 220-pixel label, the 24-pixel button and their margins on the left.
                    txt.Width = g_pnlMain.Width - 350
                    ' The box is named with the bare item number. GetFieldValue,
                    ' PopulateSchemaIDAJCCID and LoadSSDIValues find SSDI values by that name.
                    txt.Name = field.ToString
                    txt.Tag = field.ToString
                    txt.Top = yPos
                    txt.Left = btn.Left + btn.Width + 5
                    ' MaxLength limits typing to the item's field length. When the item was not
                    ' found, the length is 0, which a TextBox treats as no explicit limit.
                    txt.MaxLength = naaccrItemColumnLength
                    txt.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right

                    ' These handlers attach the generated boxes to the same Abstract event
                    ' routines as the regular fields, so focus, change, help, key and mouse
                    ' behavior match the rest of the form.
                    AddHandler txt.Enter, AddressOf Abstract.EventHandler_OnEnter
                    AddHandler txt.TextChanged, AddressOf Abstract.EventHandler_OnSelectedValueChanged
                    AddHandler txt.HelpRequested, AddressOf Abstract.EventHandler_HelpRequested
                    AddHandler txt.KeyDown, AddressOf Abstract.EventHandler_OnKeyDown
                    AddHandler txt.MouseDown, AddressOf Abstract.EventHandler_OnMouseDown

                    pnl.Controls.Add(na)
                    pnl.Controls.Add(txt)
                    pnl.Controls.Add(btn)

                    ' Every shown item adds a fixed 25-pixel row.
                    yPos = yPos + 25
                    ' reset
                    field = -1
                    naaccrItemLabel = ""
                    naaccrItemColumnLength = -1
                    naaccrItemPromptValue = ""
                Next
            End If
            ' Height and Tag are both set to yPos + 40, and SectionHeader_Click reads Tag as the
            ' expanded height. For example, three shown items end at yPos 45 + 75 = 120, giving a
            ' height of 160.
            pnl.Height = yPos + 40
            pnl.Tag = yPos + 40
            ' Moves the section panels below this one so they start under its new bottom edge.
            RepositionControls(pnl)

            Return ssdiField
        Catch ex As Exception

            MessageBox.Show("Problem occurred in TNM8_CreateSSDIFields", ex.Message)
            Log.Write("AbstractPlus\TNM8_Method.TNM8_CreateSSDIFields", ex.Message, True)
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Get SSDI value from Abstract buffer
    ''' </summary>
    ''' <param name="ssdis"></param>
    ''' <param name="DisplayID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSSDIBuffer(ssdis As List(Of DataItem), DisplayID As Integer) As DataTable

        ' Builds a DataTable with one row per SSDI item, filled from GetNAACCRItemDetail. The
        ' columns use the same layout as the abstract buffer tables, so the rows can be saved or
        ' merged with them.
        Dim dt As DataTable
        Try
            ' The Integer DisplayID is implicitly converted to a string and used as the table
            ' name.
            dt = New DataTable(DisplayID)
            Dim FieldName As DataColumn = New DataColumn("FieldName")
            Dim FieldNumber As DataColumn = New DataColumn("FieldNumber")
            Dim FieldDescription As DataColumn = New DataColumn("FieldDescription")
            Dim FieldValue As DataColumn = New DataColumn("FieldValue")
            Dim FieldDefault As DataColumn = New DataColumn("FieldDefault")
            Dim FieldIndex As DataColumn = New DataColumn("FieldIndex")
            Dim FieldSection As DataColumn = New DataColumn("FieldSection")
            Dim FieldInvisible As DataColumn = New DataColumn("FieldInvisible")
            Dim FieldProtected As DataColumn = New DataColumn("FieldProtected")
            Dim FieldLabel As DataColumn = New DataColumn("FieldLabel")
            Dim FieldMessage As DataColumn = New DataColumn("FieldMessage")
            Dim FieldCritical As DataColumn = New DataColumn("FieldCritical")
            Dim FieldPrompting As DataColumn = New DataColumn("FieldPrompting")
            Dim FieldLength As DataColumn = New DataColumn("FieldLength")
            Dim FieldStart As DataColumn = New DataColumn("FieldStart")
            Dim FieldStop As DataColumn = New DataColumn("FieldStop")
            Dim PromptingValue As DataColumn = New DataColumn("PromptingValue")
            Dim AuditPromptValue As DataColumn = New DataColumn("AuditPromptValue")
            Dim FieldJustify As DataColumn = New DataColumn("FieldJustify")
            Dim FieldAbstractTable As DataColumn = New DataColumn("FieldAbstractTable")
            Dim FieldProtectedSSF As DataColumn = New DataColumn("FieldProtectedSSF")

            ' Rows.Add below is positional, so the columns must be added in exactly this order.
            ' Note that FieldDefault is declared fifth but added ninth, after FieldProtected, and
            ' the values in Rows.Add follow the added order.
            dt.Columns.Add(FieldName)
            dt.Columns.Add(FieldNumber)
            dt.Columns.Add(FieldDescription)
            dt.Columns.Add(FieldValue)
            dt.Columns.Add(FieldIndex)
            dt.Columns.Add(FieldSection)
            dt.Columns.Add(FieldInvisible)
            dt.Columns.Add(FieldProtected)
            dt.Columns.Add(FieldDefault)
            dt.Columns.Add(FieldLabel)
            dt.Columns.Add(FieldMessage)
            dt.Columns.Add(FieldCritical)
            dt.Columns.Add(FieldPrompting)
            dt.Columns.Add(FieldLength)
            dt.Columns.Add(FieldStart)
            dt.Columns.Add(FieldStop)
            dt.Columns.Add(PromptingValue)
            dt.Columns.Add(AuditPromptValue)
            dt.Columns.Add(FieldJustify)
            dt.Columns.Add(FieldAbstractTable)
            dt.Columns.Add(FieldProtectedSSF)

            ' A Nothing list returns Nothing rather than the empty table with columns, so callers
            ' must test for Nothing.
            If ssdis Is Nothing Then
                Return Nothing
            End If

            For Each field As DataItem In ssdis
                Dim dr As NAACCRItemField = New NAACCRItemField
                dr = GetNAACCRItemDetail(field)
                ' The property names do not all match the column names: FieldDataType fills
                ' FieldPrompting, FieldDataValue fills PromptingValue and FieldAuditDataValue
                ' fills AuditPromptValue.
                dt.Rows.Add(dr.FieldName, dr.FieldNum, dr.Description, dr.FieldValue, dr.FieldIndex, dr.FieldSection, dr.FieldInvisible, dr.FieldProtected, dr.FieldDefault, dr.FieldLabel, dr.FieldMessage, dr.FieldCritical, dr.FieldDataType, dr.FieldLength, dr.FieldStart, dr.FieldStop, dr.FieldDataValue, dr.FieldAuditDataValue, dr.FieldJustification, dr.FieldAbstractTable, dr.FieldProtectedSSF)
            Next

            Return dt

        Catch ex As Exception
            Log.Write("AbstractPlus\TNM8_Method.GetSSDIBuffer", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the SSDI rows only once a schema ID exists. A Nothing SchemaID leaves the panel as it
    ''' is.
    ''' </summary>
    Public Sub LoadSSDI(schemaAJCCObj As TNM9_SchemaAJCC)
        Try
            If schemaAJCCObj.SchemaID IsNot Nothing Then
                TNM9_CreateSSDIFields(schemaAJCCObj)
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus\TNM9_Method.LoadSSDI", ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Blanks, in a copy of the abstract buffer, every item whose dictionary prompt value ends in
    ''' "eod)", except the five item numbers excluded below. It saves a table holding just those
    ''' blank items through SaveAbstract and returns the cleared copy. The AbstractBuffer passed in
    ''' is not changed.
    ''' </summary>
    Public Function ClearSSDIValue_FromDatabase(ByVal AbstractBuffer As DataTable, NAACCRDictionary As DataTable) As DataTable
        Dim tblClear As DataTable = New DataTable()
        Dim tempMain As DataTable = New DataTable()
        Try
            ' Copy duplicates both schema and rows, so the edits below do not reach the caller's
            ' table. Clone copies only the columns, giving an empty table with the buffer's column
            ' layout for the save.
            tempMain = AbstractBuffer.Copy()
            tblClear = AbstractBuffer.Clone

            Dim drNaaccr As DataRow
            Dim results As DataRow()
            ' The LIKE pattern '%eod)' matches any prompt value ending in eod), e.g. "...(1,eod)".
            results = NAACCRDictionary.Select("PromptingValue LIKE '%eod)'")

            For Each drNaaccr In results
                Dim naaccrMsg = "In result loop - Creating temp Data table - NAACCR ITem number " & drNaaccr("NAACCR_Item_No")

                ' Items 764, 772, 774, 776 and 3700 keep their values even though their prompt
                ' values match the pattern.
                If Not drNaaccr("NAACCR_Item_No") = 764 AndAlso Not drNaaccr("NAACCR_Item_No") = 772 AndAlso
                                   Not drNaaccr("NAACCR_Item_No") = 774 AndAlso Not drNaaccr("NAACCR_Item_No") = 776 AndAlso Not drNaaccr("NAACCR_Item_No") = 3700 Then
                    ' Every buffer row whose FieldNumber equals the dictionary item is blanked, so
                    ' duplicate rows for one item are all cleared. Nothing is removed, so walking
                    ' backwards has no effect on indexing.
                    For i As Integer = tempMain.Rows.Count - 1 To 0 Step -1
                        Dim dr As DataRow = tempMain.Rows(i)

                        If (dr("FieldNumber") = drNaaccr("NAACCR_Item_No")) Then
                            Dim value As String = ""

                            Dim msg = "In tempMain loop - Removing NAACCR ITem number " & drNaaccr("NAACCR_Item_No")

                            tempMain.Rows(i)("FieldValue") = value

                            ' Values are matched by position to the cloned buffer columns, in the
                            ' same order GetSSDIBuffer uses. A blank value is saved for
                            ' FieldValue, and the dictionary Description fills both the
                            ' description and the label columns.
                            tblClear.Rows.Add(drNaaccr("FieldName"), drNaaccr("NAACCR_Item_No"), drNaaccr("Description"), "", "", "", drNaaccr("Active"), drNaaccr("Protected"), "", drNaaccr("Description"), "", False, drNaaccr("Prompting"), drNaaccr("FieldLength"), drNaaccr("ColumnStart"), drNaaccr("ColumnStop"), drNaaccr("PromptingValue"), drNaaccr("AuditPromptValue"), drNaaccr("Justification"), drNaaccr("APAbsTable"), False)
                        End If
                    Next
                End If
            Next
            ' Only the rows collected in tblClear are sent to SaveAbstract. Its return value
            ' replaces g_iSelectedAbstract, so the saved record's identifier follows whatever the
            ' data manager returns.
            g_iSelectedAbstract = GlobalVariables.objDBManager.SaveAbstract(g_iSelectedAbstract, tblClear, g_iStatus, False)

        Catch ex As Exception
            Log.Write("AbstractPlus\TNM9_Method.ClearSSDIValue_FromDatabase", ex.Message, True)
            Throw ex
        End Try
        ' If any step throws, the exception is rethrown from the Catch and this Return is never
        ' reached.
        Return tempMain

    End Function

    ''' <summary>
    ''' Writes a schema ID into the Schema ID field, records it in TNM9_SchemaNumber and builds SSDI
    ''' rows when the lookup succeeded. Otherwise it reads the discriminator table names or shows
    ''' the error text. The function returns tnmError, which is never assigned and stays Nothing.
    ''' </summary>
    Public Function SelectBasicSchema_9() As ErrorCode
        Dim stageObj As New TNM9_Stage
        Dim tnmError As ErrorCode = Nothing
        Dim msg As String = ""
        Dim lrError As ErrorCode = Nothing
        Dim schemaID As String = String.Empty
        Dim schemaTableIndex As String = String.Empty
        Dim schemaDisc1Table As String = String.Empty
        Dim schemaDisc2Table As String = String.Empty
        Dim lrSchemaID As String = String.Empty
        Dim lrAJCCID As String = String.Empty
        Dim lrSchemaTitle As String = String.Empty
        Dim lrAlgorithm As String = String.Empty
        Dim lrTNMEdition As String = String.Empty
        Dim lrSeerEdition As String = String.Empty
        Dim p As New StringBuilder
        Dim schemaTitle As String = String.Empty
        ' This local hides the module-level schemaAJCCObj. Every read below sees this newly
        ' constructed object, not the one filled by GetSchemaIDAJCCID.
        Dim schemaAJCCObj As New TNM9_SchemaAJCC

        Try
            If g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SchemaID, True).Length > 0 Then

                g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SchemaID, True)(0).Text = schemaAJCCObj.SchemaID

            End If
            If (schemaAJCCObj.AJCCError = 0) Then 'schema id found

                If Not String.IsNullOrEmpty(schemaAJCCObj.SchemaID) Then
                    ' SchemaID is a string, and assigning it to the Double field converts it
                    ' implicitly. A non-numeric schema ID would throw here and be logged and
                    ' rethrown.
                    TNM9_SchemaNumber = schemaAJCCObj.SchemaID
                Else
                    TNM9_SchemaNumber = -1
                End If
                ' The SSDI rows are created only when both the AJCC lookup and the schema lookup
                ' report 0.
                If (schemaAJCCObj.SchemaError = 0) Then


                    schemaTableIndex = schemaAJCCObj.SchemaIndex
                    'method to create the SSDI fields.
                    TNM9_CreateSSDIFields(schemaAJCCObj)
                End If
            Else 'schema id not found
                If schemaAJCCObj.SchemaDiscriminator IsNot Nothing Then

                    schemaDisc1Table = schemaAJCCObj.SchemaDiscriminatorTable1
                    schemaDisc2Table = schemaAJCCObj.SchemaDiscriminatorTable2
                Else
                    ' Without a discriminator schema, TNM9_GetErrorMessage shows the text for the
                    ' schema error code in a message box.
                    TNM9_GetErrorMessage(schemaAJCCObj.SchemaError)
                End If

            End If 'end schema id found

        Catch ex As Exception
            Log.Write("AbstractPlus\TNM9_Method.SelectBasicSchema_9", ex.Message, True)
            MessageBox.Show("Problem occurred in SelectBasicSchema_9", ex.Message)
            Throw ex
        End Try
        Return tnmError
    End Function

    ''' <summary>
    ''' Two-argument readiness check used by TNM9_FindTNMSchema. It requires diagnosis date (at
    ''' least four characters), primary site, histology and a selected behavior, and copies each
    ''' present value into schemaAJCCObj. Each missing item sets result to False, but focusField
    ''' records only the first one, because it is written only while it is still 0. Callers must
    ''' therefore pass 0 to learn the first missing field.
    ''' </summary>
    Public Function TNM9_IsReadyForBasicSchema(ByRef schemaAJCCObj As TNM9_SchemaAJCC, ByRef focusField As Integer) As Boolean
        Dim result As Boolean = True
        Dim primarySite As String = String.Empty
        Dim histologyCode As String = String.Empty
        Dim behaviorCode As String = String.Empty
        Dim dx As String = String.Empty
        Dim ctl As Control
        Dim p As New StringBuilder
        Dim sendMsg As Boolean = False
        Try
            If g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_DxDate, True).Length > 0 Then
                ctl = g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_DxDate, True)(0)
                If ctl IsNot Nothing Then
                    ' The year is taken from the first four characters of the raw text, not the
                    ' trimmed text, so leading spaces would shift it.
                    If ctl.Text.Trim.Length >= 4 Then
                        dx = ctl.Text.Substring(0, 4)
                        schemaAJCCObj.DxYear = dx
                    Else
                        result = False
                        p.Append(vbNewLine & "Date of Diagnosis")
                        If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_DxDate
                    End If
                Else
                    result = False
                    p.Append(vbNewLine & "Date of Diagnosis")
                    If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_DxDate
                End If
            End If

            ' A blank year returns False straight away, which skips the other checks. This also
            ' happens when no date control exists at all, because dx then stays empty.
            If dx.Trim = "" Then Return False


            ' Primary site
            If g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_PriSite, True).Length > 0 Then
                ctl = g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_PriSite, True)(0)

                If ctl IsNot Nothing Then
                    If ctl.Text.Trim.Length > 0 Then
                        primarySite = ctl.Text.Trim
                        schemaAJCCObj.PrimarySite = primarySite
                    Else
                        result = False
                        p.Append(vbNewLine & "Primary Site")
                        If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_PriSite
                    End If

                Else
                    result = False
                    p.Append(vbNewLine & "Primary Site")
                    If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_PriSite
                End If
            End If

            ' Histology
            If g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_Histo, True).Length > 0 Then
                ctl = g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_Histo, True)(0)

                If ctl IsNot Nothing Then
                    If ctl.Text.Trim.Length > 0 Then
                        histologyCode = ctl.Text.Trim
                        schemaAJCCObj.Histology = histologyCode
                    Else
                        result = False
                        p.Append(vbNewLine & "Histologic Type ICD-O-3")
                        If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_Histo
                    End If

                Else
                    result = False
                    p.Append(vbNewLine & "Histologic Type ICD-O-3")
                    If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_Histo
                End If
            End If

            If g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_Behavior, True).Length > 0 Then
                ctl = g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_Behavior, True)(0)
                If ctl IsNot Nothing Then
                    Dim rpCbo As RPCombobox.RPCombobox = New RPCombobox.RPCombobox()
                    ' The behavior control is cast to RPCombobox, and the code is taken from
                    ' SelectedItem.Value rather than the displayed text. Any other control type
                    ' under this name makes the cast throw.
                    rpCbo = CType(ctl, RPCombobox.RPCombobox)
                    If (rpCbo.SelectedItem IsNot Nothing) Then
                        behaviorCode = (rpCbo.SelectedItem).Value.ToString
                        schemaAJCCObj.Behavior = behaviorCode

                    Else
                        result = False
                        p.Append(vbNewLine & "Behavior Code ICD-O-3")
                        If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_Behavior
                    End If

                Else
                    result = False
                    p.Append(vbNewLine & "Behavior Code ICD-O-3")
                    If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_Behavior

                End If
            End If


            If (sendMsg) Then
                MessageBox.Show("Please fill-in value for the following field(s)" & vbNewLine & p.ToString, "Required Values for basic schema", MessageBoxButtons.OK)
                SetFocus(focusField)
                TNM9_SchemaNumber = -1
            End If


            ' True only if every control that was found supplied a value; the message text built
            ' in p is not shown from this overload.
            Return result

        Catch ex As Exception
            Log.Write("AbstractPlus\TNM8_Method.IsReadyForBasicSchema", ex.Message, True)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Asks a late-bound TNM9_Stage for the index of the given schema ID under the "tnm" algorithm.
    ''' The module-level schemaError receives the error code ByRef.
    ''' </summary>
    Public Function TNM9_GetSchemaIndex(schemaID As Integer) As String
        Dim tnmObj As Object
        tnmObj = New TNM9_Stage
        Try
            TNM9_GetSchemaIndex = tnmObj.TNM_GetSchemaIndexBySchemaID("tnm", schemaID, schemaError)
        Catch ex As Exception
            Log.Write("AbstractPlus\GlobalVariables.GetTNM8_SchemaIndex", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Moves focus to the control for a field. In audit mode it looks only at direct children,
    ''' named "txt" + name in g_pnlAlternate, then "txt" + name and "cbo" + name in g_pnlMain.
    ''' Otherwise it searches g_pnlMain recursively by the bare name and then the direct children of
    ''' g_pnlAlternate. Integer item numbers passed by callers are converted to their string form.
    ''' </summary>
    Public Sub SetFocus(ByVal strFieldName As String)

        Dim ctl As Control = Nothing
        Try
            Debug.WriteLine(DateTime.Now & " SetFocusCtl " & strFieldName)
            ' Find with searchAllChildren False means audit-mode controls must sit directly on the
            ' panel; a control nested in a section panel is not found.
            If g_bAudit Then
                If g_pnlAlternate.Controls.Find(String.Format("txt{0}", strFieldName), False).Length > 0 Then
                    ctl = g_pnlAlternate.Controls.Find(String.Format("txt{0}", strFieldName), False)(0)
                ElseIf g_pnlMain.Controls.Find(String.Format("txt{0}", strFieldName), False).Length > 0 Then
                    ctl = g_pnlMain.Controls.Find(String.Format("txt{0}", strFieldName), False)(0)
                ElseIf g_pnlMain.Controls.Find(String.Format("cbo{0}", strFieldName), False).Length > 0 Then
                    ctl = g_pnlMain.Controls.Find(String.Format("cbo{0}", strFieldName), False)(0)
                End If
            Else
                If g_pnlMain.Controls.Find(strFieldName, True).Length > 0 Then
                    ctl = g_pnlMain.Controls.Find(strFieldName, True)(0)
                ElseIf g_pnlAlternate.Controls.Find(strFieldName, False).Length > 0 Then
                    ctl = g_pnlAlternate.Controls.Find(strFieldName, False)(0)
                End If
            End If
            ' When no control matches, focus is left where it was and no message is shown.
            If ctl IsNot Nothing Then
                ctl.Focus()
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus\TNM8_Method.SetFocusCtl", ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Removes and disposes every control in the first SSDI panel found by IsSSDIPanelExists. If no
    ''' such panel exists, the loop runs over the empty local Panel and nothing happens.
    ''' </summary>
    Private Sub Clear_SSDIPanel()
        Dim ssdi_pnlCtl As New Panel

        Try
            IsSSDIPanelExists(ssdi_pnlCtl)
            ' Walking from the last index down keeps the remaining indexes valid while controls
            ' are removed. Disposing each one releases its window handle and event hookups.
            For i As Integer = ssdi_pnlCtl.Controls.Count - 1 To 0 Step -1
                Dim ctl As Control = ssdi_pnlCtl.Controls(i)
                ssdi_pnlCtl.Controls.Remove(ctl)
                ctl.Dispose()
            Next

        Catch ex As Exception
            Log.Write("AbstractPlus\TNM9_Method.ClearSSDIPanel", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Find schema or AJCC ID based on input fields value
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetSchemaIDAJCCID(ByRef schemaError As ErrorCode, ByRef ajccError As ErrorCode, Optional ByVal sender As Object = Nothing)
        ' Copies the current form inputs into the module-level schemaAJCCObj and writes its
        ' SchemaID and AJCCID into the two ID boxes. The results are read from the object straight
        ' after the inputs are assigned; the ByRef error arguments are not written here.
        Try
            '' Save input fields value that will be used for
            '' searching schema and ajcc id


            Dim dxyear As String = ""
            dxyear = GetFieldValue(GlobalVariables.naaccrItem_DxDate)
            ' With fewer than four characters in the date, DxYear is not assigned and keeps the
            ' value from an earlier call on this shared object.
            If dxyear.Trim.Length >= 4 Then
                schemaAJCCObj.DxYear = dxyear.Substring(0, 4)
            End If

            schemaAJCCObj.Sex = GetFieldValue(GlobalVariables.naaccrItem_Sex)
            schemaAJCCObj.DxAge = GetFieldValue(GlobalVariables.naaccrItem_Age)
            schemaAJCCObj.PrimarySite = GetFieldValue(GlobalVariables.naaccrItem_PriSite)
            schemaAJCCObj.Histology = GetFieldValue(GlobalVariables.naaccrItem_Histo)
            schemaAJCCObj.Behavior = GetFieldValue(GlobalVariables.naaccrItem_Behavior)
            schemaAJCCObj.SchemaDiscriminator1 = GetFieldValue(GlobalVariables.naaccrItem_SDisc1)
            schemaAJCCObj.SchemaDiscriminator2 = GetFieldValue(GlobalVariables.naaccrItem_SDisc2)

            If g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SchemaID, True).Length > 0 Then
                Dim TxtctrSchID As New TextBox
                TxtctrSchID = CType(g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SchemaID, True)(0), TextBox)
                ' The ID boxes are cast to TextBox; another control type under the same name
                ' throws. Assigning Nothing to Text shows an empty box.
                TxtctrSchID.Text = schemaAJCCObj.SchemaID

            End If

            If g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_AJCCID, True).Length > 0 Then
                Dim TxtctrAJCCID As New TextBox
                TxtctrAJCCID = CType(g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_AJCCID, True)(0), TextBox)
                TxtctrAJCCID.Text = schemaAJCCObj.AJCCID

            End If


        Catch ex As Exception
            Log.Write("AbstractPlus\TNM9_Method", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' This method tries populate schema id and ajcc id after used input value for 
    ''' tnm and cs input field
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub TNM9_FindEODSchema(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Once TNM_Method.IsReadyForBasicSchema accepts the inputs, this fills the ID fields from
        ' the shared Abstract.tnm9_SchemaAJCCObj and rebuilds the SSDI rows from the same object.
        ' When the check fails, nothing changes.
        Try

            If (TNM_Method.IsReadyForBasicSchema()) Then
                PopulateSchemaIDAJCCID(sender, Abstract.tnm9_SchemaAJCCObj)

                ' Runs right after PopulateSchemaIDAJCCID, so the rows match the schema whose ID
                ' was just written. If TNM9_CreateSSDIFields returns early because the library is
                ' disabled, the rows are left as they were.
                TNM9_CreateSSDIFields(Abstract.tnm9_SchemaAJCCObj)

            End If


        Catch ex As Exception
            Log.Write("AbstractPlus\TNM9_Method", ex.Message, True)
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Opens the staging lookup dialog for one SSDI item and writes the chosen code into that
    ''' item's box. The code is padded to the item's field length, e.g. "1" for a three-character
    ''' item becomes "1" followed by two spaces.
    ''' </summary>
    Public Sub ShowSSDILookup(ByVal pnl As Panel, ByRef schemaAJCCObj As TNM9_SchemaAJCC)
        Dim result As DialogResult

        Try

#Region "validation for Lookup"
            ' Both IDs must exist. A missing Schema ID together with a missing AJCC ID, or a
            ' missing AJCC ID alone, stops here with a message, and a missing table stops further
            ' below.
            If schemaAJCCObj.SchemaID Is Nothing = True And schemaAJCCObj.AJCCID Is Nothing = True Then
                MessageBox.Show("Look up not available until Schema ID")
                Exit Sub

            ElseIf (schemaAJCCObj.AJCCID Is Nothing = True) Then
                MessageBox.Show("Look up not available until AJCC ID")
                Exit Sub
            End If
            ' A blank item number or a missing algorithm type only shows a warning. Execution
            ' continues, so the dialog can still open.
            If schemaAJCCObj.NaaccrItem.Trim = "" Then
                MessageBox.Show("NACCR Item is missing on call")
            End If
            If schemaAJCCObj.AlgorithmType Is Nothing Then
                MessageBox.Show("Algorithm type is missing on call")
            End If
            ' Without a SchemaTable there is nothing to look up, so the method stops after telling
            ' the user.
            If schemaAJCCObj.SchemaTable Is Nothing Then
                Dim ctl As New Control
                MessageBox.Show("Lookup is not applicable", "Lookup", MessageBoxButtons.OK)

                Exit Sub
            End If

#End Region
            ' The dialog gets the staging table plus schema, title and edition details. Only its
            ' Value is read back after an OK result.
            Dim dlg As New TNM9.TNM9LookupForm
            dlg.StagingTable = schemaAJCCObj.SchemaTable
            dlg.SchemdID = schemaAJCCObj.SchemaID
            dlg.SchemaTitle = schemaAJCCObj.SchemaTitle
            dlg.TNMEdition = schemaAJCCObj.TNMEdition
            dlg.SEERVersion = schemaAJCCObj.SEERVersion

            result = dlg.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                Dim ctrlTxt
                ' The target box is found recursively inside pnl by the bare item number, which is
                ' the name given to generated SSDI text boxes.
                ctrlTxt = pnl.Controls.Find(schemaAJCCObj.NaaccrItem.ToString, True)

                If ctrlTxt.Length <> 0 Then
                    Dim itemLabel As String = ""
                    Dim itemcolumnStart As Integer = 0
                    Dim itemLength As Integer = 0
                    Dim itemPromptValue As String = ""
                    Dim itemPrompt As String = ""
                    Call GetNAACCRItemProperty(schemaAJCCObj.NaaccrItem, itemLabel, itemcolumnStart, itemLength, itemPromptValue, itemPrompt)
                    ' PadRight fills the field to its fixed width. A value longer than the width
                    ' is not cut here.
                    Dim txtValue = dlg.Value.PadRight(itemLength)
                    CType(ctrlTxt(0), TextBox).Text = txtValue

                Else
                    ctrlTxt = pnl.Controls.Find(schemaAJCCObj.NaaccrItem.ToString, True)
                    If ctrlTxt.Length <> 0 Then
                        Dim itemLabel As String = ""
                        Dim itemcolumnStart As Integer = 0
                        Dim itemLength As Integer = 0
                        Dim itemPromptValue As String = ""
                        Dim itemPrompt As String = ""
                        Call GetNAACCRItemProperty(schemaAJCCObj.NaaccrItem, itemLabel, itemcolumnStart, itemLength, itemPromptValue, itemPrompt)
                        Dim txtValue = dlg.Value.PadRight(itemLength)
                        CType(ctrlTxt(0), TextBox).Text = txtValue

                    End If

                End If

            End If
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.ShowLookup ", True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Click handler for an SSDI lookup button. It requires the Schema ID, AJCC ID and diagnosis
    ''' date, fills the module-level schemaAJCCObj from the form, resolves a missing schema through
    ''' the discriminator lookup, opens the value lookup for the clicked item, and returns focus to
    ''' that item's box.
    ''' </summary>
    Public Sub ShowValueLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim pnl As Panel
        Dim ctlCtrl As Control = Nothing
        Dim btn As New Button
        Dim focusField As Integer
        Dim itemLabel As String = ""
        Dim itemcolumnStart As Integer = 0
        Dim itemLength As Integer = 0
        Dim fieldNumber As Integer
        Dim itemPromptValue As String = ""
        Dim itemPrompt As String = ""
        Dim dxyear As String
        Dim ssdi_pnlCtl As New Panel
        Try
            ' Find stage group
            pnl = g_pnlMain
            'code for lookup availabilty
            Dim schemaID As String = GetFieldValue(GlobalVariables.naaccrItem_SchemaID)



            Dim ajccID As String = GetFieldValue(GlobalVariables.naaccrItem_AJCCID)

            ' Either ID being blank stops the lookup. The user must run a schema search first, so
            ' the lookup always has a schema to work with.
            If schemaID.Trim = "" Or ajccID.Trim = "" Then
                MessageBox.Show("Please calculate Schema ID, AJCC ID first", "Lookup", MessageBoxButtons.OK)
                Exit Sub
            End If


            dxyear = GetFieldValue(GlobalVariables.naaccrItem_DxDate)

            If dxyear.Trim = "" Then
                MessageBox.Show("Please enter Date of Diagnosis", "Finding schema", MessageBoxButtons.OK)
                Abstract.SetFocusCtl(GlobalVariables.naaccrItem_DxDate)
                Exit Sub
            End If

            'Shows the MessageBox in case the date of diagnosis is earlier than 2018
            If (dxyear.Trim <> "" AndAlso CDbl(dxyear) < 2018) Then
                MessageBox.Show("Not Applicable, Date of diagnosis not equal to 2018 or later.", "Finding schema", MessageBoxButtons.OK)
                Exit Sub
            End If

            If dxyear.Trim.Length >= 4 Then
                dxyear = dxyear.Trim.Substring(0, 4)
            End If

            ' The button's Tag holds the item number as text and converts implicitly to Integer. A
            ' Tag of "0" makes the code use the name of GlobalVariables.g_Control instead.
            fieldNumber = sender.tag
            If fieldNumber = 0 Then
                fieldNumber = GlobalVariables.g_Control.Name
            End If
            Call GetNAACCRItemProperty(fieldNumber, itemLabel, itemcolumnStart, itemLength, itemPromptValue, itemPrompt)
            ' Items without a prompt value have no lookup, so the click is ignored.
            If itemPromptValue.Trim = "" Then Exit Sub
            ' The algorithm type is the three characters after the first comma. For example
            ' "107|Stage2018Lookup(1,eod)" gives "eod". With fewer than three characters after the
            ' comma, Substring throws and the exception is logged and rethrown.
            schemaAJCCObj.AlgorithmType = itemPromptValue.Substring(itemPromptValue.IndexOf(",") + 1, 3)
            schemaAJCCObj.DxYear = dxyear
            schemaAJCCObj.Sex = GetFieldValue(GlobalVariables.naaccrItem_Sex)
            schemaAJCCObj.DxAge = GetFieldValue(GlobalVariables.naaccrItem_Age)
            schemaAJCCObj.Behavior = GetFieldValue(GlobalVariables.naaccrItem_Behavior)
            schemaAJCCObj.PrimarySite = GetFieldValue(GlobalVariables.naaccrItem_PriSite)
            schemaAJCCObj.Histology = GetFieldValue(GlobalVariables.naaccrItem_Histo)
            schemaAJCCObj.SchemaDiscriminator1 = GetFieldValue(GlobalVariables.naaccrItem_SDisc1)
            schemaAJCCObj.SchemaDiscriminator2 = GetFieldValue(GlobalVariables.naaccrItem_SDisc2)
            ' The range test is inclusive and numeric. Any item numbered from discriminator 1 up
            ' to discriminator 2 counts as a discriminator and skips the schema repair block.
            If Not (fieldNumber >= GlobalVariables.naaccrItem_SDisc1 And fieldNumber <= GlobalVariables.naaccrItem_SDisc2) Then
                IsSSDIPanelExists(ssdi_pnlCtl)
                If schemaAJCCObj.SchemaError <> 0 Then
                    ' This is the four-argument overload with caller "LoadSSDI", so a message
                    ' listing missing fields is shown when the inputs are incomplete.
                    If TNM9_IsReadyForBasicSchema(pnl, "LoadSSDI", schemaAJCCObj, focusField) Then
                        If schemaAJCCObj.SchemaError <> 0 Then
                            If schemaAJCCObj.IsDiscriminatorRequired = True Then
                                MessageBox.Show("Discriminator is required to find schema" & vbNewLine & vbNewLine & "Please select a discriminator from the lookup that follows.", "Discriminator", MessageBoxButtons.OK)
                                ShowDistriminatorLookup(schemaAJCCObj)
                            End If
                        End If
                    End If
                End If
            End If
            ' NaaccrItem tells ShowSSDILookup which box to fill and which item's length to pad to.
            schemaAJCCObj.NaaccrItem = fieldNumber
            ShowSSDILookup(pnl, schemaAJCCObj)

            ' After a discriminator is picked, the IDs are recomputed. If the schema is still
            ' unresolved, focus goes to the field recorded by the readiness check, or to field 0
            ' when none was recorded.
            If (fieldNumber >= GlobalVariables.naaccrItem_SDisc1 And fieldNumber <= GlobalVariables.naaccrItem_SDisc2) Then
                PopulateSchemaIDAJCCID(pnl, schemaAJCCObj)
                If schemaAJCCObj.SchemaError <> 0 Then
                    'find schema id or AJCC ID
                    Abstract.SetFocusCtl(focusField)
                    Exit Sub
                End If

            End If

            Dim ctrlPnlName As String = "PATIENT ID"
            Dim ctrlPnl As New Panel

            If pnl.Controls.Find(ctrlPnlName, True).Length > 0 Then
                ctrlPnl = CType(pnl.Controls.Find(ctrlPnlName, True)(0), Panel)
            End If
            ' fieldNumber is converted to its string form for Find. Focus returns to the box whose
            ' value was just chosen.
            If pnl.Controls.Find(fieldNumber, True).Length > 0 Then
                ctlCtrl = pnl.Controls.Find(fieldNumber, True)(0)
                Dim ctl As New Control
                If ctlCtrl IsNot Nothing Then
                    ctlCtrl.Focus()
                End If
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus\TNM9_Method.SSDIBtn_Click ", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Fills each SSDI text box in pnlSSDI from a fixed-width abstract string. For each item it
    ''' slices FieldLength characters starting at ColumnStart, using the control-table row for that
    ''' item. Items without a control-table row get an empty value.
    ''' </summary>
    Public Sub LoadSSDIValues(pnlSSDI As Panel, schemaAJCCObj As TNM9_SchemaAJCC, abstractBuffer As String)
        Dim fieldNaaccrNumber As String = String.Empty
        Dim itemColumnStart As String = String.Empty
        Dim itemLength As String = String.Empty
        Dim itemValue As String = String.Empty
        Dim rows As DataRow()
        Try
            If schemaAJCCObj.SSDIField Is Nothing Then Exit Sub

            For Each fieldNaaccrNumber In schemaAJCCObj.SSDIField
                itemValue = ""
                ' read abstract buffer value for each item
                rows = dtControlTable.Select("NAACCR_ITEM_NO='" & fieldNaaccrNumber.ToString() & "'")
                If rows.Length > 0 Then
                    ' String.Substring is zero-based, so ColumnStart is used as a zero-based
                    ' offset here. A buffer shorter than ColumnStart + FieldLength makes Substring
                    ' throw, and the exception is logged and rethrown.
                    itemValue = abstractBuffer.Substring(CInt(rows(0).Item("ColumnStart").ToString()), CInt(rows(0).Item("FieldLength").ToString()))
                End If

                ' set value to text control 
                If (pnlSSDI.Controls.Find(fieldNaaccrNumber, True).Length > 0) Then
                    pnlSSDI.Controls.Find(fieldNaaccrNumber, True)(0).Text = itemValue

                End If
            Next
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.LoadSSDIValues ", True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Writes the AJCC ID, Schema ID and both discriminators from schemaAJCCObj into their boxes. A
    ''' discriminator error instead opens the discriminator lookup, and any other failure blanks the
    ''' affected boxes. Years before 2018 leave the form untouched.
    ''' </summary>
    Public Sub PopulateSchemaIDAJCCID(ByVal sender As System.Object, ByRef schemaAJCCObj As TNM9_SchemaAJCC)
        Dim schemaID As New TextBox
        Dim pnlMain As New Panel
        Try
            ' DxYear is a string compared with a number, so VB converts it. A blank or non-numeric
            ' year throws and is logged and rethrown.
            If Not schemaAJCCObj.DxYear >= 2018 Then
                Exit Sub
            End If
            pnlMain = g_pnlMain

            ' The second clause holds for every value, because AJCCError cannot equal both 12 and
            ' 13. In practice this branch runs when AJCCError is 0 or 16, and the AJCC ID box then
            ' receives AJCCID.
            If (schemaAJCCObj.AJCCError = 0 Or schemaAJCCObj.AJCCError = 16) And (Not (schemaAJCCObj.AJCCError = 12) Or Not (schemaAJCCObj.AJCCError = 13)) Then

                If (pnlMain.Controls.Find(GlobalVariables.naaccrItem_AJCCID, True)).Length > 0 Then
                    If (pnlMain.Controls.Find(GlobalVariables.naaccrItem_AJCCID, True)).Length > 0 Then

                        CType(pnlMain.Controls.Find(GlobalVariables.naaccrItem_AJCCID, True)(0), TextBox).Text = schemaAJCCObj.AJCCID
                    End If
                End If

            ElseIf (schemaAJCCObj.SchemaError = 20 Or schemaAJCCObj.SchemaError = 21 Or schemaAJCCObj.SchemaError = 12 Or schemaAJCCObj.SchemaError = 13 Or schemaAJCCObj.AJCCError = 20 Or schemaAJCCObj.AJCCError = 21 Or schemaAJCCObj.AJCCError = 12 Or schemaAJCCObj.AJCCError = 13) Then
                ' Error codes 12, 13, 20 or 21 from either the schema or the AJCC lookup ask the
                ' user to pick discriminators. The lookup then writes the IDs and codes itself.
                MessageBox.Show("Discriminator(s) is required to find ajcc or schema" & vbNewLine & vbNewLine & "Please select a discriminator from the lookup that follows.", "Discriminator", MessageBoxButtons.OK)
                ShowDistriminatorLookup(schemaAJCCObj)
            Else
                ' Any other AJCC failure blanks the AJCC ID box, so an ID from an earlier case
                ' does not stay next to a failed lookup.
                If (pnlMain.Controls.Find(GlobalVariables.naaccrItem_AJCCID, True)).Length > 0 Then
                    If (pnlMain.Controls.Find(GlobalVariables.naaccrItem_AJCCID, True)).Length > 0 Then
                        CType(pnlMain.Controls.Find(GlobalVariables.naaccrItem_AJCCID, True)(0), TextBox).Text = ""
                    End If
                End If
            End If


            ' Reads as SchemaError = 0. A resolved schema writes the Schema ID and the two
            ' discriminator codes, while an unresolved one blanks all three.
            If Not schemaAJCCObj.SchemaError <> 0 Then
                If (pnlMain.Controls.Find(GlobalVariables.naaccrItem_SchemaID, True)).Length > 0 Then
                    CType(pnlMain.Controls.Find(GlobalVariables.naaccrItem_SchemaID, True)(0), TextBox).Text = schemaAJCCObj.SchemaID


                End If
                If (pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc1, True)).Length > 0 Then

                    If (pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc1, True)).Length > 0 Then


                        CType(pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc1, True)(0), TextBox).Text = schemaAJCCObj.SchemaDiscriminator1

                    End If
                End If
                If (pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc2, True)).Length > 0 Then
                    If (pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc2, True)).Length > 0 Then
                        CType(pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc2, True)(0), TextBox).Text = schemaAJCCObj.SchemaDiscriminator2

                    End If
                End If
            Else
                If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SchemaID, True)).Length > 0 Then
                    CType(g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SchemaID, True)(0), TextBox).Text = ""
                End If
                If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc1, True)).Length > 0 Then

                    If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc1, True)).Length > 0 Then

                        CType(g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc1, True)(0), TextBox).Text = ""

                    End If
                End If
                If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc2, True)).Length > 0 Then
                    If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc2, True)).Length > 0 Then
                        CType(g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc2, True)(0), TextBox).Text = ""

                    End If
                End If


            End If ' End Schema id found
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.PopulateSchemaIDAJCCID ", True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' may not be needed.
    ''' </summary>
    ''' <param name="NAACCRBuffer"></param>
    ''' <param name="schemaAJCCObj"></param>
    ''' <param name="NAACCRDictionary"></param>
    ''' <remarks></remarks>
    Public Sub DeriveSchemaIDAJCCID(ByRef NAACCRBuffer As String, ByRef schemaAJCCObj As TNM9_SchemaAJCC, NAACCRDictionary As DataTable)
        ' Writes the AJCC ID and Schema ID from schemaAJCCObj into a fixed-width NAACCR string at
        ' the positions given by the dictionary rows for items 995 and 3800. The string is changed
        ' in place through ByRef.
        Dim drNaaccr As DataRow
        Dim results As DataRow()
        Dim str As String
        Try
            ' The filter picks rows by literal item numbers. Only rows whose number also equals
            ' GlobalVariables.naaccrItem_AJCCID or naaccrItem_SchemaID are written below.
            results = NAACCRDictionary.Select("NAACCR_Item_No = '" & "995" & "' OR " & "NAACCR_Item_No = '" & "3800" & "'")

            For Each drNaaccr In results

                If (drNaaccr("NAACCR_Item_No") = GlobalVariables.naaccrItem_AJCCID) Then
                    ' The Mid statement is one-based and never changes the string's length. It
                    ' overwrites FieldLength characters at ColumnStart; e.g. Mid(s, 3, 2) = "xy"
                    ' turns "ABCDEF" into "ABxyEF". PadRight makes sure leftovers from an older,
                    ' longer value are replaced with spaces.
                    Mid(NAACCRBuffer, drNaaccr("ColumnStart"), drNaaccr("FieldLength")) = schemaAJCCObj.AJCCID.PadRight(drNaaccr("FieldLength"))
                End If
                str = "".PadRight(drNaaccr("FieldLength"))
                If (drNaaccr("NAACCR_Item_No") = GlobalVariables.naaccrItem_SchemaID) Then
                    Mid(NAACCRBuffer, drNaaccr("ColumnStart"), drNaaccr("FieldLength")) = schemaAJCCObj.SchemaID.PadRight(drNaaccr("FieldLength"))

                End If
            Next
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.DeriveSchemaIDAJCCID ", True)
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Copies sex, age, primary site, histology, behavior, AJCC ID, Schema ID and three
    ''' discriminators from schemaAJCCObj into a fixed-width NAACCR string. Each value goes to the
    ''' start and length that the dictionary gives for that item. The string is changed in place
    ''' through ByRef, and a value that is empty leaves the buffer's old content in place.
    ''' </summary>
    Public Sub PopulateSSDIValues(ByRef NAACCRBuffer As String, ByRef schemaAJCCObj As TNM9_SchemaAJCC, NAACCRDictionary As DataTable)
        Dim drNaaccr As DataRow
        Dim SSDIItems As New List(Of Integer)

        Try
            'SSDI Items with populated values for reference. 
            SSDIItems.Add(GlobalVariables.naaccrItem_Sex) 'Sex
            SSDIItems.Add(GlobalVariables.naaccrItem_Age) 'Age
            SSDIItems.Add(GlobalVariables.naaccrItem_PriSite) 'Primary Site
            SSDIItems.Add(GlobalVariables.naaccrItem_Histo) 'Histology
            SSDIItems.Add(GlobalVariables.naaccrItem_Behavior) 'Behavior
            SSDIItems.Add(GlobalVariables.naaccrItem_AJCCID) 'AJCC ID
            SSDIItems.Add(GlobalVariables.naaccrItem_SchemaID) 'Schema ID
            SSDIItems.Add(GlobalVariables.naaccrItem_SDisc1) 'Schema Discriminator 1
            SSDIItems.Add(GlobalVariables.naaccrItem_SDisc2) 'Schema Discriminator 2
            SSDIItems.Add(GlobalVariables.naaccrItem_SDisc3) 'Schema Discriminator 3

            'Retrieve Items from the Dictionary
            For Each drNaaccr In NAACCRDictionary.Rows

                ' get SSDI values and populate them to the NAACCR Buffer
                If (drNaaccr("NAACCR_Item_No") = GlobalVariables.naaccrItem_Sex AndAlso schemaAJCCObj.Sex <> Nothing) Then
                    ' In VB, comparing a String with Nothing treats Nothing as "". Both Nothing
                    ' and empty values therefore skip the write and keep what the buffer already
                    ' holds. The Mid statement overwrites exactly FieldLength characters, so a
                    ' longer value is cut to the field width.
                    Mid(NAACCRBuffer, drNaaccr("ColumnStart"), drNaaccr("FieldLength")) = schemaAJCCObj.Sex.PadRight(drNaaccr("FieldLength"))
                End If
                If (drNaaccr("NAACCR_Item_No") = GlobalVariables.naaccrItem_Age AndAlso schemaAJCCObj.DxAge <> Nothing) Then
                    Mid(NAACCRBuffer, drNaaccr("ColumnStart"), drNaaccr("FieldLength")) = schemaAJCCObj.DxAge.PadRight(drNaaccr("FieldLength"))
                End If
                If (drNaaccr("NAACCR_Item_No") = GlobalVariables.naaccrItem_PriSite AndAlso schemaAJCCObj.PrimarySite <> Nothing) Then
                    Mid(NAACCRBuffer, drNaaccr("ColumnStart"), drNaaccr("FieldLength")) = schemaAJCCObj.PrimarySite.PadRight(drNaaccr("FieldLength"))
                End If
                If (drNaaccr("NAACCR_Item_No") = GlobalVariables.naaccrItem_Histo AndAlso schemaAJCCObj.Histology <> Nothing) Then
                    Mid(NAACCRBuffer, drNaaccr("ColumnStart"), drNaaccr("FieldLength")) = schemaAJCCObj.Histology.PadRight(drNaaccr("FieldLength"))
                End If
                If (drNaaccr("NAACCR_Item_No") = GlobalVariables.naaccrItem_Behavior AndAlso schemaAJCCObj.Behavior <> Nothing) Then
                    Mid(NAACCRBuffer, drNaaccr("ColumnStart"), drNaaccr("FieldLength")) = schemaAJCCObj.Behavior.PadRight(drNaaccr("FieldLength"))
                End If
                ' Each of these tests is checked for every dictionary row. A row matches at most
                ' one item number, so each item is written once per matching dictionary row.
                If (drNaaccr("NAACCR_Item_No") = GlobalVariables.naaccrItem_AJCCID AndAlso schemaAJCCObj.AJCCID <> Nothing) Then
                    Mid(NAACCRBuffer, drNaaccr("ColumnStart"), drNaaccr("FieldLength")) = schemaAJCCObj.AJCCID.PadRight(drNaaccr("FieldLength"))
                End If
                If (drNaaccr("NAACCR_Item_No") = GlobalVariables.naaccrItem_SchemaID AndAlso schemaAJCCObj.SchemaID <> Nothing) Then
                    Mid(NAACCRBuffer, drNaaccr("ColumnStart"), drNaaccr("FieldLength")) = schemaAJCCObj.SchemaID.PadRight(drNaaccr("FieldLength"))
                End If
                If (drNaaccr("NAACCR_Item_No") = GlobalVariables.naaccrItem_SDisc1 AndAlso schemaAJCCObj.SchemaDiscriminator1 <> Nothing) Then
                    Mid(NAACCRBuffer, drNaaccr("ColumnStart"), drNaaccr("FieldLength")) = schemaAJCCObj.SchemaDiscriminator1.PadRight(drNaaccr("FieldLength"))
                End If
                If (drNaaccr("NAACCR_Item_No") = GlobalVariables.naaccrItem_SDisc2 AndAlso schemaAJCCObj.SchemaDiscriminator2 <> Nothing) Then
                    Mid(NAACCRBuffer, drNaaccr("ColumnStart"), drNaaccr("FieldLength")) = schemaAJCCObj.SchemaDiscriminator2.PadRight(drNaaccr("FieldLength"))
                End If
                If (drNaaccr("NAACCR_Item_No") = GlobalVariables.naaccrItem_SDisc3 AndAlso schemaAJCCObj.SchemaDiscriminator3 <> Nothing) Then
                    Mid(NAACCRBuffer, drNaaccr("ColumnStart"), drNaaccr("FieldLength")) = schemaAJCCObj.SchemaDiscriminator3.PadRight(drNaaccr("FieldLength"))
                End If

            Next
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.DeriveSchemaIDAJCCID ", True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Check if value for basic schema is ready
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TNM9_IsReadyForBasicSchema(ByVal senderObj As System.Object, ByVal caller As String, ByRef schemaAJCCObj As TNM9_SchemaAJCC, ByRef focusField As Integer) As Boolean

        ' Four-argument readiness check used by the button handlers. It reads the year, sex,
        ' primary site, histology and behavior from g_pnlMain and cuts each value down to its code
        ' before storing it in schemaAJCCObj. It lists missing items and, unless the caller is
        ' "loadabstract", shows them and moves focus to the first one. A year before 2018 returns
        ' False silently.
        Dim result As Boolean = True
        Dim ctl As Control
        Dim p As New StringBuilder
        Dim tabPnl As New Panel

        Try
            '' DxYear
            tabPnl = g_pnlMain
            ' When no date control exists, DxYear keeps whatever the caller had already stored in
            ' the object. That stored value is then checked below.
            If tabPnl.Controls.Find(GlobalVariables.naaccrItem_DxDate, True).Length > 0 Then
                ctl = tabPnl.Controls.Find(GlobalVariables.naaccrItem_DxDate, True)(0)
                If ctl IsNot Nothing Then
                    If Not ctl.Text.Trim.Length >= 4 Then
                        p.Append(vbNewLine & "Date Of Diagnosis")
                        If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_DxDate
                        result = False
                    Else
                        schemaAJCCObj.DxYear = ctl.Text.Substring(0, 4)
                    End If
                Else
                    p.Append(vbNewLine & "Date Of Diagnosis")
                    If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_DxDate
                    result = False
                End If

            End If

            ' CDbl on a non-numeric year throws. A blank year, or one below 2018, returns False
            ' before any other field is checked and without a message.
            If schemaAJCCObj.DxYear.Trim = "" OrElse CDbl(schemaAJCCObj.DxYear.Trim) < 2018 Then
                Return False
            End If


            If tabPnl.Controls.Find(GlobalVariables.naaccrItem_Sex, True).Length > 0 Then
                ctl = tabPnl.Controls.Find(GlobalVariables.naaccrItem_Sex, True)(0)
                Dim rpCbo As RPCombobox.RPCombobox = New RPCombobox.RPCombobox()
                rpCbo = CType(ctl, RPCombobox.RPCombobox)
                If (rpCbo IsNot Nothing) Then
                    If (rpCbo.SelectedItem IsNot Nothing) Then
                        If rpCbo.SelectedItem.ToString().Trim.Length > 0 Then
                            Dim sex As String
                            sex = rpCbo.SelectedItem.ToString()
                            ' Keeps the text before the last hyphen, e.g. "2 - Female" gives "2".
                            ' A selected item with no hyphen, or a hyphen at position 0, stores an
                            ' empty sex. No selection at all also stores an empty sex without
                            ' flagging the field.
                            If sex.Length >= 1 AndAlso sex.LastIndexOf("-") >= 1 Then
                                schemaAJCCObj.Sex = sex.Substring(0, sex.LastIndexOf("-")).Trim()
                            Else
                                schemaAJCCObj.Sex = ""
                            End If
                        Else
                            p.Append(vbNewLine & "Sex")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_Sex
                            result = False
                        End If
                    Else
                        schemaAJCCObj.Sex = ""
                    End If
                Else
                    p.Append(vbNewLine & "Sex")
                    ' When the cast yields Nothing, focus is recorded as the date field rather
                    ' than sex.
                    If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_DxDate
                    result = False
                End If

            End If

            If tabPnl.Controls.Find(GlobalVariables.naaccrItem_PriSite, True).Length > 0 Then
                ctl = tabPnl.Controls.Find(GlobalVariables.naaccrItem_PriSite, True)(0)
                If ctl IsNot Nothing Then
                    If ctl.Text.Trim.Length > 0 Then
                        Dim psite = ctl.Text.Trim
                        ' A site like "C509 - Breast" has its last hyphen at index 5, which is
                        ' more than 4, so "C509" is kept. A bare four-character code is stored as
                        ' typed. Any other shape leaves PrimarySite unchanged from its earlier
                        ' value.
                        If psite.Length >= 4 AndAlso psite.LastIndexOf("-") > 4 Then
                            schemaAJCCObj.PrimarySite = psite.Substring(0, psite.LastIndexOf("-")).Trim()
                        ElseIf psite.Length = 4 Then
                            schemaAJCCObj.PrimarySite = psite
                        End If

                    Else
                        schemaAJCCObj.PrimarySite = ""
                        p.Append(vbNewLine & "Primary Site")
                        If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_PriSite
                        result = False
                    End If

                Else
                    schemaAJCCObj.PrimarySite = ""
                    p.Append(vbNewLine & "Primary Site")
                    If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_PriSite
                    result = False
                End If

            End If

            If tabPnl.Controls.Find(GlobalVariables.naaccrItem_Histo, True).Length > 0 Then
                ctl = tabPnl.Controls.Find(GlobalVariables.naaccrItem_Histo, True)(0)
                If ctl IsNot Nothing Then
                    If ctl.Text.Trim.Length > 0 Then
                        Dim histo = ctl.Text.Trim
                        ' Histology follows the same rule, e.g. "8500 - Duct carcinoma" gives
                        ' "8500". Text of another shape leaves Histology as it was.
                        If histo.Length >= 4 AndAlso histo.LastIndexOf("-") > 4 Then
                            schemaAJCCObj.Histology = histo.Substring(0, histo.LastIndexOf("-")).Trim()
                        ElseIf histo.Length = 4 Then
                            schemaAJCCObj.Histology = histo
                        End If

                    Else
                        schemaAJCCObj.Histology = ""
                        p.Append(vbNewLine & "Histologic Type ICD-O-3")
                        If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_Histo
                        result = False
                    End If

                Else
                    schemaAJCCObj.Histology = ""
                    p.Append(vbNewLine & "Histologic Type ICD-O-3")
                    If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_Histo
                    result = False
                End If

            End If

            If tabPnl.Controls.Find(GlobalVariables.naaccrItem_Behavior, True).Length > 0 Then
                ctl = tabPnl.Controls.Find(GlobalVariables.naaccrItem_Behavior, True)(0)
                If ctl IsNot Nothing Then
                    Dim rpCbo As RPCombobox.RPCombobox = New RPCombobox.RPCombobox()
                    rpCbo = CType(ctl, RPCombobox.RPCombobox)
                    ' No selected behavior lists the field but does not set focusField, so focus
                    ' goes to an earlier missing field, or to field 0 if behavior was the only
                    ' problem.
                    If rpCbo.SelectedIndex = -1 Then
                        p.Append(vbNewLine & "Behavior Code ICD-O-3")
                        result = False
                    Else
                        Dim bvr As String
                        bvr = (rpCbo.SelectedItem).ToString()
                        If bvr.Trim <> "" Then 'If BOT has text then put 
                            ' Behavior is the text before the first space, e.g. "3 Malignant"
                            ' gives "3". A one-character item is stored as is, and other shapes
                            ' leave Behavior unchanged.
                            If bvr.Length >= 0 AndAlso bvr.IndexOf(" ") >= 1 Then
                                schemaAJCCObj.Behavior = bvr.Substring(0, bvr.IndexOf(" ")).Trim()
                            ElseIf bvr.Length = 1 Then
                                schemaAJCCObj.Behavior = bvr
                            End If
                        Else
                            ' When the selected item's text is blank, a behavior already held in
                            ' the object is accepted. The field is only reported missing if the
                            ' object's Behavior is blank too.
                            If schemaAJCCObj.Behavior.Trim = "" Then  'If both BOT and rpCbo.SelectedItem is empty.
                                p.Append(vbNewLine & "Behavior Code ICD-O-3")
                                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_Behavior
                                result = False
                            End If
                        End If
                    End If
                Else
                    p.Append(vbNewLine & "Behavior Code ICD-O-3")
                    If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_Behavior
                    result = False
                End If

            Else
                p.Append(vbNewLine & "Behavior Code ICD-O-3")
                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_Behavior
                result = False
            End If

            ' The caller name is compared trimmed and lower-cased. "LoadAbstract" in any case
            ' suppresses the message and the focus move, so loading an abstract does not interrupt
            ' the user.
            If Not result AndAlso Not caller.Trim.ToLower = "loadabstract" Then
                MessageBox.Show("Please fill-In value for the following field(s) " & vbNewLine + vbNewLine & p.ToString, "Required Values For basic schema", MessageBoxButtons.OK)
                Abstract.SetFocusCtl(focusField)
            End If
            Return result

        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.TNM9_IsReadyForBasicSchema ", True)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Shows the discriminator picker for the schema held in schemaAJCCObj and copies the chosen
    ''' codes back into the object. It then writes the object's AJCC ID, Schema ID and both
    ''' discriminators into their boxes. Without a discriminator schema, nothing happens.
    ''' </summary>
    Public Sub ShowDistriminatorLookup(ByRef schemaAJCCObj As TNM9_SchemaAJCC)
        Try
            Dim schemaDiscriminator As Schema = schemaAJCCObj.SchemaDiscriminator
            Dim schemaTable1Disc As SchemaTable
            Dim schemaTable2Disc As SchemaTable
            Dim disc1 As String = schemaAJCCObj.SchemaDiscriminatorTable1
            Dim disc2 As String = schemaAJCCObj.SchemaDiscriminatorTable2
            If Not schemaDiscriminator Is Nothing Then
                ' The picker tables are found by the discriminator item numbers. A table is passed
                ' on only if it exists and has at least one data row, so an item that does not
                ' apply to the schema shows no choices.
                schemaTable1Disc = schemaDiscriminator.GetTableByDataItem(GlobalVariables.naaccrItem_SDisc1)
                schemaTable2Disc = schemaDiscriminator.GetTableByDataItem(GlobalVariables.naaccrItem_SDisc2)


                Dim discLook As New Discriminator
                If (schemaTable1Disc IsNot Nothing AndAlso schemaTable1Disc.Data.Count > 0) Then
                    discLook.discriminator1Table = schemaTable1Disc
                End If
                If (schemaTable2Disc IsNot Nothing AndAlso schemaTable2Disc.Data.Count > 0) Then
                    discLook.discriminator2Table = schemaTable2Disc
                End If

                Dim dlgR As DialogResult = discLook.ShowDialog()
                ' The codes are copied whenever the dialog set them, whatever DialogResult it
                ' returned. A code the dialog left as Nothing keeps the object's previous value.
                If Not discLook.Discriminator1Code Is Nothing Then
                    schemaAJCCObj.SchemaDiscriminator1 = discLook.Discriminator1Code
                End If
                If Not discLook.Discriminator2Code Is Nothing Then
                    schemaAJCCObj.SchemaDiscriminator2 = discLook.Discriminator2Code
                End If


                ' Blocks the calling thread for five seconds before the fields are written.
                ' Because this runs in UI event handlers, the form does not respond during that
                ' time.
                Threading.Thread.Sleep(5000)

                ' The values written here come from the object after the picker closed. The AJCC
                ' and Schema IDs are read from the object just as GetSchemaIDAJCCID reads them.
                If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_AJCCID, True)).Length > 0 Then
                    g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_AJCCID, True)(0).Text = schemaAJCCObj.AJCCID
                End If

                If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SchemaID, True)).Length > 0 Then
                    g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SchemaID, True)(0).Text = schemaAJCCObj.SchemaID
                End If

                If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc1, True)).Length > 0 Then
                    g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc1, True)(0).Text = schemaAJCCObj.SchemaDiscriminator1
                End If

                If (g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc2, True)).Length > 0 Then
                    g_pnlMain.Controls.Find(GlobalVariables.naaccrItem_SDisc2, True)(0).Text = schemaAJCCObj.SchemaDiscriminator2
                End If

            End If


        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.ShowDistriminatorLookup", True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Removes all the fields from the DataSet panel
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearSSDIPanel(ByVal ssdiPnl As System.Windows.Forms.Panel)
        ' Empties an SSDI panel by removing its child controls, blanks the AJCC ID and Schema ID
        ' fields, collapses the panel to 30 pixels and restacks the sections below. A Nothing
        ' panel is ignored.
        Dim ssdi_DtTable As New DataTable("SSDI")
        Try

            If ssdiPnl Is Nothing Then Exit Sub


            For i As Integer = ssdiPnl.Controls.Count - 1 To 0 Step -1
                Dim ctl As Control = ssdiPnl.Controls(i)
                ' A child whose name equals the panel's name is kept. Removed controls are not
                ' disposed here, unlike in Clear_SSDIPanel.
                If Not ctl.Name = ssdiPnl.Name Then
                    ssdiPnl.Controls.Remove(ctl)
                End If
            Next

            ' The IDs are cleared because they described the schema whose SSDI rows were just
            ' removed.
            RemoveFieldValue(GlobalVariables.g_pnlMain, GlobalVariables.naaccrItem_AJCCID)
            RemoveFieldValue(GlobalVariables.g_pnlMain, GlobalVariables.naaccrItem_SchemaID)
            ' 30 pixels matches the collapsed height used by SectionHeader_Click. The Tag is not
            ' changed, so clicking the header can still restore the previous expanded height.
            ssdiPnl.Height = 30
            RepositionControls(ssdiPnl)

        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.ClearSSDIPanel ", True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Collapses or expands a section when its header label is clicked. The height toggles between
    ''' 30 pixels and the expanded height stored in the panel's Tag, and the "- " or "+ " prefix on
    ''' the header text is swapped. It then restacks the sections below.
    ''' </summary>
    Public Sub SectionHeader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim pnl As New Panel
        Dim originalHeight As Integer = 0
        Dim tabCtl As New TabPage

        Try
            pnl = sender.parent
            ' Tag must hold an integer; a Nothing or non-numeric Tag makes this line throw, and
            ' the exception is logged and rethrown.
            originalHeight = Int32.Parse(pnl.Tag.ToString())
            ' A header alone gives a Count of 1, which counts as an empty section: the user is
            ' told and the header is marked collapsed.
            If pnl.Controls.Count > 1 Then 'There should be header label and at least one item present in the section in order to proceed
                If pnl.Height > 30 Then
                    pnl.Height = 30
                    ' Substring(2) drops the old two-character prefix, e.g. "- SSDI" becomes "+
                    ' SSDI". This assumes every header text starts with that prefix.
                    sender.text = "+ " + sender.text.substring(2)

                Else
                    pnl.Height = originalHeight
                    sender.text = "- " + sender.text.substring(2)
                End If
            Else
                MessageBox.Show("Section Header doesn't have any item" & vbNewLine & vbNewLine & sender.text.substring(2).trim, "Section Header", MessageBoxButtons.OK)
                sender.text = "+ " + sender.text.substring(2)
            End If
            RepositionControls(pnl)
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.SectionHeader_Click ", True)
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Clear the field value for an abstract item
    ''' </summary>
    ''' <param name="pnl"></param>
    ''' <param name="fieldNAACCRNumber"></param>
    ''' <remarks></remarks>
    Public Sub RemoveFieldValue(pnl As Panel, ByVal fieldNAACCRNumber As Integer)
        ' Blanks the value of one field, found as "txt" + number, "cbo" + number or the bare
        ' number inside pnl. Since ctl starts as a new Control, a field that is not found matches
        ' none of the type tests below and nothing changes.
        Dim ctl As New Control
        Try
            'construct txt for textbox
            If pnl.Controls.Find("txt" & fieldNAACCRNumber, True).Length > 0 Then
                ctl = pnl.Controls.Find("txt" & fieldNAACCRNumber, True)(0)
                'construct cbo for combobox
            ElseIf pnl.Controls.Find("cbo" & fieldNAACCRNumber, True).Length > 0 Then
                ctl = pnl.Controls.Find("cbo" & fieldNAACCRNumber, True)(0)
            ElseIf pnl.Controls.Find(fieldNAACCRNumber, True).Length > 0 Then
                ctl = pnl.Controls.Find(fieldNAACCRNumber, True)(0)
            End If

            If (ctl IsNot Nothing) Then

                ' Types are matched by exact full name, so a class derived from TextBox, ComboBox
                ' or MaskedTextBox is not cleared by these tests.
                If (ctl.GetType.FullName = GetType(TextBox).FullName) Then
                    ctl.Text = ""
                End If

                If (ctl.GetType.FullName = GetType(ComboBox).FullName) Then
                    If CType(ctl, ComboBox).SelectedIndex >= 0 Then
                        CType(ctl, ComboBox).SelectedIndex = -1
                    End If
                End If
                ' The RPCombobox is handled late-bound through Object. With no selection its
                ' SelectedText is blanked; otherwise the selected item's Value is set to "" when
                ' it is not already empty.
                If ctl.GetType.FullName = "AbstractPlus.RPCombobox.RPCombobox" Then
                    Dim rpCbo As New Object
                    rpCbo = ctl
                    If rpCbo.SelectedIndex = -1 Then
                        rpCbo.SelectedText = ""
                    Else
                        If rpCbo.SelectedItem.Value.ToString().Length > 0 Then
                            rpCbo.SelectedItem.Value = ""
                        End If
                    End If

                End If
                If (ctl.GetType.FullName = GetType(MaskedTextBox).FullName) Then
                    CType(ctl, MaskedTextBox).Text = ""
                End If

            End If
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.RemoveFieldValue ", True)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Restacks the section panels that come after pnl among the direct Panel children of
    ''' g_pnlMain, so each starts at the previous one's Top plus Height. It then scrolls pnl into
    ''' view. Panels before pnl are not moved.
    ''' </summary>
    Public Sub RepositionControls(ByVal pnl As Panel, Optional ByVal sPnllName As String = "")
        Dim pnlllist As New Panel
        Dim currentPanel As Integer = 0.0
        Dim sectionNames As List(Of Panel)
        Try

            pnlllist = g_pnlMain
            Dim pnlLType As Type = GetType(Panel)
            'Get list of panel
            sectionNames = New List(Of Panel)

            For Each ctlCtl As Control In g_pnlMain.Controls
                ' Only controls whose exact type is Panel are collected. A class derived from
                ' Panel is skipped, and that section is neither moved nor used as an anchor.
                If (ctlCtl.GetType) Is pnlLType Then
                    sectionNames.Add(CType(ctlCtl, Panel))
                    System.Diagnostics.Debug.WriteLine(ctlCtl.Name & " Top " & ctlCtl.Top & " Height " & ctlCtl.Height & " Bottom " & ctlCtl.Bottom)
                End If
            Next
            ' currentPanel becomes pnl's index in the list. If pnl is not a direct child, the
            ' index equals the count and the loop below does nothing.
            For Each item As Panel In sectionNames
                If item Is pnl Then
                    Exit For
                Else
                    currentPanel = currentPanel + 1
                End If
            Next
            Dim i As Integer
            For i = currentPanel + 1 To sectionNames.Count - 1
                Dim pnlCtrl As New Panel
                pnlCtrl = sectionNames(i)
                ' A panel whose predecessor has no Tag gets the same Top as that predecessor. For
                ' example, with B at Top 120, Height 30 and a Tag set, the next panel C moves to
                ' Top 150.
                If (sectionNames(i - 1).Tag Is Nothing) Then
                    pnlCtrl.Top = sectionNames(i - 1).Top
                Else
                    pnlCtrl.Top = sectionNames(i - 1).Top + (sectionNames(i - 1).Height)
                End If
            Next
            pnlllist.ScrollControlIntoView(pnl)

        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.RepositionControls ", True)
            Throw ex
        End Try
    End Sub



    ''' <summary>
    ''' Turns a staging error code into a message and sets naaccrItem to the field the user should
    ''' fix. Codes that point at no particular field set it to 0. Unknown codes return the enum name
    ''' with underscores replaced by spaces and leave naaccrItem unchanged.
    ''' </summary>
    Public Function GetErrorMessage(ByVal tnmErrorCode As ErrorCode, ByRef naaccrItem As Integer) As String

        Dim errorMessage As String
        Try
            Select Case tnmErrorCode
                Case 9
                    naaccrItem = GlobalVariables.naaccrItem_Behavior
                    errorMessage = "Behavior is missing or invalid"
                Case 4
                    naaccrItem = 0
                    errorMessage = "Invalid algorithm was used"
                Case 8
                    naaccrItem = GlobalVariables.naaccrItem_Histo
                    errorMessage = "Invalid histology was used."
                Case 5
                    naaccrItem = 0
                    errorMessage = "Invalid schema index."
                Case 12
                    naaccrItem = GlobalVariables.naaccrItem_SDisc1
                    errorMessage = "Invalid Or missing schema discriminator 1."
                Case 13
                    naaccrItem = GlobalVariables.naaccrItem_SDisc2
                    errorMessage = "Invalid Or missing schema discriminator 2."
                Case 6
                    naaccrItem = GlobalVariables.naaccrItem_SchemaID
                    errorMessage = "Invalid schema id"
                Case 14
                    naaccrItem = 0
                    errorMessage = "Invalid schema index."
                Case 10
                    naaccrItem = GlobalVariables.naaccrItem_Sex
                    errorMessage = "Invalid sex code"
                Case 7
                    naaccrItem = GlobalVariables.naaccrItem_PriSite
                    errorMessage = "Invalid site"
                Case 15
                    naaccrItem = 0
                    errorMessage = "Invalid table index."
                Case 16
                    naaccrItem = 0
                    errorMessage = "Schema Not applicable for this case."
                Case 25
                    naaccrItem = 0
                    errorMessage = "Stage group Is error"
                Case 23
                    naaccrItem = 0
                    errorMessage = "Stage group Is Not defined."
                Case 26
                    naaccrItem = 0
                    errorMessage = "Stage group Is Not found."
                Case 24
                    naaccrItem = 0
                    errorMessage = "Stage group Is Not reportable"
                Case 27
                    naaccrItem = 0
                    errorMessage = "Staging element Is missing."
                Case 2
                    naaccrItem = 0
                    errorMessage = "System error"
                Case 1
                    naaccrItem = 0
                    errorMessage = "System error initializing"
                Case 3
                    naaccrItem = 0
                    errorMessage = "System exception"
                Case 22
                    naaccrItem = 0
                    errorMessage = "Table Not found."
                Case Else
                    ' E.g. an enum member named SOME_CODE becomes "SOME CODE". This only reads
                    ' well if the enum's member names are words joined by underscores.
                    errorMessage = tnmErrorCode.ToString.Replace("_", " ")
            End Select

            Return errorMessage

        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.GetErrorMessage ", True)
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Handler for the eod schema search. It builds a fresh TNM9_SchemaAJCC from the form with
    ''' AlgorithmType "eod", clears the SSDI panel, checks readiness, fills the IDs, and builds the
    ''' SSDI rows when the schema resolves. When a discriminator is needed it runs the picker first,
    ''' and other errors are shown with focus on the related field.
    ''' </summary>
    Public Sub TNM9_FindSchema(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim focusTNM9Field As Integer = 0
        Dim dxyear As String
        Dim tnm9SchemaObj As New TNM9_SchemaAJCC
        Dim pnlFocus As New Panel
        Dim pnlSSDI As New Panel
        Dim pnlMsgHandle As New Panel
        Dim schma As Schema

        Try

            pnlFocus = sender.parent
            pnlMsgHandle = g_pnlMain
            dxyear = GetFieldValue(GlobalVariables.naaccrItem_DxDate)
            If dxyear.Trim.Length >= 4 Then
                dxyear = dxyear.Substring(0, 4)
            Else
                MessageBox.Show("Date of diagnosis is not specified", "Finding Schema", MessageBoxButtons.OK)
                Abstract.SetFocusCtl(GlobalVariables.naaccrItem_DxDate)
                Exit Sub
            End If

            ' Unlike TNM9_FindTNMSchema, this uses a new local object every time, so values from
            ' earlier searches do not carry over.
            tnm9SchemaObj.AlgorithmType = "eod"
            tnm9SchemaObj.DxYear = dxyear
            tnm9SchemaObj.Sex = GetFieldValue(GlobalVariables.naaccrItem_Sex)
            tnm9SchemaObj.DxAge = GetFieldValue(GlobalVariables.naaccrItem_Age)
            tnm9SchemaObj.Behavior = GetFieldValue(GlobalVariables.naaccrItem_Behavior)
            tnm9SchemaObj.PrimarySite = GetFieldValue(GlobalVariables.naaccrItem_PriSite)
            tnm9SchemaObj.Histology = GetFieldValue(GlobalVariables.naaccrItem_Histo)
            tnm9SchemaObj.SchemaDiscriminator1 = GetFieldValue(GlobalVariables.naaccrItem_SDisc1)
            tnm9SchemaObj.SchemaDiscriminator2 = GetFieldValue(GlobalVariables.naaccrItem_SDisc2)

            ' If SSDI Panel exists then it will clear all SSDI values (Set blank for all the SSDIs values)
            If (Abstract.enable2018StagingLibrary) Then
                ' When the 2018 library is on, a missing SSDI panel ends the search; the message
                ' uses the name of the unattached local Panel. When the library is off, this
                ' clearing step is skipped entirely.
                If (IsSSDIPanelExists(pnlSSDI)) Then
                    ClearSSDIPanel(pnlSSDI)
                Else
                    MessageBox.Show(pnlSSDI.Name & " section doesn't exists in Abstract Display")
                    Exit Sub
                End If
            End If


            ' The four-character year string is converted for the numeric comparison, so a
            ' non-numeric year throws and is logged and rethrown.
            If (dxyear >= 2018) Then
                ' The caller name "FindEODSchema" is not "loadabstract", so missing inputs are
                ' listed in a message and focus moves to the first one.
                If TNM9_IsReadyForBasicSchema(pnlMsgHandle, "FindEODSchema", tnm9SchemaObj, focusTNM9Field) Then
                    PopulateSchemaIDAJCCID(pnlMsgHandle, tnm9SchemaObj)
                    'code for populating SSDI fields 
                    If (tnm9SchemaObj.SchemaError = 0) Then
                        ' PopulateSchemaIDAJCCID runs again after the rows exist. This second call
                        ' can now reach the newly created discriminator and SSDI boxes that the
                        ' first call could not fill.
                        CreateSSDIFields(pnlSSDI, tnm9SchemaObj)
                        PopulateSchemaIDAJCCID(pnlMsgHandle, tnm9SchemaObj) 'This will populate the derived SSDIs also
                    Else
                        If (tnm9SchemaObj.SchemaError <> 0) Then
                            ' get schema discriminator
                            If tnm9SchemaObj.IsDiscriminatorRequired = True Then
                                schma = tnm9SchemaObj.SchemaDiscriminator
                                If Not schma Is Nothing Then
                                    ' Goes through the schema's SSDI items and records an empty
                                    ' discriminator as the focus field. If both are empty,
                                    ' discriminator 2 wins because it is checked later.
                                    For Each ssdiItem As DataItem In schma.SSDIs
                                        If ssdiItem = GlobalVariables.naaccrItem_SDisc1 AndAlso tnm9SchemaObj.SchemaDiscriminator1.Trim.Length = 0 Then
                                            focusTNM9Field = GlobalVariables.naaccrItem_SDisc1
                                        End If
                                        If ssdiItem = GlobalVariables.naaccrItem_SDisc2 AndAlso tnm9SchemaObj.SchemaDiscriminator2.Trim.Length = 0 Then
                                            focusTNM9Field = GlobalVariables.naaccrItem_SDisc2
                                        End If
                                    Next
                                End If
                                MessageBox.Show("Discriminator is required to find schema" & vbNewLine & "Please select a discriminator from the lookup that follows.", "Discriminator", MessageBoxButtons.OK)
                                ShowDistriminatorLookup(tnm9SchemaObj)
                            Else
                                ' GetErrorMessage also sets focusTNM9Field to the field related to
                                ' the error code (0 when none), and focus moves there before
                                ' leaving.
                                MessageBox.Show(GetErrorMessage(tnm9SchemaObj.SchemaError, focusTNM9Field), "TNM 8", MessageBoxButtons.OK)
                                Abstract.SetFocusCtl(focusTNM9Field)
                                Exit Sub
                            End If
                            'create SDI fields
                            CreateSSDIFields(pnlSSDI, tnm9SchemaObj)
                            PopulateSchemaIDAJCCID(pnlMsgHandle, tnm9SchemaObj) 'This will populate the derived SSDIs also

                        End If
                    End If
                End If
            Else
                MessageBox.Show("Not Applicable, Date of diagnosis not equal to 2018 or later.", "Finding Schema ID", MessageBoxButtons.OK)
            End If
            ' Every path that reaches here, including the pre-2018 message, finishes with focus on
            ' the Schema ID field.
            Abstract.SetFocusCtl(GlobalVariables.naaccrItem_SchemaID)
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.TNM9_FindSchemaAJCC ", True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Looks for the SSDI panel under its first configured name, then under the second. When one is
    ''' found it is returned through ssdiPnl and the function returns True; otherwise ssdiPnl is
    ''' left unchanged.
    ''' </summary>
    Public Function IsSSDIPanelExists(ByRef ssdiPnl As Panel) As Boolean
        Dim exists As Boolean

        Try
            ' The recursive search finds the panel at any depth in g_pnlMain. Only the first match
            ' is used when several controls share the name.
            If (g_pnlMain.Controls.Find(GlobalVariables.ssdiPnlName1, True).Length > 0) Then
                ssdiPnl = CType(g_pnlMain.Controls.Find(GlobalVariables.ssdiPnlName1, True)(0), Panel)
                exists = True
            End If

            If Not exists Then
                If (g_pnlMain.Controls.Find(GlobalVariables.ssdiPnlName2, True).Length > 0) Then
                    ssdiPnl = CType(g_pnlMain.Controls.Find(GlobalVariables.ssdiPnlName2, True)(0), Panel)
                    exists = True
                End If
            End If

            Return exists
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.GetSSDIPanelName ", True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Handler for the TNM/AJCC search. It follows TNM9_FindSchema step for step with AlgorithmType
    ''' "tnm", except that schema errors 12 and 13 stop with a specific message and focus on the
    ''' failing discriminator instead of opening the picker.
    ''' </summary>
    Public Sub TNM9_FindAJCC(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim focusTNM9Field As Integer = 0
        Dim dxyear As String
        Dim tnm9SchemaObj As New TNM9_SchemaAJCC
        Dim pnlFocus As New Panel
        Dim pnlSSDI As New Panel
        Dim pnlMsgHandle As New Panel
        Dim schma As Schema
        Dim secondaryMessage As String
        Dim tnm As Integer
        Dim ssdiItem As DataItem
        Try
            pnlFocus = sender.parent
            pnlMsgHandle = g_pnlMain
            dxyear = GetFieldValue(GlobalVariables.naaccrItem_DxDate)
            If dxyear.Trim.Length >= 4 Then
                dxyear = dxyear.Substring(0, 4)
            Else
                MessageBox.Show("Date of diagnosis is not specified", "Finding Schema", MessageBoxButtons.OK)
                Abstract.SetFocusCtl(GlobalVariables.naaccrItem_DxDate)
                Exit Sub
            End If

            tnm9SchemaObj.AlgorithmType = "tnm"
            tnm9SchemaObj.DxYear = dxyear
            tnm9SchemaObj.Sex = GetFieldValue(GlobalVariables.naaccrItem_Sex)
            tnm9SchemaObj.DxAge = GetFieldValue(GlobalVariables.naaccrItem_Age)
            tnm9SchemaObj.Behavior = GetFieldValue(GlobalVariables.naaccrItem_Behavior)
            tnm9SchemaObj.PrimarySite = GetFieldValue(GlobalVariables.naaccrItem_PriSite)
            tnm9SchemaObj.Histology = GetFieldValue(GlobalVariables.naaccrItem_Histo)
            tnm9SchemaObj.SchemaDiscriminator1 = GetFieldValue(GlobalVariables.naaccrItem_SDisc1)
            tnm9SchemaObj.SchemaDiscriminator2 = GetFieldValue(GlobalVariables.naaccrItem_SDisc2)


            If (Abstract.enable2018StagingLibrary) Then
                If (IsSSDIPanelExists(pnlSSDI)) Then
                    ClearSSDIPanel(pnlSSDI)
                Else
                    MessageBox.Show(pnlSSDI.Name & " section doesn't exists in Abstract Display")
                    Exit Sub
                End If
            End If

            If (dxyear >= 2018) Then
                If TNM9_IsReadyForBasicSchema(pnlMsgHandle, "FindEODSchema", tnm9SchemaObj, focusTNM9Field) Then
                    PopulateSchemaIDAJCCID(pnlMsgHandle, tnm9SchemaObj)
                    'code for populating SSDI fields 
                    If (tnm9SchemaObj.SchemaError = 0) Then
                        CreateSSDIFields(pnlSSDI, tnm9SchemaObj)
                        PopulateSchemaIDAJCCID(pnlMsgHandle, tnm9SchemaObj) 'This will populate the derived SSDIs also
                    Else
                        If (tnm9SchemaObj.SchemaError <> 0) Then
                            ' get schema discriminator
                            If tnm9SchemaObj.IsDiscriminatorRequired = True Then
                                schma = tnm9SchemaObj.SchemaDiscriminator
                                ' Inside the discriminator-required branch, error 12 sends the
                                ' user to discriminator 1 and error 13 to discriminator 2, and the
                                ' method returns. Other codes fall through to the picker below.
                                If (tnm9SchemaObj.SchemaError = 12 OrElse tnm9SchemaObj.SchemaError = 13) Then
                                    secondaryMessage = ""
                                    If tnm9SchemaObj.SchemaError = 12 Then
                                        secondaryMessage = "Invalid Schema Discriminator 1"
                                        tnm = GlobalVariables.naaccrItem_SDisc1
                                    ElseIf tnm9SchemaObj.SchemaError = 13 Then
                                        secondaryMessage = "Invalid Schema Discriminator 2"
                                        tnm = GlobalVariables.naaccrItem_SDisc2
                                    End If
                                    MessageBox.Show(secondaryMessage, "Schema Discriminator", MessageBoxButtons.OK)
                                    Abstract.SetFocusCtl(tnm)
                                    Exit Sub
                                End If

                                ' Same focus rule as in TNM9_FindSchema: among empty
                                ' discriminators, the one checked last (discriminator 2) is
                                ' recorded.
                                If Not schma Is Nothing Then
                                    For Each ssdiItem In schma.SSDIs
                                        If ssdiItem = GlobalVariables.naaccrItem_SDisc1 AndAlso tnm9SchemaObj.SchemaDiscriminator1.Trim.Length = 0 Then
                                            focusTNM9Field = GlobalVariables.naaccrItem_SDisc1
                                        End If
                                        If ssdiItem = GlobalVariables.naaccrItem_SDisc2 AndAlso tnm9SchemaObj.SchemaDiscriminator2.Trim.Length = 0 Then
                                            focusTNM9Field = GlobalVariables.naaccrItem_SDisc2
                                        End If
                                    Next
                                End If
                                MessageBox.Show("Discriminator is required to find schema" & vbNewLine & "Please select a discriminator from the lookup that follows.", "Discriminator", MessageBoxButtons.OK)
                                ShowDistriminatorLookup(tnm9SchemaObj)
                            Else
                                MessageBox.Show(GetErrorMessage(tnm9SchemaObj.SchemaError, focusTNM9Field), "TNM 8", MessageBoxButtons.OK)
                                Abstract.SetFocusCtl(focusTNM9Field)
                                Exit Sub
                            End If
                            'create SDI fields
                            CreateSSDIFields(pnlSSDI, tnm9SchemaObj)
                            PopulateSchemaIDAJCCID(pnlMsgHandle, tnm9SchemaObj) 'This will populate the derived SSDIs also

                        End If
                    End If
                End If
            Else
                MessageBox.Show("Not Applicable, Date of diagnosis not equal to 2018 or later.", "Finding Schema ID", MessageBoxButtons.OK)
            End If

            Abstract.SetFocusCtl(GlobalVariables.naaccrItem_SchemaID)
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.TNM9_FindSchemaAJCC ", True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Checks that every item listed in dtSSDI holds a value on the form. Each blank item sets the
    ''' result to False and adds a line under a fixed heading. The heading and any lines are
    ''' returned through missingValue.
    ''' </summary>
    Public Function CheckRequiredValueSSDI(pnl As Panel, dtSSDI As DataTable, ByRef missingValue As String) As Boolean
        Dim result As Boolean = True
        Dim fieldNumber As String = ""
        Dim fieldDesc As String = ""
        Dim fieldValue As String = ""
        Dim missingValues As New StringBuilder
        Dim dtSSDIFields As New DataTable()
        Dim rows As DataRow()

        Try
            missingValues.AppendLine("Value needed for the following items")
            For Each dr As DataRow In dtSSDI.Rows
                ' The value comes from GetFieldValue, so combo boxes report their selected code
                ' and anything after a hyphen is dropped before the blank test.
                fieldValue = GetFieldValue(dr.Item("NAACCR_Item_No"))
                fieldNumber = dr.Item("NAACCR_Item_No")

                If fieldValue.Trim.Length = 0 Then
                    result = False
                    rows = dtSSDIFields.Select("NAACCR_Item_no=" & fieldNumber)
                    If rows.Count > 0 Then
                        fieldDesc = fieldNumber & " " & rows(0)("Description").ToString
                    End If
                    missingValues.AppendLine(fieldDesc)
                End If

            Next
            ' missingValue always starts with the heading line, even when nothing is missing, so
            ' callers should decide from the return value and not from this text.
            missingValue = missingValues.ToString()
            Return result

        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.CheckRequiredValueSSDI ", True)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Shows a message box with the text for a schema or staging error code. Codes not listed,
    ''' including 0, 10 and 11, show an empty message.
    ''' </summary>
    Public Sub TNM9_GetErrorMessage(ByVal errorCode As ErrorCode)
        Dim errMsg As String = ""
        Try
            Select Case errorCode

                Case 4
                    errMsg = "Invalid algorithm was used"
                Case 9
                    errMsg = "Invalid behav was used."
                Case 8
                    errMsg = "Invalid histology was used."
                Case 5
                    errMsg = "Invalid schema index."
                Case 12
                    errMsg = "Invalid schema discriminator 1 ."
                Case 13
                    errMsg = "Invalid schema discriminator 2."
                Case 6
                    errMsg = "Invalid schema id"
                Case 14
                    errMsg = "Invalid schema index."
                Case 7
                    errMsg = "Invalid site"
                Case 15
                    errMsg = "Invalid table index."
                Case 16
                    errMsg = "Schema not applicable for this case."
                Case 25
                    errMsg = "Stage group IS error"
                Case 23
                    errMsg = "Stage group is not defined."
                Case 26
                    errMsg = "Stage group is not found."
                Case 24
                    errMsg = "Stage group is not reportable"
                Case 27
                    errMsg = "Staging element is missing."
                Case 2
                    errMsg = "System error"
                Case 1
                    errMsg = "System error initializing"
                Case 3
                    errMsg = "System exception"
                Case 22
                    errMsg = "Table not found."

            End Select
            ' The error icon and the "Getting picklist" caption are used for every code, including
            ' ones that produce no text.
            MessageBox.Show(errMsg, "Getting picklist", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.TNM9_GetErrorMesssage ", True)
            Throw ex
        End Try
    End Sub

    'To check if the item exist in the exclusion list
    Private Function IsExistsInExclusionList(ByVal value As Integer) As Boolean
        ' True when GlobalVariables.FieldListToExclude has a row whose NAACCRItemNumber equals the
        ' item. Both SSDI builders skip such items.
        Try
            If GlobalVariables.FieldListToExclude.Select("NAACCRItemNumber = " & value).Length > 0 Then Return True
            Return False
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.ExistsInExclusionList ", True)
            Throw ex
        End Try
    End Function

    'To check whether Naaccr item is part of comma separated string
    Private Function ExistsInList(list As String, value As String) As Boolean
        ' Splits a comma-separated list and compares each trimmed part with value; value itself is
        ' not trimmed. For example "10, 20" holds "20", but not " 20".
        Try
            Dim items As String() = list.Split({","c})
            For i As Integer = 0 To items.Length - 1
                If items(i).Trim = value Then Return True
            Next

            Return False
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.ExistsInList ", True)
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Create SSDI fields to be mapped into an abstract
    ''' </summary>
    ''' <param name="schemaAJCCObj"></param>
    ''' <remarks></remarks>
    Public Sub CreateSSDIFields(pnlSSDI As Panel, ByRef schemaAJCCObj As TNM9_SchemaAJCC)
        ' Rebuilds the SSDI rows inside pnlSSDI for the schema in schemaAJCCObj. Each item gets a
        ' label, an optional lookup button and a text box that marks the abstract dirty when
        ' changed. Diagnosis years before 2018 and a missing item list leave the panel untouched.
        Dim ssdiPnl As Control = New Control
        Dim tooltipimage As Bitmap
        Dim recordcounter As Integer
        Dim ssdiList As List(Of DataItem)
        Dim ssdiTable As DataTable = New DataTable("ssdi")
        Dim naaccrItemPromptValue As String = ""
        Dim naaccrItemDesc As String = ""
        Dim yPos As Integer = 10
        Dim xPos As Integer = 5

        Dim ssdiDataElementFont As New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point)
        Dim pnlMain As New Panel
        Dim ctlCtl As Object = Nothing


        Try
            pnlMain = g_pnlMain
            ' CDbl on a blank or non-numeric DxYear throws and is logged and rethrown, so callers
            ' must fill DxYear before calling.
            If (CDbl(schemaAJCCObj.DxYear) < 2018) Then
                Exit Sub
            End If
            If pnlSSDI Is Nothing Then
                MessageBox.Show(pnlSSDI.Name & " section doesn't exists in Abstract Display")
                Exit Sub
            End If

            ' The bitmap is loaded before the item list is checked, so a missing image file stops
            ' the build even for a schema with no SSDI items.
            tooltipimage = New Bitmap(Path.Combine(Application.StartupPath, "Resources", "magnifier.png"))
            'construct datatable
            ssdiTable.Columns.Add("NAACCR_Item_No")
            ssdiTable.Columns.Add("Label")
            ssdiTable.Columns.Add("length")
            'get ssdi fields from schemaAJCCObj
            ssdiList = schemaAJCCObj.SSDIField
            If ssdiList Is Nothing Then Exit Sub
            If (pnlSSDI IsNot Nothing) Then
                ctlCtl = pnlSSDI
            Else
                ctlCtl = pnlMain
            End If
            ' ctlCtl is typed Object, so these member calls are late-bound. Clearing first removes
            ' the previous schema's rows.
            ctlCtl.Controls.Clear()

            pnlMain.Anchor = AnchorStyles.Bottom Or AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

            ' The panel keeps its own name; the width follows the main panel and it anchors left,
            ' top and right.
            With ctlCtl
                .Name = pnlSSDI.Name
                .Width = pnlMain.Width
                .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            End With

            Dim header1 As New Label

            header1.Top = yPos
            header1.Left = xPos
            header1.Height = 25
            header1.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            header1.Width = pnlMain.Width
            header1.Text = " - " & pnlSSDI.Name
            header1.Font = ssdiDataElementFont
            header1.ForeColor = Color.White
            header1.BackColor = Color.MidnightBlue
            header1.AutoSize = False
            header1.BorderStyle = BorderStyle.None
            header1.TabStop = False
            AddHandler header1.Click, AddressOf SectionHeader_Click
            ctlCtl.Controls.Add(header1)
            yPos = yPos + header1.Height + 10
            ' Height and Tag are set before exclusions are applied, from the full item count times
            ' 25 plus 40. For example, six items give 190 pixels even if two of them are skipped
            ' below.
            ctlCtl.Height = ssdiList.Count * 25 + 40 'initial height of the panel plus first row.
            ctlCtl.Tag = ssdiList.Count * 25 + 40

            For Each field As Integer In ssdiList
                Dim naaccrItemElement As New Label
                Dim naaccrItemLabel As String = ""
                Dim naaccrItemColumnStart As Integer = 0
                Dim naaccrItemColumnLength As Integer = 0

                If IsExistsInExclusionList(field) Then Continue For

                'construct SSDIs field to make an integration with the backend
                recordcounter = recordcounter + 1

                ' The row is added before GetNAACCRItemProperty runs, so it stores an empty label
                ' and a length of 0.
                ssdiTable.Rows.Add(field, naaccrItemLabel, naaccrItemColumnLength)

                GetNAACCRItemProperty(field, naaccrItemLabel, naaccrItemColumnStart, naaccrItemColumnLength, naaccrItemPromptValue, naaccrItemDesc)

                naaccrItemElement.Text = naaccrItemLabel
                naaccrItemElement.Top = yPos
                naaccrItemElement.Left = 10
                naaccrItemElement.Width = 220


                Dim btnSSDI As New Button
                With btnSSDI

                    .Name = "btn" & field.ToString
                    .Tag = field.ToString
                    ' Only staging-lookup items get a click handler. Other buttons still show the
                    ' magnifier image but do nothing when clicked.
                    If naaccrItemPromptValue.Trim.IndexOf("107|Stage2018Lookup") >= 0 Then
                        AddHandler btnSSDI.Click, AddressOf ShowValueLookup_Click
                    End If
                    .Image = tooltipimage
                    .Width = 24
                    .Font = New System.Drawing.Font("Arial", 10.0!, Drawing.FontStyle.Regular)
                    .Top = yPos
                    .Left = naaccrItemElement.Left + naaccrItemElement.Width + 5
                    .Anchor = AnchorStyles.Left Or AnchorStyles.Top
                End With

                Dim txt As New TextBox
                txt.Width = pnlMain.Width - 350
                txt.Name = field.ToString
                txt.Tag = field.ToString
                txt.Top = yPos
                txt.Left = btnSSDI.Left + btnSSDI.Width + 5
                txt.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right

                ' Unlike TNM9_CreateSSDIFields, these boxes only hook SetDirtyFlag and set no
                ' MaxLength, so the Abstract focus, key, mouse and help handlers do not fire for
                ' them.
                AddHandler txt.TextChanged, AddressOf SetDirtyFlag

                ctlCtl.Controls.Add(naaccrItemElement)
                ctlCtl.Controls.Add(txt)
                ctlCtl.Controls.Add(btnSSDI)

                yPos = yPos + 25
                'reset
                field = -1
                naaccrItemLabel = ""
                naaccrItemColumnLength = -1
                naaccrItemPromptValue = ""

            Next

            ' Restacks the sections after the resize above so the panels below start under the new
            ' height.
            RepositionControls(pnlSSDI)

        Catch ex As Exception
            MessageBox.Show("Problem occurred in LoadSSDIs", ex.Message)
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.TNM9_CreateSSDIFields ", True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Marks the abstract as changed when a generated SSDI box changes. The read-only test runs
    ''' second, so in read-only mode the flag always ends up False.
    ''' </summary>
    Private Sub SetDirtyFlag(sender As Object, e As EventArgs)
        If g_InitAbstract = False Then
            g_isabstractdirty = True
        End If
        If IsReadOnlyMode = True Then
            g_isabstractdirty = False
        End If
    End Sub

    ''' <summary>
    ''' Get the field value associated with NAACCR item
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFieldValue(ByVal fieldNAACCRNumber As Integer) As String
        ' Returns the code stored in a field's control, found as "txt" + number, "cbo" + number or
        ' the bare number anywhere in g_pnlMain. A missing control, a button or an unselected
        ' RPCombobox gives "". Any value containing a hyphen is cut to the trimmed text before the
        ' first hyphen.
        Dim ctl As Control = Nothing
        Dim myvalue As String = String.Empty
        Try
            ' construct txt for textbox
            If g_pnlMain.Controls.Find("txt" & fieldNAACCRNumber, True).Length > 0 Then
                ctl = g_pnlMain.Controls.Find("txt" & fieldNAACCRNumber, True)(0)
                ' construct cbo for combobox
            ElseIf g_pnlMain.Controls.Find("cbo" & fieldNAACCRNumber, True).Length > 0 Then
                ctl = g_pnlMain.Controls.Find("cbo" & fieldNAACCRNumber, True)(0)
            ElseIf g_pnlMain.Controls.Find(fieldNAACCRNumber, True).Length > 0 Then
                ctl = g_pnlMain.Controls.Find(fieldNAACCRNumber, True)(0)
            End If


            If ctl IsNot Nothing Then
                If (ctl.GetType.FullName = GetType(TextBox).FullName) Then
                    myvalue = ctl.Text
                End If

                ' A ComboBox with a selection returns SelectedValue, which depends on its
                ' ValueMember. Without a selection it returns the typed text.
                If (ctl.GetType.FullName = GetType(ComboBox).FullName) Then
                    If CType(ctl, ComboBox).SelectedIndex >= 0 Then
                        myvalue = CType(ctl, ComboBox).SelectedValue
                    Else
                        myvalue = ctl.Text
                    End If
                End If
                ' Matches any type whose full name contains "RPCombobox" and returns the selected
                ' item's Value. With no selection, myvalue stays "".
                If ctl.GetType.FullName.Contains("RPCombobox") Then
                    If Not ctl Is Nothing Then
                        Dim rpCbo As New RPCombobox.RPCombobox
                        rpCbo = CType(ctl, RPCombobox.RPCombobox)
                        If (rpCbo.SelectedItem IsNot Nothing) Then
                            myvalue = (rpCbo.SelectedItem).Value.ToString
                        End If
                    End If
                End If
                If (ctl.GetType.FullName = GetType(MaskedTextBox).FullName) Then
                    myvalue = CType(ctl, MaskedTextBox).Text
                End If
                If (ctl.GetType.FullName = GetType(Button).FullName) Then

                    myvalue = ""

                End If


            End If

            'Truncate code value for selected combobox (nConvCSSchema2)
            If myvalue.Trim <> "" AndAlso myvalue.IndexOf("-") > -1 Then
                ' The hyphen index is turned into a string and converted back to Integer for
                ' Substring. For example "2 - Female" becomes "2". A date such as "2019-01-05"
                ' would also be cut, to "2019".
                myvalue = myvalue.Substring(0, myvalue.IndexOf("-").ToString()).Trim()
            End If

            Return myvalue
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.GetFieldValue ", True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Set the field value associated with NAACCR item
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Sub SetFieldValue(ByVal pnl As Panel, ByVal fieldNAACCRNumber As Integer, ByVal value As String)
        ' Writes a value into a field's control. The search runs from the given TabPage, or from
        ' the grandparent of the given panel, using the same "txt", "cbo", bare-number order as
        ' GetFieldValue.
        Dim ctl As Control = Nothing
        Dim pnlCtl As New TabPage
        Try
            ' A panel that is not a TabPage must have a TabPage two levels up; otherwise the
            ' assignment or the Find below throws, and the exception is logged and rethrown.
            If pnl.GetType Is GetType(TabPage) Then
                pnlCtl = pnl
            Else
                pnlCtl = pnl.Parent.Parent
            End If
            ' construct txt for textbox
            If pnlCtl.Controls.Find("txt" & fieldNAACCRNumber, True).Length > 0 Then
                ctl = pnlCtl.Controls.Find("txt" & fieldNAACCRNumber, True)(0)
                ' construct cbo for combobox
            ElseIf pnlCtl.Controls.Find("cbo" & fieldNAACCRNumber, True).Length > 0 Then
                ctl = pnlCtl.Controls.Find("cbo" & fieldNAACCRNumber, True)(0)
            ElseIf pnlCtl.Controls.Find(fieldNAACCRNumber, True).Length > 0 Then
                ctl = pnlCtl.Controls.Find(fieldNAACCRNumber, True)(0)
            End If

            If ctl IsNot Nothing Then
                If (ctl.GetType.FullName = GetType(TextBox).FullName) Then
                    ctl.Text = value
                End If

                ' A ComboBox with a selection has its SelectedValue set, which picks the item with
                ' that value. Without a selection its text is set instead.
                If (ctl.GetType.FullName = GetType(ComboBox).FullName) Then
                    If CType(ctl, ComboBox).SelectedIndex >= 0 Then
                        CType(ctl, ComboBox).SelectedValue = value
                    Else
                        ctl.Text = value
                    End If
                End If
                ' This test needs the full type name to be exactly "RPCombobox.RPCombobox"; it is
                ' not a Contains test as in GetFieldValue.
                If (ctl.GetType.FullName = "RPCombobox.RPCombobox") Then
                    Dim rpCbo As New ComboBox
                    rpCbo = ctl
                    If rpCbo.SelectedIndex = -1 Then
                        rpCbo.SelectedText = value
                    Else
                        If rpCbo.SelectedItem.Value.ToString().Length > 0 Then
                            rpCbo.SelectedItem.Value = value
                        End If
                    End If
                End If
                If (ctl.GetType.FullName = GetType(MaskedTextBox).FullName) Then
                    CType(ctl, MaskedTextBox).Text = value
                End If
            End If
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.SetFieldValue ", True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Goes through rows whose PromptingValue starts with "107|Stage2018Lookup" and looks for a
    ''' control named by each row's item number. Any control found with blank text makes the result
    ''' False.
    ''' </summary>
    Public Function TNM9_IsFieldsValueEntered() As Boolean
        Dim txtCtl As New DataTable()
        Dim result As Boolean = True
        Dim ctlCtl As New Panel
        Dim dtLookupTable As New DataTable
        Try
            Dim valueRows As DataRow() = dtLookupTable.Select("PromptingValue like '107|Stage2018Lookup%'")


            ' When a row's control is not found, it is not counted as blank, so the result stays
            ' True for it.
            For Each row As DataRow In valueRows
                Dim itemName As String = row("FieldName").ToString()
                Dim itemNumber As String = Integer.Parse(row("NAACCR_Item_No").ToString())
                Dim itemPrompt As String = row("PromptingValue").ToString()  ' for example, "115|Mets at Dx-Bone", "001"  is value required, "001" is item length

                If ctlCtl.Controls.Find(itemNumber, True).Length > 0 Then
                    If ctlCtl.Controls.Find(itemNumber, True)(0).Text.Trim.Length = 0 Then
                        result = False
                    End If
                End If
            Next
            Return result
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.TNM9_IsFieldsValueEntered ", True)
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Get default value for a certain abstract item based on schema ID
    ''' </summary>
    ''' <param name="itemNumber"></param>
    ''' <param name="schemaid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDefaultVal(ByVal itemNumber As Integer, ByVal schemaid As String) As String
        ' Returns the default value that the eod staging schema defines for one item. The schema
        ' ID is turned into an index for Abstract.TNMEdition, the schema is loaded, and the item's
        ' table is read. It returns "" when no schema is found.
        Dim stageObj As New TNM9_Stage
        Dim defaultVal As String = ""
        Dim schemaIndex As Integer
        Dim schemaError As ErrorCode
        Dim stagingSchema As Schema
        Try
            ' schemaError is filled ByRef by the interop call but is not checked, so the index is
            ' used whatever the error says.
            schemaIndex = TNM9_Staging.TNM9_Interop.TNM_GetSchemaIndexBySchemaID("eod", Abstract.TNMEdition, schemaid, schemaError)
            stagingSchema = stageObj.GetSchema("eod", Abstract.TNMEdition, schemaIndex)
            If Not stagingSchema Is Nothing Then
                ' GetTableByDataItem looks up the table for this item in the loaded schema. If it
                ' returns Nothing, reading DefaultValue throws and the exception is logged and
                ' rethrown.
                defaultVal = stagingSchema.GetTableByDataItem(itemNumber).DefaultValue
            End If
            Return defaultVal
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.GetDefaultVal ", True)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Get NAACCR item details
    ''' </summary>
    ''' <param name="ItemNo"></param>
    ''' <param name="Label"></param>
    ''' <param name="columnStart"></param>
    ''' <param name="length"></param>
    ''' <remarks></remarks>
    Public Sub GetNAACCRItemProperty(ByVal ItemNo As Integer, ByRef Label As String, ByRef columnStart As Integer,
                                     ByRef length As Integer, ByRef promptingValue As String, ByRef prompting As String)
        ' Reads one item's description, length, prompt value, prompting and start column from the
        ' first dtControlTable row whose FieldNumber matches. When there is no row, it warns the
        ' user, logs the problem, and sets Label to "" and length to 0; the other ByRef values
        ' keep whatever the caller passed in.
        Try
            Dim drs As DataRow() = dtControlTable.Select("FieldNumber='" & ItemNo.ToString() & "'")
            If (drs.Count > 0) Then
                Label = drs(0)("FieldDescription").ToString()
                ' Integer.Parse and CInt need numeric FieldLength and FieldStart values. A blank
                ' or non-numeric value throws and is logged and rethrown.
                length = Integer.Parse(drs(0)("FieldLength").ToString())
                promptingValue = drs(0)("promptingValue").ToString()
                prompting = drs(0)("FieldPrompting").ToString()
                columnStart = CInt(drs(0)("FieldStart").ToString())
            Else
                ' The message box appears for every unknown item, so building a panel with several
                ' unknown items shows one message per item.
                MessageBox.Show("NAACCR Item " & ItemNo.ToString() & " is not active or not found in control table", "NAACCR Item Info " & ItemNo, MessageBoxButtons.OK)
                Log.Write("AbstractPlus\GlobalVariables.GetNAACCRItemProperty", "NAACCR Item " & ItemNo.ToString() & " is not active or not found in control table", True)
                Label = ""
                length = 0
            End If
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.GetNAACCRItemProperty ", True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Handler for the clinical stage calculation. It only accepts diagnosis years 2016 and 2017,
    ''' clears control "3650", lists missing inputs and lets the user go back or continue. It then
    ''' calls CallTNMStaging for "clinical".
    ''' </summary>
    Public Sub CalculateCliTNMStaging(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tnmFieldMissing As String = String.Empty
        Dim allowCalculation As Boolean
        Dim focusField As Integer = 0
        Dim val As Boolean
        Dim SkipRequiredField As Boolean
        Dim pnl As New Panel
        Dim tbPage As New TabPage
        Dim dxyear As String
        Dim int_DxYear As Integer = 0
        Try
            ' Find staging panel
            pnl = sender.parent.parent

            If pnl.Controls.Find("390", True).Length > 0 Then
                dxyear = pnl.Controls.Find("390", True)(0).Text
                If dxyear.Trim.Length >= 4 Then
                    int_DxYear = CInt(dxyear.Substring(0, 4))
                End If
                ' With a date control present, years of 2018 or later and years before 2016 both
                ' stop here. A date shorter than four characters leaves the year at 0 and is
                ' refused as "Not applicable for Dx Year 0". Without a "390" control the year
                ' check is skipped.
                If int_DxYear >= 2018 Then
                    MessageBox.Show("Not applicable for Dx Year " & int_DxYear)
                    Exit Sub
                End If
                If int_DxYear < 2016 Then
                    MessageBox.Show("Not applicable for Dx Year " & int_DxYear)
                    Exit Sub
                End If
            End If

            ' Clear existing applied criteria
            If pnl.Controls.Find("3650", True).Length > 0 Then
                ' The old result in "3650" is blanked before the new calculation.
                pnl.Controls.Find("3650", True)(0).Text = ""
            End If

            If (allowCalculation AndAlso focusField > 0) Then
                If val = True Then
                    MessageBox.Show("Value for Key data item(s) are missing." & vbNewLine & "Please enter value for the following field(s)" & vbNewLine & vbNewLine & tnmFieldMissing.ToString.Trim(), "Missing required staging element(s)", MessageBoxButtons.OK)
                    Abstract.SetFocusCtl(focusField)
                    Exit Sub
                End If
            End If
            ' Returns True when any required input is blank. tnmFieldMissing then holds the full
            ' question text and focusField the first blank field.
            allowCalculation = IsSchemaDescriptorValueMissing(pnl, "Clinical", tnmFieldMissing, focusField)
            If allowCalculation = True Then
                Dim res As DialogResult = MessageBox.Show(tnmFieldMissing, "TNM Fields", MessageBoxButtons.YesNo)
                ' Yes sends the user to the first blank field and stops. No goes ahead with
                ' SkipRequiredField set to True.
                If (res = DialogResult.Yes) Then
                    Abstract.SetFocusCtl(focusField)
                    Exit Sub
                Else
                    focusField = 0
                    SkipRequiredField = True
                End If
            End If
            CallTNMStaging("clinical", SkipRequiredField)

        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.CalculateCliTNMStaging ", True)
            Throw ex
        End Try

    End Sub

    Private Sub CallTNMStaging(TNMType As String, SkipRequiredField As Boolean)
        Dim tnmFinalStageResponse As String = String.Empty
        Dim tnmCodeSource As New StringBuilder
    End Sub

    ''' <summary>
    ''' Builds a "stage may fail" question listing blank inputs and returns True when there is at
    ''' least one. It always checks date, primary site and histology, then whichever of sex, age,
    ''' grade, behavior, the clinical or pathological T/N/M/stage items, and site-specific factors 1
    ''' to 25 the staging object lists as required. focusField ends on the first blank item found.
    ''' </summary>
    Public Function IsSchemaDescriptorValueMissing(pnl As Panel, TNMType As String, ByRef MissingFieldMsg As String, ByRef focusField As Integer) As Boolean
        Dim schemaIndex As Integer
        ' focusField is reset here, so any value passed in by the caller is discarded.
        focusField = 0
        Dim tnmFieldMissing As String
        Dim p As New StringBuilder()
        Dim stageGroupList As Object = New Object()
        Dim tblNaaccr As New DataTable()

        Try

            tblNaaccr.Columns.Add("NAACCRItemNumber")
            tblNaaccr.Columns.Add("DataElementName")

            ' The date, site and histology checks run before the required-item list is read, so
            ' these three always head the list.
            tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_DxDate)
            If (tnmFieldMissing.Trim.Length = 0) Then
                p.Append(vbNewLine & "Date of Diagnosis")
                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_DxDate
            End If
            tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_PriSite)
            If (tnmFieldMissing.Trim.Length = 0) Then
                p.Append(vbNewLine & "Primary Site")
                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_PriSite
            End If
            tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_Histo)
            If (tnmFieldMissing.Trim.Length = 0) Then
                p.Append(vbNewLine & "Histologic Type ICD-0-3")
                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_Histo
            End If
            stageGroupList = TNM7_StageObject.GetRequiredDataItems(schemaIndex)
            For Each item As TNM_Staging.TableInfo In stageGroupList
                ' The clinical and pathological descriptor items are left out of tblNaaccr. Their
                ' Case branches further down therefore never match.
                If item.naaccrItemNumber <> GlobalVariables.naaccrItem_cliDesc AndAlso item.naaccrItemNumber <> GlobalVariables.naaccrItem_pstDesc Then

                    tblNaaccr.Rows.Add(item.naaccrItemNumber, item.dataElement)
                End If

            Next

            For Each field As DataRow In tblNaaccr.Rows

                ' Each required item number is parsed back to Integer. A non-numeric entry in the
                ' list throws and is logged and rethrown.
                Select Case Integer.Parse(field("NAACCRItemNumber").ToString())
                    Case GlobalVariables.naaccrItem_Sex
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_Sex)
                        If (tnmFieldMissing.Trim.Length = 0) Then
                            p.Append(vbNewLine & "Sex")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_Sex
                        End If
                    Case GlobalVariables.naaccrItem_Age
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_Age)
                        If (tnmFieldMissing.Trim.Length = 0) Then
                            p.Append(vbNewLine & "Age")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_Age
                        End If

                    Case GlobalVariables.naaccrItem_GradeAnaplasia
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_GradeAnaplasia)
                        If (tnmFieldMissing.Trim.Length = 0) Then
                            p.Append(vbNewLine & "Grade")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_GradeAnaplasia
                        End If

                    Case GlobalVariables.naaccrItem_Behavior
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_Behavior)
                        If (tnmFieldMissing.Trim.Length = 0) Then
                            p.Append(vbNewLine & "Behavior Code ICD-O-3")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_Behavior
                        End If

                End Select

            Next

            ' TNMType is compared in lower case, so "Clinical" from CalculateCliTNMStaging and
            ' "pathological" from CalculatePathTNMStaging both select their set of T, N, M and
            ' stage checks.
            If TNMType.ToLower() = "clinical" Then
                For Each field As DataRow In tblNaaccr.Rows

                    Select Case Integer.Parse(field("NAACCRItemNumber").ToString())
                        Case GlobalVariables.naaccrItem_cliT
                            tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_cliT)
                            If (tnmFieldMissing.Trim.Length = 0) Then
                                p.Append(vbNewLine & "TNM Clinical  T")
                                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_cliT
                            End If
                        Case GlobalVariables.naaccrItem_cliN
                            tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_cliN)
                            If (tnmFieldMissing.Trim.Length = 0) Then
                                p.Append(vbNewLine & "TNM Clinical  N")
                                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_cliN
                            End If
                        Case GlobalVariables.naaccrItem_cliM
                            tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_cliM)
                            If (tnmFieldMissing.Trim.Length = 0) Then
                                p.Append(vbNewLine & "TNM Clinical  M")
                                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_cliM
                            End If


                        Case GlobalVariables.naaccrItem_cliStage
                            tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_cliStage)
                            If (tnmFieldMissing.Trim.Length = 0) Then
                                p.Append(vbNewLine & "TNM Clinical  Stage Group")
                                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_cliStage
                            End If
                        Case GlobalVariables.naaccrItem_cliDesc
                            tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_cliDesc)
                            If (tnmFieldMissing.Trim.Length = 0) Then
                                p.Append(vbNewLine & "TNM Clin Descriptor")
                                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_cliDesc
                            End If

                    End Select
                Next
            End If
            If TNMType.ToLower() = "pathological" Then
                For Each field As DataRow In tblNaaccr.Rows

                    Select Case Integer.Parse(field("NAACCRItemNumber").ToString())
                        Case GlobalVariables.naaccrItem_pstT
                            tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_pstT)
                            If (tnmFieldMissing.Trim.Length = 0) Then
                                p.Append(vbNewLine & "TNM Pathological T")
                                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_pstT
                            End If
                        Case GlobalVariables.naaccrItem_pstN
                            tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_pstN)
                            If (tnmFieldMissing.Trim.Length = 0) Then
                                p.Append(vbNewLine & "TNM Pathological N")
                                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_pstN
                            End If
                        Case GlobalVariables.naaccrItem_pstM
                            tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_pstM)
                            If (tnmFieldMissing.Trim.Length = 0) Then
                                p.Append(vbNewLine & "TNM Pathological M")
                                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_pstM
                            End If


                        Case GlobalVariables.naaccrItem_pstStage
                            tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_pstStage)
                            If (tnmFieldMissing.Trim.Length = 0) Then
                                p.Append(vbNewLine & "TNM Path Stage Group")
                                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_pstStage
                            End If
                        Case GlobalVariables.naaccrItem_pstDesc
                            tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_pstDesc)
                            If (tnmFieldMissing.Trim.Length = 0) Then
                                p.Append(vbNewLine & "TNM Path Descriptor")
                                If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_pstDesc
                            End If

                    End Select
                Next
            End If
            For Each field As DataRow In tblNaaccr.Rows

                Select Case Integer.Parse(field("NAACCRItemNumber").ToString())
                    Case GlobalVariables.naaccrItem_SSFactor1
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor1)
                        ' A site-specific factor counts as missing when it is blank or equals
                        ' "988" after trimming.
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 1")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor1
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor2
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor2)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 2")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor2
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor3
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor3)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 3")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor3
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor4
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor4)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 4")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor4
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor5
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor5)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 5")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor5
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor6
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor6)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 6")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor6
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor7
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor7)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 7")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor7
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor8
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor8)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 8")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor8
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor9
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor9)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 9")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor9
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor10
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor10)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 10")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor10
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor11
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor11)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 11")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor11
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor12
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor12)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 12")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor12
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor13
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor13)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 13")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor13
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor14
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor14)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 14")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor14
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor15
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor15)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 15")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor15
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor16
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor16)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 16")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor16
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor17
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor17)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 17")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor17
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor18
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor18)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 18")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor18
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor19
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor19)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 19")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor19
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor20
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor20)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 20")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor20
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor21
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor21)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 21")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor21
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor22
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor22)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 22")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor22
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor23
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor23)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 23")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor23
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor24
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor24)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 24")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor24
                        End If
                    Case GlobalVariables.naaccrItem_SSFactor25
                        tnmFieldMissing = GetFieldValue(GlobalVariables.naaccrItem_SSFactor25)
                        If (tnmFieldMissing.Trim.Length = 0 Or tnmFieldMissing.Trim = "988") Then
                            p.Append(vbNewLine & "Site Specific Factor 25")
                            If (focusField = 0) Then focusField = GlobalVariables.naaccrItem_SSFactor25
                        End If


                End Select
            Next
            ' The message text is built even when nothing is missing. Callers only show it when
            ' the function returns True.
            MissingFieldMsg = "Calculation of stage group may fail because the following field(s) are blank" & vbNewLine & p.ToString() & vbNewLine + vbNewLine + "Do you want to complete the field(s)?"
            ' True means at least one line was added to p, which is the case exactly when some
            ' field was found blank.
            If p.ToString().Trim.Length > 0 Then Return True
            Return False
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.IsSchemaDescriptorValueMissing ", True)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Handler for the pathological stage calculation. It clears control "3655" in the sender's
    ''' parent panel, lists missing inputs and lets the user go back or continue. Unlike the
    ''' clinical handler it does no diagnosis-year check, and it then calls CallTNMStaging for
    ''' "pathological".
    ''' </summary>
    Public Sub CalculatePathTNMStaging(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tnmFieldMissing As String = String.Empty
        Dim existingStage As New DataTable()
        Dim schemaAJCCObj As TNM9_SchemaAJCC
        Dim tnmListAJCC As New StringBuilder()
        Dim tnmStageGroupList As New StringBuilder()
        Dim allowCalculation As Boolean = False
        Dim focusField As Integer = 0
        Dim SkipRequiredField As Boolean
        Dim pnl As New Panel
        Dim tbPageCtrl As New TabPage
        Try

            'find active tab control
            pnl = sender.parent

            ' This assigns the parent to a TabPage variable. If the parent is not a TabPage, the
            ' conversion throws and the exception is logged and rethrown.
            tbPageCtrl = pnl.Parent
            If pnl.Controls.Find("3655", True).Length > 0 Then
                pnl.Controls.Find("3655", True)(0).Text = ""
            End If

            ' Same rule as the clinical handler: True means something is blank, and the answer to
            ' the question decides whether to stop or continue with SkipRequiredField True.
            allowCalculation = IsSchemaDescriptorValueMissing(pnl, "pathological", tnmFieldMissing, focusField)
            If allowCalculation = True Then
                Dim res As DialogResult = MessageBox.Show(tnmFieldMissing, "TNM Fields", MessageBoxButtons.YesNo)
                If res = DialogResult.Yes Then
                    Abstract.SetFocusCtl(focusField)
                    Exit Sub
                Else
                    focusField = 0
                    SkipRequiredField = True
                End If
            End If

            CallTNMStaging("pathological", SkipRequiredField)

        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.CalculatePathTNMStaging ", True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Lays out a tab page's sections inside page.Controls(0). It adds a hidden panel holding a
    ''' hidden comment box, a top panel with read-only Message ID and Abstract Ref ID boxes, one
    ''' collapsible panel per row of sectionList sized from the item-type counts, and a bottom panel
    ''' with read-only path lab boxes. Panels are stacked top to bottom with Y tracking the next
    ''' free position.
    ''' </summary>
    Public Sub CreateSectionPanel(sectionList As DataTable, ByVal page As TabPage)
        'construct Section Header Panel
        Dim fieldCnt As Integer
        Dim labelX As Integer = 5
        Dim ctlX As Integer = 215
        Dim ssdiDataElementFont As New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point)
        Dim Y As Integer = 5
        Dim elementY As Integer = 2

        Dim sectionPanel As Panel
        Dim headerLabel As Label
        Dim ctl As TextBox
        Dim staticPanel As New Panel
        Dim pnl As New Panel
        Dim metaDt As New DataTable
        Dim normalCount As Integer = 0
        Dim timequenceCount As Integer = 0
        Dim page1 As New TabPage

        Dim pnlAdd As Panel
        Try
            ' Supplies per-section counts by item type. ItemType "X" rows give normalCount, and
            ' any other type gives timequenceCount.
            metaDt = GlobalVariables.objDatamanager.GetSectionInfoByPrompting(1)
            ' For a page named "New" an empty Panel is added first. When the page had no children,
            ' this panel becomes page.Controls(0), the container all later panels are added to.
            If page.Name = "New" Then
                pnlAdd = New Panel
                page.Controls.Add(pnlAdd)
            End If

            ' The hidden panel carries the invisible "abstractorcomment" text box, so code that
            ' finds that name by Find has a control to read and write without showing it.
            staticPanel = New Panel
            staticPanel.Name = "Hidden Static Panel"
            staticPanel.Visible = False

            Dim txtHiddenCtl As New TextBox
            txtHiddenCtl.Visible = False
            txtHiddenCtl.Name = "abstractorcomment"

            staticPanel.Controls.Add(txtHiddenCtl)
            page.Controls(0).Controls.Add(staticPanel)


            ' The top panel is 110 pixels high and its Tag holds the same value, so
            ' SectionHeader_Click restores it to 110 after a collapse.
            sectionPanel = New Panel
            sectionPanel.Name = "Top Static Panel"
            sectionPanel.Top = Y
            sectionPanel.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
            sectionPanel.Visible = True
            sectionPanel.Width = page.Controls(0).Width - 10
            sectionPanel.Height = 110
            sectionPanel.Tag = 110
            sectionPanel.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

            headerLabel = New Label
            headerLabel.Top = 2
            headerLabel.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
            headerLabel.Left = labelX
            headerLabel.Height = 25
            headerLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            headerLabel.Width = sectionPanel.Width
            headerLabel.Text = "   "
            headerLabel.Font = ssdiDataElementFont
            headerLabel.ForeColor = Color.White
            headerLabel.BackColor = Color.MidnightBlue
            headerLabel.AutoSize = False
            headerLabel.BorderStyle = BorderStyle.None
            headerLabel.TabStop = False
            headerLabel.TabIndex = fieldCnt
            AddHandler headerLabel.Click, AddressOf SectionHeader_Click
            sectionPanel.Controls.Add(headerLabel)
            fieldCnt += 1
            elementY = elementY + headerLabel.Height + 10

            ' Add Message Id Field
            headerLabel = New Label
            headerLabel.Text = "Message ID"
            headerLabel.Left = labelX
            headerLabel.TextAlign = ContentAlignment.MiddleLeft
            headerLabel.Height = 20
            headerLabel.Font = New System.Drawing.Font("Arial", 9.0!, Drawing.FontStyle.Bold, GraphicsUnit.Point)
            sectionPanel.Controls.Add(headerLabel)
            headerLabel.Top = elementY

            ' The ID boxes are read-only display fields, limited to 20 characters and sized to the
            ' panel width minus 30 and minus the 215-pixel label column.
            ctl = New TextBox
            ctl.Name = "txtMsgID"
            ctl.MaxLength = 20
            ctl.ReadOnly = True
            ctl.Multiline = False
            ctl.Height = 22
            ctl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            ctl.Width = sectionPanel.Width - 30 - ctlX
            ctl.Top = elementY
            ctl.Left = ctlX

            sectionPanel.Controls.Add(ctl)

            elementY = elementY + 24

            ' Add AbstractReferenceID Field
            headerLabel = New Label
            headerLabel.Text = "Abstract Ref ID"
            headerLabel.Left = labelX
            headerLabel.TextAlign = ContentAlignment.MiddleLeft
            headerLabel.Height = 20
            headerLabel.Font = New System.Drawing.Font("Arial", 9.0!, Drawing.FontStyle.Bold, GraphicsUnit.Point)
            sectionPanel.Controls.Add(headerLabel)
            headerLabel.Top = elementY

            ctl = New TextBox
            ctl.Name = "txtAbsrefID"
            ctl.MaxLength = 20
            ctl.ReadOnly = True
            ctl.Multiline = False
            ctl.Height = 22
            ctl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            ctl.Width = sectionPanel.Width - 30 - ctlX
            ctl.Top = elementY
            ctl.Left = ctlX
            sectionPanel.Controls.Add(ctl)
            elementY = elementY + 24

            'Add to tabpage
            page.Controls(0).Controls.Add(sectionPanel)
            ' Y moves to 5 + 110 = 115, the top of the first section panel.
            Y = Y + 90 + 20 ' height + margin

            ' A new panel is made for each row of sectionList, so a section that appears in
            ' several rows gets one panel per row.
            For Each sectionRow As DataRow In sectionList.Rows
                normalCount = 0
                timequenceCount = 0
                page.ScrollControlIntoView(sectionPanel)


                ' filters only confirms that the section name is present in sectionList. The
                ' counts come from the matching metaDt rows.
                Dim filters As DataRow() = sectionList.Select("SECTION ='" & sectionRow("SECTION").ToString().Trim() & "'")
                Dim fieldTypefilters As DataRow() = metaDt.Select("SECTION ='" & sectionRow("SECTION").ToString().Trim() & "'")
                Dim sectionHight As Integer

                If filters.Length > 0 Then

                    ' For each type only the TypeCount of the last matching metaDt row is kept,
                    ' because each assignment replaces the previous one.
                    For Each dr As DataRow In fieldTypefilters
                        If dr("ItemType").ToString().Trim = "X" Then
                            normalCount = dr("TypeCount")
                        Else
                            timequenceCount = dr("TypeCount")
                        End If

                    Next
                    ' Time-sequence items get 28 pixels, normal items 90 pixels, and 40 are added
                    ' for the header and margins. For example, two time-sequence and three normal
                    ' items give 56 + 270 + 40 = 366 pixels.
                    sectionHight = (timequenceCount * 28) + (normalCount * 90) + 40

                    pnlAdd = New Panel

                    With pnlAdd
                        .Top = Y
                        .Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
                        .Name = sectionRow("SECTION")
                        .Width = page.Controls(0).Width - 40
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                        ' A section named HIDDEN, in any case, gets height 0, no Tag, does not
                        ' advance Y and is never added to the page.
                        If sectionRow("SECTION").ToString().ToUpper = "HIDDEN" Then
                            .Visible = False
                            .Height = 0
                        Else
                            .Visible = True
                            .Tag = sectionHight
                            .Height = sectionHight

                            ' Visible sections move Y down by their height plus a 20-pixel gap,
                            ' and fieldCnt increases so each header label gets the next tab index.
                            Y = Y + sectionHight + 20 'height plus margin
                            fieldCnt = fieldCnt + 1

                        End If
                    End With

                    'Section Label
                    headerLabel = New Label
                    headerLabel.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
                    headerLabel.Top = 2
                    headerLabel.Left = labelX
                    headerLabel.Height = 25
                    headerLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                    headerLabel.Width = pnlAdd.Width
                    headerLabel.Text = " - " + sectionRow("SECTION")
                    headerLabel.Font = ssdiDataElementFont
                    headerLabel.ForeColor = Color.White
                    headerLabel.BackColor = Color.MidnightBlue
                    headerLabel.AutoSize = False
                    headerLabel.BorderStyle = BorderStyle.None
                    headerLabel.TabStop = False
                    headerLabel.TabIndex = fieldCnt
                    AddHandler headerLabel.Click, AddressOf SectionHeader_Click
                    ' The header is only attached to visible sections. A hidden section's panel is
                    ' built but left out of the page.
                    If sectionRow("SECTION").ToString().ToUpper = "HIDDEN" Then
                        pnlAdd.Height = 0  'hides the section which are marked as hidden
                    Else
                        pnlAdd.Controls.Add(headerLabel)
                        page.Controls(0).Controls.Add(pnlAdd)
                    End If

                End If


            Next

            ' The bottom panel starts at the final Y. Its Tag is 95 while its height is later set
            ' to 100, so after a collapse and expand it returns at 95 pixels.
            sectionPanel = New Panel
            sectionPanel.Name = "Bottom Static Panel"
            sectionPanel.Top = Y
            sectionPanel.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
            sectionPanel.Width = page.Controls(0).Width - 10
            sectionPanel.Height = 95
            sectionPanel.Tag = 95
            sectionPanel.Visible = True
            sectionPanel.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

            headerLabel = New Label
            headerLabel.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
            headerLabel.Top = 2
            elementY = 2
            headerLabel.Left = labelX
            headerLabel.Height = 25
            headerLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            headerLabel.Width = sectionPanel.Width
            headerLabel.Text = " - "
            headerLabel.Font = ssdiDataElementFont
            headerLabel.ForeColor = Color.White
            headerLabel.BackColor = Color.MidnightBlue
            headerLabel.AutoSize = False
            headerLabel.BorderStyle = BorderStyle.None
            headerLabel.TabStop = False
            headerLabel.TabIndex = fieldCnt
            headerLabel.Visible = True
            AddHandler headerLabel.Click, AddressOf SectionHeader_Click
            sectionPanel.Controls.Add(headerLabel)
            fieldCnt += 1
            elementY = elementY + headerLabel.Height + 10

            ' Add Pathology Lab ID Field
            headerLabel = New Label
            headerLabel.Top = elementY
            headerLabel.Text = "Path Lab ID"
            headerLabel.Left = labelX
            headerLabel.TextAlign = ContentAlignment.MiddleLeft
            headerLabel.Height = 22
            headerLabel.Width = 200

            headerLabel.Font = New System.Drawing.Font("Arial", 9.0!, Drawing.FontStyle.Bold, GraphicsUnit.Point)
            sectionPanel.Controls.Add(headerLabel)

            ctl = New TextBox
            ctl.Top = elementY
            ctl.Visible = True
            ctl.Name = "pathlabid"
            ctl.MaxLength = 20
            ctl.ReadOnly = True
            ctl.Multiline = False
            ctl.Height = 22
            ctl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            ctl.Width = sectionPanel.Width - 30 - ctlX
            ctl.Left = ctlX
            sectionPanel.Controls.Add(ctl)
            elementY = elementY + 24
            ' Add Pathology report number Field
            headerLabel = New Label
            headerLabel.Top = elementY
            headerLabel.Visible = True
            headerLabel.Text = "Path Report Number"
            headerLabel.Left = labelX
            headerLabel.TextAlign = ContentAlignment.MiddleLeft
            headerLabel.Height = 22
            headerLabel.Width = 200
            headerLabel.Font = New System.Drawing.Font("Arial", 9.0!, Drawing.FontStyle.Bold, GraphicsUnit.Point)
            sectionPanel.Controls.Add(headerLabel)

            ctl = New TextBox
            ctl.Top = elementY
            ctl.Visible = True
            ctl.Name = "pathreportnumber"
            ctl.MaxLength = 20
            ctl.ReadOnly = True
            ctl.Multiline = False
            ctl.Height = 22
            ctl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            ctl.Width = sectionPanel.Width - 30 - ctlX
            ctl.Left = ctlX

            sectionPanel.Height = 100

            sectionPanel.Controls.Add(ctl)

            ' AutoScroll lets the page scroll when the stacked panels are taller than the visible
            ' area.
            page.AutoScroll = True

            Dim bottomLabel As New Panel
            sectionPanel.Controls.Add(bottomLabel)
            bottomLabel.Visible = True

            page.Controls(0).Controls.Add(sectionPanel)

        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.CreateSectionPanel ", True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Clear NAACCR item value from database buffer
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clear_ValueFromBuffer(NAACCRBuffer As DataTable, NAACCRDictionary As DataTable) As DataTable
        ' Blanks values in NAACCRBuffer in place and returns that same table. It first clears
        ' every item listed in GlobalVariables.FieldListToClearValue, then every dictionary item
        ' whose prompt value ends in "eod)", except items 764, 772, 774, 776 and 3700.
        Try

            For Each dr As DataRow In GlobalVariables.FieldListToClearValue.Rows
                ' Only the first buffer row for each listed item is blanked. Items with no buffer
                ' row are skipped.
                Dim rows() As DataRow = NAACCRBuffer.Select("FieldNumber = '" & dr("NAACCRItemNumber") & "'")
                If rows.Length > 0 Then
                    rows(0)("FieldValue") = ""
                End If
            Next
            Dim drNaaccr As DataRow
            'This computes only Eod inputs and defaults values are set here. Computed eod values will be set at the group level code.
            Dim results As DataRow()
            ' Same pattern as ClearSSDIValue_FromDatabase, but the dictionary here is read through
            ' its fieldNumber column rather than NAACCR_Item_No.
            results = NAACCRDictionary.Select("PromptingValue LIKE '%eod)'")

            For Each drNaaccr In results
                'Giving default values to Calculate Diagnostic workup rows
                If Not drNaaccr("fieldNumber") = 764 AndAlso Not drNaaccr("fieldNumber") = 772 AndAlso
                                   Not drNaaccr("fieldNumber") = 774 AndAlso Not drNaaccr("fieldNumber") = 776 AndAlso Not drNaaccr("fieldNumber") = 3700 Then
                    Dim str As String = "".PadRight(drNaaccr("FieldLength"))
                    Dim rows1() As DataRow = NAACCRBuffer.Select("FieldNumber = '" & drNaaccr("fieldNumber") & "'")
                    If rows1.Length > 0 Then
                        rows1(0)("FieldValue") = ""
                    End If
                End If
            Next
            ' The returned table is the caller's own NAACCRBuffer, already changed, not a copy.
            Return NAACCRBuffer
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.Clear_ValueFromBuffer ", True)
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Two-argument readiness check driven by the record layout. It refreshes column positions from
    ''' the metafile layout and applies the edit set for the current display. Then it walks every
    ''' layout row and stops at the first of sex, age, diagnosis date (fewer than four characters),
    ''' primary site, histology or behavior whose form value is blank.
    ''' </summary>
    Public Function TNM9_IsReadyForBasicSchema(ByVal focusFieldId As Integer, ByVal NAACCRDictionary As DataTable) As Boolean

        Dim result As Boolean = True
        Dim fldNum As Integer
        Try

            'update position value from layout before validating field start position for fields input.
            GlobalVariables.objEditHelper.UpdateColumnPositionsFromMetafileLayout(GlobalVariables.objEditHelper.EditRecordlayout, GlobalVariables.objNAACCRLayout)
            ' The edit set for GlobalVariables.g_lDisplayID is applied before the loop, so the
            ' layout rows are read after both the position refresh and this step have run.
            Main.SetEditSet(GlobalVariables.g_lDisplayID, GlobalVariables.dbConnection.Custom, False)
            For Each dr As DataRow In GlobalVariables.objNAACCRLayout.Rows
                'Validate FieldStart and FieldLength
                Dim fldStart As Integer = CInt(dr("fieldStart"))
                Dim fldLength As Integer = CInt(dr("fieldlength"))
                fldNum = CInt(dr("fieldNumber"))
                ' Items are checked as the layout lists them, and only when they appear in it. An
                ' item missing from the layout is never required.
                If (fldNum = GlobalVariables.naaccrItem_Sex) Then
                    If (GetFieldValue(GlobalVariables.naaccrItem_Sex).Trim.Length = 0) Then
                        result = False
                        Exit For
                    End If
                End If

                If (fldNum = GlobalVariables.naaccrItem_Age) Then
                    If (GetFieldValue(GlobalVariables.naaccrItem_Age).Trim.Length = 0) Then
                        result = False
                        Exit For
                    End If
                End If


                ' The date must have at least four characters after trimming, enough for a year.
                ' Other items only need to be non-blank.
                If (fldNum = GlobalVariables.naaccrItem_DxDate) Then
                    If (GetFieldValue(GlobalVariables.naaccrItem_DxDate).Trim.Length < 4) Then
                        result = False
                        Exit For
                    End If
                End If


                If (fldNum = GlobalVariables.naaccrItem_PriSite) Then
                    If (GetFieldValue(GlobalVariables.naaccrItem_PriSite).Trim.Length = 0) Then
                        result = False
                        Exit For
                    End If
                End If


                If (fldNum = GlobalVariables.naaccrItem_Histo) Then
                    If (GetFieldValue(GlobalVariables.naaccrItem_Histo).Trim.Length = 0) Then
                        result = False
                        Exit For
                    End If
                End If

                If (fldNum = GlobalVariables.naaccrItem_Behavior) Then
                    If (GetFieldValue(GlobalVariables.naaccrItem_Behavior).Trim.Length = 0) Then
                        result = False
                        Exit For
                    End If
                End If

            Next

            ' True means every checked item present in the layout held a value. Items absent from
            ' the layout do not affect the result.
            Return result

        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\TNM9_Method.TNM9_IsReadyForBasicSchema ", True)
            Throw ex
        End Try

    End Function

End Module
