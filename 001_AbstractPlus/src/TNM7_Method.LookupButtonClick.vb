' Handles a field's lookup button. It reads the Date of Diagnosis (field 390), refuses dates in
' 2018 or later, and takes the target field number from the button's name. For 2016–2017 it loads
' the TNM7 schema pick list. For earlier years it resolves a lookup function and table for the
' field, then sends them to the collaborative-stage lookup, doctor query, ICD-O-3 or ICD-O-2
' histology search, or the generic grid lookup. The field number is shared through the
' module-level g_Control and g_strFieldName, which the called routines can read. Any exception is
' logged and rethrown to the caller.
Imports TNM_Staging
Partial Module TNM7_Method

#Region "TNM7 Button Click Event"
    Public Sub TNM7_btnClick(ByVal sender As Object, ByVal e As EventArgs)

        Dim sDateOfDiagnosis As String = String.Empty
        Dim sYear As String = String.Empty
        Dim ctl As Control = New Control()
        Dim strValue As String = String.Empty
        Dim strTable As String = String.Empty
        Dim strFunction As String = String.Empty

        Try

            ' The year is the first four characters of the trimmed date, so "20170315" gives
            ' "2017". A value shorter than four characters is kept whole, and a non-numeric year
            ' makes CDbl throw into the Catch below.
            sDateOfDiagnosis = General.GetFieldValue(390).Trim
            sYear = General.GetFieldValue(390).Trim
            If sYear.Length >= 4 Then
                sYear = sYear.Substring(0, 4)
            End If

            ' A blank Date of Diagnosis ends the click silently, with no message.
            If sYear.Length = 0 Then
                Exit Sub
            End If

            If (CDbl(sYear)) >= 2018 Then
                MessageBox.Show("TNM 7 is NOT applicable for Date of Diagnosis >= 2018", "Date of Diagnosis", System.Windows.Forms.MessageBoxButtons.OK)
                Exit Sub
            End If

            g_Control = CType(sender, Control)
            ' The button's name minus its first three characters becomes the field number, so a
            ' name such as "btn400" gives "400". That number is kept in the Tag and in
            ' g_strFieldName for everything that follows.
            g_Control.Tag = (sender.Name).Substring(3)

            g_strFieldName = g_Control.Tag

            ' Find searches nested containers (searchAllChildren = True), so the field control may
            ' sit inside any sub-panel of the main panel.
            If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then

                ' Select(...)(0) assumes the control table has a row for this field number, and
                ' throws if it has none.
                strValue = dtControlTable.Select("FieldNumber =" & g_strFieldName)(0).Item("PromptingValue").ToString()

                ' Only 2016 and 2017 take the schema path, since 2018 and later already exited
                ' above. In this path strFunction stays empty, so none of the named dispatch
                ' branches further down match.
                If CDbl(sYear) >= 2016 _
                    And CDbl(sYear) <= 2017 Then

                    ' A missing site or histology schema moves focus to Primary Site (400) or
                    ' Histology (522), so the user can fill in what the schema needs.
                    Dim retCode = TNM7_GetBasicSchema()
                    If retCode <> ErrorCode.NoError Then
                        If retCode = ErrorCode.NoSiteStageSchema Then
                            Abstract.SetFocusCtl(CStr(400))
                        End If
                        If retCode = ErrorCode.NoHistStageSchema Then
                            Abstract.SetFocusCtl(CStr(522))

                        End If
                        Exit Sub
                    Else
                        ' The lookup also stops without a pick list when the call reports no error
                        ' but leaves TNM7_Schema unset.
                        If TNM7_Schema Is Nothing Then Exit Sub
                        TNM7_GetPickList()

                    End If
                Else

                    ' TNM fields are not focused here; their Date of Diagnosis check below may
                    ' move focus to field 390 instead.
                    ctl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)
                    If Not ctl Is Nothing Then
                        If Not IsTNMField(CInt(g_strFieldName)) Then
                            ctl.Focus()
                            Debug.WriteLine(DateTime.Now & " ctl.Focus changed in btnClick " & g_strFieldName)
                        End If
                    End If


                    CloseOpenForms()
                    bClick = True
                    ' strFunction and strTable start empty, and every later branch depends on what
                    ' this call leaves in them.
                    GetFunction_and_Table(g_strFieldName, strFunction, strTable)

                End If
            Else
                ' Processing continues after this message, so the field-number checks below still
                ' run against the unmatched name.
                Logger.Log.Write("AbstractPlus\Abstract.btnClick", "Field not found on UI: " + g_strFieldName, True)
                MessageBox.Show("Field not found on UI: " + g_strFieldName)
            End If

            ' TNM fields need a non-blank Date of Diagnosis on the form. The Substring(0, 4) below
            ' throws if the trimmed date has fewer than four characters.
            If IsTNMField(CInt(g_strFieldName)) Then
                If g_pnlMain.Controls.Find("390", True).Length > 0 Then
                    sDateOfDiagnosis = General.GetFieldValue(CInt("390"))

                    If sDateOfDiagnosis.Trim.Length = 0 Then
                        System.Windows.Forms.MessageBox.Show("Date of Diagnosis is blank", "Date of Diagnosis", System.Windows.Forms.MessageBoxButtons.OK)
                        Abstract.SetFocusCtl(CStr(390))
                        Exit Sub
                    End If

                    Dim iYear As Integer
                    Dim strYear As String = sDateOfDiagnosis.Trim.Substring(0, 4)

                    If Not Integer.TryParse(strYear, iYear) Then
                        iYear = -1
                    End If
                Else
                    Logger.Log.Write("AbstractPlus\TNM7_Method", "Date of Diagnosis is blank or field not found", True)
                    MessageBox.Show("Date of Diagnosis is blank or field not found")
                    Exit Sub
                End If
            ElseIf CDbl(g_strFieldName) = 830 Or CDbl(g_strFieldName) = 820 Then
                'Bug#3181--This is to ensure primary site and hist required for both codelist and codeFromTOP schema 
                Dim sPrimarySite As String = GetAbstractValues("400", True, False)
                ' Fields 820 and 830 need both Primary Site (400) and Histology (522). Focus goes
                ' to the first one missing, and the lookup is abandoned.
                Dim sHistology As String = GetAbstractValues("522", True, False)
                If sPrimarySite.Trim = String.Empty Or sHistology.Trim = String.Empty Then
                    If sPrimarySite.Trim = String.Empty Then
                        Abstract.SetFocusCtl("400")
                    ElseIf sHistology.Trim = String.Empty Then
                        Abstract.SetFocusCtl("522")

                    End If
                    MessageBox.Show(My.Resources.MissingSiteAndHistology, My.Resources.CSLookupMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            End If

            If strFunction <> STR_TNM_LOOKUP Then
                ' The second test compares strFunction case-sensitively with the upper-cased
                ' "SITESPECIFIC", so only that exact spelling matches.
                If strFunction = "CollabLookup" Or strFunction = "SiteSpecific".ToUpper Then
                    ' For CollabLookup on fields other than 820/830, default site-specific factor
                    ' values are gathered first. This happens only when the flag asks for it and
                    ' that routine is not already running. A False result cancels the lookup.
                    If strFunction = "CollabLookup" And Not (CDbl(g_strFieldName) = 830 Or CDbl(g_strFieldName) = 820) Then
                        If g_bGetDefaultSSF And Not g_bRunningDefaultSSF Then

                            'when opened from lookup, open the CS SSF application 
                            If Not Default_CS_SSF_Values(False) Then
                                Exit Sub
                            End If


                        End If
                    End If
                    With CSLookup
                        .sFieldLabel = GetNAACCRDescription(CInt(g_strFieldName))
                        .sFieldNumber = g_strFieldName
                        .sTable = strTable
                        ' CalculateCSLookupValues is called before Close. DoEvents then lets
                        ' pending window messages run before the 2879 recheck and the refocus.
                        .CalculateCSLookupValues(strFunction, False)
                        .Close()

                        My.Application.DoEvents()

                        If g_strFieldName = "2879" Then
                            Recheck_CS_SSF_Values()
                        End If

                        If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                            ctl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)

                            If ctl IsNot Nothing Then
                                ctl.Focus()
                            End If
                        End If

                    End With
                ElseIf strFunction.ToUpper = "DoctorQuery".ToUpper Then
                    ' The doctor query dialog is modal over the MDI window, and the resolved table
                    ' name is passed as its CodeField.
                    With DocQuery
                        .sFieldLabel = GetNAACCRDescription(CInt(g_strFieldName))
                        .bEnableSelect = True
                        .CodeField = strTable

                        .ShowDialog(AbstractPlusMDI)
                        If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                            ctl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)

                            If ctl IsNot Nothing Then
                                ctl.Focus()
                            End If
                        End If
                    End With
                ElseIf strFunction.ToUpper = "Histology3".ToUpper Then
                    g_HistologyICDO3LookupForm.HistologyType = "ICDO3"
                    g_HistologyICDO3LookupForm.txtSearch.Text = ""
                    g_HistologyICDO3LookupForm.dgLookup.DataSource = objDBManager.GetHistTypeICDO3Keys("", False)
                    ' The width is the MDI width divided by 2.21, so 1326 gives 600. Left then
                    ' places the form against the right edge of the primary screen's working area.
                    g_HistologyICDO3LookupForm.Width = CInt(AbstractPlusMDI.Width / 2.21)
                    g_HistologyICDO3LookupForm.Left = Screen.PrimaryScreen.WorkingArea.Width - g_HistologyICDO3LookupForm.Width
                    g_HistologyICDO3LookupForm.Top = 25
                    g_HistologyICDO3LookupForm.Height = AbstractPlusMDI.Height - 35
                    g_HistologyICDO3LookupForm.dgLookup.RowHeadersVisible = False
                    g_HistologyICDO3LookupForm.txtSearch.Focus()
                    g_HistologyICDO3LookupForm.ShowDialog(AbstractPlusMDI)
                    If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                        ctl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)

                        If ctl IsNot Nothing Then
                            ctl.Focus()
                        End If
                    End If
                ElseIf strFunction.ToUpper = "Histology2".ToUpper Then
                    ' Same setup as the ICD-O-3 branch, but the grid is filled from the ICD-O-2
                    ' keys.
                    g_HistologyICDO2LookupForm.HistologyType = "ICDO2"
                    g_HistologyICDO2LookupForm.txtSearch.Text = ""
                    g_HistologyICDO2LookupForm.dgLookup.DataSource = objDBManager.GetHistTypeICDO2Keys("")
                    g_HistologyICDO2LookupForm.Width = CInt(AbstractPlusMDI.Width / 2.21)
                    g_HistologyICDO2LookupForm.Left = Screen.PrimaryScreen.WorkingArea.Width - g_HistologyICDO2LookupForm.Width
                    g_HistologyICDO2LookupForm.Top = 25
                    g_HistologyICDO2LookupForm.Height = AbstractPlusMDI.Height - 35
                    g_HistologyICDO2LookupForm.dgLookup.RowHeadersVisible = False
                    g_HistologyICDO2LookupForm.txtSearch.Focus()
                    g_HistologyICDO2LookupForm.ShowDialog(AbstractPlusMDI)
                    If g_pnlMain.Controls.Find(g_strFieldName, True).Length > 0 Then
                        ctl = g_pnlMain.Controls.Find(g_strFieldName, True)(0)

                        If ctl IsNot Nothing Then
                            ctl.Focus()
                        End If
                    End If
                Else
                    ' An empty strFunction, such as after the 2016–2017 schema path, fails this
                    ' length test, so no grid opens.
                    If strFunction.Length > 4 Then    ' procedures, functions, and methods need five non-blank characters or more; tables need one or more
                        With GridLookup
                            .sFunctionName = strFunction
                            .sTableName = strTable
                            With g_pnlMain
                                ' In audit mode the field's control carries a "txt" or "cbo"
                                ' prefix, for example "txt400". Otherwise it is named by the bare
                                ' field number. A text box's current text is passed to the grid as
                                ' the current selection.
                                If g_bAudit Then
                                    If .Controls.Find(String.Format("txt{0}", g_strFieldName), True).Length > 0 Then
                                        ctl = .Controls.Find(String.Format("txt{0}", g_strFieldName), True)(0)

                                        If ctl IsNot Nothing Then
                                            GridLookup.sCurrentSelection = ctl.Text
                                            ctl.Focus()
                                        End If
                                    ElseIf .Controls.Find(String.Format("cbo{0}", g_strFieldName), True).Length > 0 Then
                                        ctl = .Controls.Find(String.Format("cbo{0}", g_strFieldName), True)(0)

                                        If ctl IsNot Nothing Then
                                            ' For an RPCombobox the control is only focused and no
                                            ' grid is shown.
                                            If ctl.GetType.FullName = GetType(RPCombobox.RPCombobox).FullName Then
                                                ctl.Focus()
                                                Exit Sub
                                            End If
                                        End If
                                    End If
                                Else
                                    If .Controls.Find(g_strFieldName, True).Length > 0 Then
                                        ctl = .Controls.Find(g_strFieldName, True)(0)

                                        If ctl IsNot Nothing Then
                                            If ctl.GetType.FullName = GetType(RPCombobox.RPCombobox).FullName Then
                                                '--TO AVOID DOUBLE-CLICK BEHAVIOR ON RPCBO
                                                ctl.Focus()
                                                Exit Sub
                                            Else
                                                GridLookup.sCurrentSelection = ctl.Text
                                            End If
                                        Else
                                            ' Without a matching control the grid opens with no
                                            ' current selection.
                                            GridLookup.sCurrentSelection = String.Empty
                                        End If
                                    Else
                                        GridLookup.sCurrentSelection = String.Empty
                                    End If
                                End If
                            End With

                            .sFieldLabel = GetNAACCRDescription(CInt(g_strFieldName))

                            ' This grid is placed against the MDI window rather than the screen.
                            ' An MDI width of 1326 gives Width 600 and Left 1326 − 600 − 10 = 716.
                            .Width = CInt(AbstractPlusMDI.Width / 2.21)
                            .Left = AbstractPlusMDI.Width - .Width - 10
                            .Top = 25
                            .Height = AbstractPlusMDI.Height - 35
                            .ItemNumber = CInt(g_strFieldName)

                            .ShowDialog(AbstractPlusMDI)
                            ' After the modal grid closes, focus returns to whichever control was
                            ' last found for this field, so the user continues where the lookup
                            ' started.
                            If ctl IsNot Nothing Then
                                ctl.Focus()
                            End If

                        End With
                    End If
                End If
            End If

        Catch ex As Exception
            ' The error is logged under this method's name before being rethrown.
            Logger.Log.Write("AbstractPlus\TNM7_Method.TNM7_btnClick", ex.Message, True)
            Throw ex
        End Try
    End Sub
#End Region

End Module
