' Handles a click on a field's lookup button in the abstract entry panel. The button name gives
' the field number, and the year of the Date of Diagnosis picks a staging family (CS, TNM7 or
' TNM9). The field's prompting text then chooses which lookup runs: neoadjuvant table,
' Collaborative Stage form, doctor query, grid, TNM7 pick list or 2018 schema load. The globals
' g_Control, g_strFieldName and bClick are set along the way, and after each lookup focus goes
' back to the field's control. A second pass loads a TNM7 or TNM9 schema for TNM fields, or checks
' primary site and histology for fields 820 and 830. NeoadjuvantLookupTable supplies the table for
' field 1634, and IsReadyForTNM collects the names of missing staging inputs.
Option Explicit On

Imports AbstractPlus.Entities.TNM.TNM9.CS
Imports AbstractPlus.Common
Imports AbstractPlus.DAL
Imports AbstractPlus.BLL
Imports AbstractPlus.TNM9
Imports AbstractPlus.Utility

Imports TNM9_Csharp_Staging

Partial Module Abstract
    ''' <summary>
    ''' The field number is the button's name minus its first three characters, so a button named
    ''' with any three-character prefix followed by 1634 targets field 1634. Every exception is
    ''' logged under this method's name and rethrown to the caller.
    ''' </summary>
    Public Sub btnClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The same SSDI object is passed to the TNM9 readiness check and to LoadSSDI, both in the
        ' 2018 lookup branch and in the trailing TNM pass.
        Dim objSSDI As New TNM9_SchemaAJCC

        ' Holds one of the exact strings "TNM9_Staging", "TNM7_Staging" or "CS_Staging". The later
        ' branches compare against these literals, so a different spelling would silently skip
        ' them.
        Dim NeoAdjNamespace As String = String.Empty
        Dim Field As String = String.Empty
        ' DoDtext is cut down to its first four characters (the year), while fullDoDtext keeps the
        ' whole trimmed date for the later year parse and for the comparison with 2016.
        Dim DoDtext As String = String.Empty
        Dim fullDoDtext As String = String.Empty
        Dim ctl As New Control
        Dim hist As String = String.Empty
        Dim sTable As String = String.Empty
        Dim sFuncName As String = String.Empty
        Dim sSEER_Site_Desc As String = String.Empty

        ' NeoAdjuvantSchemaError and NeoAdjuvantWarnings receive the outputs of GetSchemaIDAJCCID
        ' in the 2018 branch.
        Dim NeoAdjuvantError As TNM_Staging.ErrorCode
        Dim NeoAdjuvantSchemaError As TNM9_Staging.ErrorCode
        Dim NeoAdjuvantWarnings As TNM9_Staging.ErrorCode

        Try
            Logger.Log.Write("AbstractPlus\Abstract.btnClick", Date.Now & " btnClick " & sender.Name.Substring(3), False)
            DoDtext = TNM9_Method.GetFieldValue(naaccrItem_DxDate).Trim
            fullDoDtext = TNM9_Method.GetFieldValue(naaccrItem_DxDate).Trim

            ' Shorter values are kept whole. For example, "20170315" becomes "2017", while "201"
            ' stays "201" and later falls through to CS_Staging because 201 is below 2004.
            If DoDtext.Trim.Length >= 4 Then
                DoDtext = (DoDtext.Substring(0, 4))
            End If

            ' g_Control is the clicked button itself, not the field's input control. Its Tag and
            ' g_strFieldName both get the field number as a string.
            g_Control = DirectCast(sender, Control)
            g_Control.Tag = sender.Name.Substring(3)
            g_strFieldName = CStr(g_Control.Tag)
            If g_strFieldName = 2410 Or g_strFieldName = 2420 Or g_strFieldName = 2460 Then

            End If

            ' The function name and table read here for this field select the branches below.
            ' sTable is also handed to whichever lookup form runs.
            Call General.GetFunction_and_Table(g_strFieldName, sFuncName, sTable)

            ' Collaborative Stage lookups are not used for 2016 and later diagnoses unless enabled in the configuration
            If DoDtext.Trim() <> "" AndAlso CDbl(DoDtext.Trim()) >= 2016 AndAlso IsCSField(CInt(g_strFieldName)) AndAlso objAppConfig.EnableCSFor2016 = False Then
                MessageBox.Show("Collaborative Stage is not applicable for 2016 = > cases ", "Collaborative Stage", MessageBoxButtons.OK)
                Exit Sub
            End If

            ' The year maps as follows: 2018 and later gives TNM9_Staging, 2016–2017 gives
            ' TNM7_Staging, and all else (including a blank date or a year before 2004) gives
            ' CS_Staging. For example, "2017" yields TNM7_Staging. CDbl throws on a non-numeric
            ' year, which ends in the Catch.
            If DoDtext.Trim <> "" AndAlso CDbl(DoDtext) >= 2018 Then
                NeoAdjNamespace = "TNM9_Staging"
            Else
                If DoDtext.Trim <> "" AndAlso (CDbl(DoDtext) >= 2016 And CDbl(DoDtext) <= 2017) Then
                    NeoAdjNamespace = "TNM7_Staging"
                Else
                    If DoDtext.Trim <> "" AndAlso (CDbl(DoDtext) >= 2004 And CDbl(DoDtext) <= 2015) Then
                        NeoAdjNamespace = "CS_Staging"
                    Else
                        NeoAdjNamespace = "CS_Staging"
                    End If

                End If
            End If
            ' Because And binds tighter than Or, this tests the ranges 2861–2880, 2890–2930 and
            ' 2850–2854, plus the single fields 2800, 2810, 2820, 2830, 2840 and 2860. These
            ' lookups need a diagnosis date first and are refused for 2018 and later.
            If (CDbl(g_strFieldName) >= 2861 And CDbl(g_strFieldName) <= 2880 Or CDbl(g_strFieldName) >= 2890 And CDbl(g_strFieldName) <= 2930 Or CDbl(g_strFieldName) >= 2850 And CDbl(g_strFieldName) <= 2854 _
         Or CDbl(g_strFieldName) = 2860 Or CDbl(g_strFieldName) = 2800 Or CDbl(g_strFieldName) = 2810 Or CDbl(g_strFieldName) = 2820 _
           Or CDbl(g_strFieldName) = 2830 Or CDbl(g_strFieldName) = 2840) Then
                If DoDtext = "" Then
                    ' message and set to field 390
                    MsgBox("Please fill in Date of Diagnosis first")
                    SetFocusCtl(naaccrItem_DxDate)
                    Exit Sub

                Else
                    If NeoAdjNamespace = "TNM9_Staging" Then
                        MsgBox("Not applicable for Date of Diagnosis >=2018")
                        SetFocusCtl(g_strFieldName)
                        Exit Sub
                    Else
                        If NeoAdjNamespace = "TNM7_Staging" Then
                        End If
                    End If
                End If
            End If
            If CDbl(g_strFieldName) = 764 Then
                If NeoAdjNamespace = "TNM9_Staging" Then
                End If
            End If
            ' All lookups run only when the panel holds a control named with the field number.
            ' Otherwise the final Else logs the field and reports it as missing from the UI.
            If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                ' PromptingValue comes from the first dtControlTable row for this field number. It
                ' carries markers such as "SpecialGeneric(", "46|TNMLookup(" or
                ' "107|Stage2018Lookup(" that choose the lookup below. If no row matches, indexing
                ' the empty result throws into the Catch.
                Field = dtControlTable.Select("FieldNumber ='" & g_strFieldName & "'")(0).Item("PromptingValue").ToString
                ' These comparisons are case-sensitive. "SiteSpecific".ToUpper is "SITESPECIFIC",
                ' so only an upper-case function name reaches this path, while "CollabLookup" must
                ' match exactly.
                If sFuncName = "CollabLookup" Or sFuncName = "SiteSpecific".ToUpper Then
                    ' Field 1634 with the site-specific function uses the neoadjuvant table built
                    ' from site, histology and year. Any other site-specific field goes through
                    ' the Collaborative Stage form in the Else branch.
                    If sFuncName = "SiteSpecific".ToUpper And CDbl(g_strFieldName) = 1634 Then
                        sTable = NeoadjuvantLookupTable()
                        If sTable.Trim() = "" Then
                            MessageBox.Show("Lookup Table is not available. Please enter value manually.", "Value Lookup for Neoadjuvant Cases", MessageBoxButtons.OK)
                            Exit Sub
                        Else
                            ' The form is given the field label, number and table, then asked to
                            ' load values and closed straight after the load call.
                            With NeoAdjuvantLookupForm
                                .sFieldLabel = General.GetNAACCRDescription(CInt(g_strFieldName))
                                .sFieldNumber = g_strFieldName
                                .sTable = sTable
                                .LoadNeoadjLookupValues("SiteSpecific", False)
                                .Close()
                            End With
                            ' DoEvents lets pending window messages run before focus is handed
                            ' back to the field's control.
                            My.Application.DoEvents()
                            If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                                ctl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                                If ctl IsNot Nothing Then
                                    ctl.Focus()
                                End If
                            End If
                            Exit Sub
                        End If
                    Else
                        ' Default site-specific factor values are applied first only when all of
                        ' these hold: the field is a CollabLookup field other than 820 or 830, the
                        ' year is known and before 2016, g_bGetDefaultSSF is True, and
                        ' g_bRunningDefaultSSF is False. If Default_CS_SSF_Values returns False,
                        ' the lookup is abandoned.
                        If sFuncName = "CollabLookup" And CDbl(g_strFieldName) <> 830 And CDbl(g_strFieldName) <> 820 _
                        AndAlso DoDtext.Trim <> "" AndAlso CDbl(DoDtext) < 2016 AndAlso g_bGetDefaultSSF = True AndAlso g_bRunningDefaultSSF = False Then
                            If General.Default_CS_SSF_Values(False) = False Then
                                Exit Sub
                            End If
                        End If

                        ' The Collaborative Stage form computes the lookup values for this
                        ' function name and table, then is closed.
                        With CSLookup
                            .sFieldLabel = General.GetNAACCRDescription(CInt(g_strFieldName))
                            .sFieldNumber = g_strFieldName
                            .sTable = sTable
                            .CalculateCSLookupValues(sFuncName, False)
                            .Close()
                        End With
                        My.Application.DoEvents()
                        ' Field 2879 additionally triggers Recheck_CS_SSF_Values once its lookup
                        ' is done.
                        If g_strFieldName = "2879" Then
                            General.Recheck_CS_SSF_Values()
                        End If

                        If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                            ctl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                            If ctl IsNot Nothing Then
                                ctl.Focus()
                            End If
                        End If
                    End If
                ElseIf sFuncName.ToUpper = "DoctorQuery".ToUpper Then
                    ' Both sides are upper-cased, so this match ignores case. The table name goes
                    ' in as CodeField, and the dialog is modal to AbstractPlusMDI, so focus
                    ' returns to the field only after the dialog closes.
                    With DocQuery
                        .sFieldLabel = General.GetNAACCRDescription(CInt(g_strFieldName))
                        .bEnableSelect = True
                        .CodeField = sTable
                        .ShowDialog(AbstractPlusMDI)

                        If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                            ctl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                            If ctl IsNot Nothing Then
                                ctl.Focus()
                            End If
                        End If
                    End With
                Else

                    ' The grid lookup is used for fields whose prompting text contains the
                    ' "SpecialGeneric(" marker.
                    If Field.IndexOf("SpecialGeneric(") >= 0 Then

                        With GridLookup
                            .sFunctionName = sFuncName
                            .sTableName = sTable

                            With g_pnlMain
                                If .Controls.Find(g_strFieldName, True).Length > 0 Then
                                    ctl = .Controls.Find(g_strFieldName, True)(0)
                                    If ctl IsNot Nothing Then
                                        ' A field drawn as an RPCombobox just gets focus and no
                                        ' grid is shown. Other controls pass their current text as
                                        ' the grid's starting selection, and a missing control
                                        ' passes an empty selection.
                                        If ctl.GetType.FullName = GetType(AbstractPlus.RPCombobox.RPCombobox).FullName Then
                                            ctl.Focus()
                                            Exit Sub
                                        Else
                                            GridLookup.sCurrentSelection = ctl.Text
                                        End If
                                    Else
                                        GridLookup.sCurrentSelection = String.Empty
                                    End If
                                Else
                                    GridLookup.sCurrentSelection = String.Empty
                                End If
                            End With


                            .sFieldLabel = General.GetNAACCRDescription(CInt(g_strFieldName))
                            ' The grid is placed along the right side of the main window. For
                            ' example, an MDI width of 1326 gives a width of 600 and Left = 1326 −
                            ' 600 − 10 = 716, with Top 25 and a height 35 less than the MDI's.
                            .Width = CInt(AbstractPlusMDI.Width / 2.21)
                            .Left = AbstractPlusMDI.Width - .Width - 10
                            .Top = 25
                            .Height = AbstractPlusMDI.Height - 35
                            .ItemNumber = CInt(g_strFieldName)

                            .ShowDialog(AbstractPlusMDI)
                            If ctl IsNot Nothing Then
                                ctl.Focus()
                            End If
                        End With
                    Else
                        ' TNM pick lists are built here only for TNM7 years (2016–2017). For other
                        ' years this branch does nothing, though the trailing passes below still
                        ' run.
                        If Field.IndexOf("46|TNMLookup(") >= 0 Or Field.IndexOf("47|TNMLookup(") >= 0 Then
                            If NeoAdjNamespace = "TNM7_Staging" Then
                                NeoAdjuvantError = TNM7_GetBasicSchema()
                                ' A basic-schema error sends focus to the missing primary site or
                                ' histology field and stops. If the call succeeds but TNM7_Schema
                                ' is still Nothing, the handler also stops without a pick list.
                                If NeoAdjuvantError <> TNM_Staging.ErrorCode.NoError Then
                                    If NeoAdjuvantError = TNM_Staging.ErrorCode.TNM7_Err_NoSiteForBasicSchema Then
                                        SetFocusCtl(naaccrItem_PriSite)
                                    End If
                                    If NeoAdjuvantError = TNM_Staging.ErrorCode.TNM7_Err_NoHistForBasicSchema Then
                                        SetFocusCtl(naaccrItem_Histo)
                                    End If
                                    Exit Sub
                                End If
                                If TNM7_Schema Is Nothing Then
                                    Exit Sub
                                Else : TNM7_GetPickList()
                                End If


                            End If
                        Else
                            If Field.IndexOf("107|Stage2018Lookup(") >= 0 Then
                                If NeoAdjNamespace = "TNM9_Staging" Then
                                    Dim ssIndex As String
                                    If Field.IndexOf(",") = -1 Then
                                        ssIndex = ""
                                    Else
                                        ' ssIndex is the three characters after the first comma in
                                        ' the prompting text, or blank when there is no comma.
                                        ' Substring throws if fewer than three characters follow
                                        ' the comma.
                                        ssIndex = Field.Substring(Field.IndexOf(",") + 1, 3)

                                    End If
                                    If CDbl(DoDtext) >= 2018 Then
                                        Dim sFocusField As String = CStr(0)
                                        ' When the record is not ready for a TNM9 schema,
                                        ' sFocusField is used as the field to send focus to.
                                        If TNM9_Method.TNM9_IsReadyForBasicSchema(objSSDI, sFocusField) Then
                                            ' When the record is ready, the schema ID is requested
                                            ' first, then the schema is found, then the SSDI
                                            ' object is loaded, in that order.
                                            Call TNM9_Method.GetSchemaIDAJCCID(NeoAdjuvantSchemaError, NeoAdjuvantWarnings, Nothing)
                                            TNM9_Method.FindSchema()
                                            TNM9_Method.LoadSSDI(objSSDI)
                                        Else
                                            SetFocusCtl(sFocusField)

                                        End If

                                    End If
                                End If
                            Else
                                ' Same Collaborative Stage flow as the earlier branch, except that
                                ' here the default-factor step does not check the diagnosis year.
                                If Field.IndexOf("CollabLookup(") >= 0 Then
                                    If sFuncName = "CollabLookup" And CDbl(g_strFieldName) <> 830 And CDbl(g_strFieldName) <> 820 _
                                    AndAlso g_bGetDefaultSSF = True AndAlso g_bRunningDefaultSSF = False Then
                                        If General.Default_CS_SSF_Values(False) = False Then
                                            Exit Sub
                                        End If
                                    End If

                                    With CSLookup
                                        .sFieldLabel = General.GetNAACCRDescription(CInt(g_strFieldName))
                                        .sFieldNumber = g_strFieldName
                                        .sTable = sTable
                                        .CalculateCSLookupValues(sFuncName, False)
                                        .Close()
                                    End With
                                    My.Application.DoEvents()
                                    If g_strFieldName = "2879" Then
                                        General.Recheck_CS_SSF_Values()
                                    End If

                                    If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                                        ctl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                                        If ctl IsNot Nothing Then
                                            ctl.Focus()
                                        End If
                                    End If
                                Else
                                    ' Generic lookup. Indexing (0) relies on the outer Find check
                                    ' having found the control. Focus moves to the field first
                                    ' unless it is a TNM field; then other open forms are closed,
                                    ' bClick is set, and the function and table are read again
                                    ' before the grid is shown.
                                    ctl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                                    If ctl IsNot Nothing Then
                                        If IsTNMField(CInt(g_strFieldName)) = False Then
                                            ctl.Focus()
                                            Debug.WriteLine(Date.Now & " ctl.Focus changed in btnClick " & g_strFieldName)
                                        End If
                                    End If

                                    ' CloseOpenForms runs before the grid opens, and bClick is set
                                    ' to True just after it.
                                    Call General.CloseOpenForms()
                                    bClick = True
                                    Call General.GetFunction_and_Table(g_strFieldName, sFuncName, sTable)

                                    If Field.IndexOf("SpecialGeneric(") < 0 Then

                                        With GridLookup
                                            .sFunctionName = sFuncName
                                            .sTableName = sTable

                                            With g_pnlMain
                                                If .Controls.Find(g_strFieldName, True).Length > 0 Then
                                                    ctl = .Controls.Find(g_strFieldName, True)(0)
                                                    If ctl IsNot Nothing Then
                                                        If ctl.GetType.FullName = GetType(AbstractPlus.RPCombobox.RPCombobox).FullName Then
                                                            ctl.Focus()
                                                            Exit Sub
                                                        Else
                                                            GridLookup.sCurrentSelection = ctl.Text
                                                        End If
                                                    Else
                                                        GridLookup.sCurrentSelection = String.Empty
                                                    End If
                                                Else
                                                    GridLookup.sCurrentSelection = String.Empty
                                                End If
                                            End With


                                            .sFieldLabel = General.GetNAACCRDescription(CInt(g_strFieldName))
                                            .Width = CInt(AbstractPlusMDI.Width / 2.21)
                                            .Left = AbstractPlusMDI.Width - .Width - 10
                                            .Top = 25
                                            .Height = AbstractPlusMDI.Height - 35
                                            .ItemNumber = CInt(g_strFieldName)

                                            .ShowDialog(AbstractPlusMDI)
                                            If ctl IsNot Nothing Then
                                                ctl.Focus()
                                            End If
                                        End With


                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' The field number is both logged and shown to the user. The trailing passes below
                ' still run afterwards.
                Logger.Log.Write("AbstractPlus\Abstract.btnClick", "Field not found on UI: " & g_strFieldName, True)
                MessageBox.Show("Field not found on UI: " & g_strFieldName)
            End If


            ' Second pass, reached only when no branch above exited. For TNM7 years and TNM lookup
            ' fields, TNMSSFPicklist is asked for a value; any result other than "-1" is written
            ' into the field's control and ends the handler.
            If NeoAdjNamespace = "TNM7_Staging" Then
                If Field.IndexOf("46|TNMLookup(") >= 0 Or Field.IndexOf("47|TNMLookup(") >= 0 Then
                    Dim ssfValue = TNMSSFPicklist(g_strFieldName)
                    If (ssfValue <> "-1") Then
                        ctl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                        If ctl IsNot Nothing Then
                            ctl.Text = ssfValue
                        End If
                        Exit Sub
                    Else

                        ' When the pick list result is "-1", the handler ends here only if the
                        ' full date text, read as a number, is below 2016.
                        If CDbl(fullDoDtext) < 2016 Then
                            Exit Sub
                        End If
                    End If
                End If

            End If
            ' TNM fields get a schema load keyed on the year parsed from the full date. That year
            ' is -1 when the date is blank, shorter than four characters or not numeric in its
            ' first four characters, so then neither branch runs.
            If IsTNMField(CInt(g_strFieldName)) Then
                Dim ssd As TNM9_Staging.ErrorCode = Nothing
                Dim ssw As TNM9_Staging.ErrorCode = Nothing
                Dim intDODYear As Integer


                If fullDoDtext.Trim <> "" Then
                    If fullDoDtext.Trim.Length < 4 OrElse Not Integer.TryParse(fullDoDtext.Trim.Substring(0, 4), intDODYear) Then
                        intDODYear = -1
                    End If
                Else
                    intDODYear = -1
                End If

                ' Same TNM7 basic-schema steps and focus rules as the TNM lookup branch above, but
                ' driven by the parsed year rather than by the prompting text.
                If intDODYear >= 2016 And intDODYear <= 2017 Then
                    NeoAdjuvantError = TNM7_GetBasicSchema()
                    If NeoAdjuvantError <> TNM_Staging.ErrorCode.NoError Then
                        If NeoAdjuvantError = TNM_Staging.ErrorCode.TNM7_Err_NoSiteForBasicSchema Then
                            SetFocusCtl(naaccrItem_PriSite)
                        End If
                        If NeoAdjuvantError = TNM_Staging.ErrorCode.TNM7_Err_NoHistForBasicSchema Then
                            SetFocusCtl(naaccrItem_Histo)
                        End If
                        Exit Sub
                    End If
                    If TNM7_Schema Is Nothing Then
                        Exit Sub
                    Else : TNM7_GetPickList()
                    End If

                Else : If intDODYear >= 2018 Then
                        ' ss receives the readiness check's focus-field output. This pass loads
                        ' the TNM9 schema only when the record is ready and otherwise changes
                        ' nothing.
                        Dim ss As Integer = 0
                        If TNM9_Method.TNM9_IsReadyForBasicSchema(objSSDI, ss) Then
                            Call TNM9_Method.GetSchemaIDAJCCID(ssd, ssw, Nothing)
                            TNM9_Method.FindSchema()
                            TNM9_Method.LoadSSDI(objSSDI)

                        End If


                    End If
                End If
            Else

                ' Fields 820 and 830 skip the default-factor step above. Here items 400 (primary
                ' site) and 522 (histology) are read instead.
                If CDbl(g_strFieldName) = 830 Or CDbl(g_strFieldName) = 820 Then
                    Dim siteItemNo As String = "400"
                    Dim bEnabled As Boolean = True
                    Dim sPrimarySite As String = General.GetAbstractValues(siteItemNo, bEnabled, False)
                    Dim histologyItemNo As String = "522"
                    bEnabled = True
                    Dim sHistology As String = General.GetAbstractValues(histologyItemNo, bEnabled, False)
                    ' If either value is blank, focus goes to the first blank one (site before
                    ' histology), then a warning is shown.
                    If sPrimarySite.Trim = String.Empty Or sHistology.Trim = String.Empty Then
                        If sPrimarySite.Trim = String.Empty Then
                            SetFocusCtl("400")
                        Else : If sHistology.Trim = String.Empty Then
                                SetFocusCtl("522")
                            End If
                        End If

                        MessageBox.Show(My.Resources.MissingSiteAndHistology, My.Resources.CSLookupMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            End If
        Catch ex As Exception
            ' The exception message is logged with the handler's label before the exception is
            ' rethrown.
            Call Logger.Log.Write("AbstractPlus\Abstract.btnClick", ex.Message, True)
            Throw ex

        End Try


    End Sub

    ''' <summary>
    ''' Returns the neoadjuvant lookup table for the current primary site, histology and diagnosis
    ''' year, or an empty string when the date does not parse to a nonzero integer. btnClick treats
    ''' an empty string as no table being available.
    ''' </summary>
    Private Function NeoadjuvantLookupTable() As String

        Try
            Dim objNeoadjuvantLookup As New Neoadjuvant.NeoadjuvantLookup
            Dim sPrimarySite As String
            Dim sHistology As String
            Dim nDxYear As Integer
            sPrimarySite = TNM9_Method.GetFieldValue(naaccrItem_PriSite)
            sHistology = TNM9_Method.GetFieldValue(naaccrItem_Histo)
            ' TryParse reads the whole date value. A value with separators or beyond Integer range
            ' fails to parse and leaves nDxYear at 0, which returns an empty string.
            Call Integer.TryParse(TNM9_Method.GetFieldValue(naaccrItem_DxDate), nDxYear)
            If nDxYear = 0 Then Return ""

            ' Only the first four digits are kept as the year. For example, "20170315" parses to
            ' 20170315, whose first four digits give 2017.
            If nDxYear.ToString.Length >= 4 Then
                nDxYear = CInt(nDxYear.ToString.Substring(0, 4))

            End If

            Return objNeoadjuvantLookup.getLookupTable(sPrimarySite, sHistology, nDxYear)

        Catch ex As Exception
            Call Logger.Log.Write("AbstractPlus\Abstract.IsNewoadjuvantCase", ex.Message, True)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Gathers the names of missing staging inputs into msg and returns a flag. The flag becomes
    ''' True as soon as any one of the three fields has text, or when TNM7_Schema is set, so it can
    ''' be True while msg still lists missing items. Fields with no control on the panel are neither
    ''' counted nor listed.
    ''' </summary>
    Private Function IsReadyForTNM(ByRef msg As String)
        Dim strMessage As New System.Text.StringBuilder
        Dim ctl As Control
        Dim rslt As Boolean
        ' The item numbers are held as Object and converted with CStr into the control names
        ' searched on the panel.
        Dim nSiteCode As Object = naaccrItem_PriSite
        Dim nHisto As Object = naaccrItem_Histo
        Dim nDOD As Object = naaccrItem_DxDate
        Try
            ' make sure there is site & history & dx date in question
            If g_pnlMain.Controls.Find(CStr(nDOD), True).Length > 0 Then
                ctl = g_pnlMain.Controls.Find(CStr(nDOD), True)(0)
                If ctl IsNot Nothing Then
                    If ctl.Text.Trim.Length > 0 Then
                        rslt = True
                    Else
                        strMessage.Append("Date of Diagnosis")
                    End If
                End If
            End If
            If g_pnlMain.Controls.Find(CStr(nSiteCode), True).Length > 0 Then
                ctl = g_pnlMain.Controls.Find(CStr(nSiteCode), True)(0)
                If ctl IsNot Nothing Then
                    If ctl.Text.Trim.Length > 0 Then
                        rslt = True
                    Else
                        strMessage.Append("Primary Site")
                    End If
                End If
            End If
            If g_pnlMain.Controls.Find(CStr(nHisto), True).Length > 0 Then
                ctl = g_pnlMain.Controls.Find(CStr(nHisto), True)(0)
                If ctl IsNot Nothing Then
                    If ctl.Text.Trim.Length > 0 Then
                        rslt = True
                    Else
                        ' "Date of Diagnosis" and "Primary Site" are appended with no separator
                        ' between them, while the histology name starts on a new line.
                        strMessage.Append(vbCrLf & "Histologic Type ICD-O-3")
                    End If
                End If
            End If

            ' A missing TNM7 schema adds a note after a blank line. A loaded schema sets the
            ' result to True regardless of the three fields.
            If TNM7_Schema IsNot Nothing Then
                rslt = True
            Else
                strMessage.Append(vbCrLf & vbCrLf & "Cannot derive schema and Cannot display show look window to pick a value ")
            End If
            msg = strMessage.ToString
            Return rslt
        Catch ex As Exception
            Call Logger.Log.Write("AbstractPlus\Abstract.CheckRequredTNMInput", ex.Message, True)
            Throw ex
        End Try

    End Function
End Module
