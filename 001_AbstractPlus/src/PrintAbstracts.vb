' Builds a printable report of cancer abstracts from filters the user picks on this form.
' btnSelect_Click turns the checked filters into a SQL WHERE fragment, reads the matching abstract
' IDs and loads each abstract into objAbstract, shaped by the display's field list in objDT.
' btnPrint_Click, or PrintCurrent for the one currently selected abstract, then calls
' GeneratePrintFile. GeneratePrintFile flattens every abstract into one print row per field, with
' codes expanded through lookups, and saves those rows before the report generator is configured
' to read PrtFile. Because objAbstract and objDT are filled by selection and read by generation,
' selection or PrintCurrent has to run before a print.
Imports AbstractPlus.DataAccess
Imports AbstractPlus.Common
Imports AbstractPlus.Entities

Public Class PrintAbstracts
    ''' <summary>
    ''' Field definitions for the current display (FieldName, FieldSection, FieldLabel,
    ''' FieldJustify, FieldNumber, FieldPrompting, PromptingValue), read row by row in
    ''' GeneratePrintFile.
    ''' </summary>
    Private objDT As DataTable
    ''' <summary>
    ''' Abstract data table from GetPrintDictionary; after selection it holds one row per chosen
    ''' abstract, and GeneratePrintFile walks these rows.
    ''' </summary>
    Private objAbstract As DataTable
    ''' <summary>
    ''' The row currently being built before it is appended to objAbstract.
    ''' </summary>
    Private objAbstracts As DataRow
    ''' <summary>
    ''' Result of ReadAbstractsForExport; only its AbsRefID column is read here, and its row count
    ''' drives progress and the status text.
    ''' </summary>
    Private dtAbsID As DataTable
    ''' <summary>
    ''' Comma-separated list of codes for the filters used, built in btnSelect_Click; for example
    ''' offload dates plus hospital gives "8,2,4".
    ''' </summary>
    Private ExportType As String
    ''' <summary>
    ''' WHERE fragment from the last selection, without the WHERE keyword; empty when all abstracts
    ''' are chosen.
    ''' </summary>
    Public Property strWhere As String

    ''' <summary>
    ''' Regenerates the print rows from the abstracts already loaded by btnSelect_Click, then hands
    ''' the report settings to the shared report generator.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            GeneratePrintFile()
            ' The generator is configured only after GeneratePrintFile has returned, so the print
            ' rows it saved are in place before ConfigureReports runs.
            With GlobalVariables.g_ReportsGenerator
                .bDBAudit = False
                .strCaption = GlobalVariables.objEdset.Name
                .strHeader = My.Resources.ReportPrintAbstractReportFooter1 & GlobalVariables.objEdset.Name & My.Resources.ReportPrintAbstractReportFooter2
                .strReportName = String.Format("{0}\{1}", GlobalVariables.objAppConfig.ReportTempaltePath, My.Resources.ReportPrintAbstractReport)
                .strFullReportName = My.Resources.ReportPrintAbstractReport
                .strSQL = "SELECT * FROM PrtFile"
                .ConfigureReports()
            End With
        Catch ex As Exception
            ' The error is logged with its source and then rethrown, so the caller still sees it.
            Logger.Log.Write("AbstractPlus\PrintAbstracts.btnPrint_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "129")
    End Sub

    ''' <summary>
    ''' Turns the filter controls into strWhere, loads every matching abstract into objAbstract, and
    ''' reports the count. Every filter after the first is joined with " AND" through the bFirst
    ''' flag. "All abstracts" skips every filter, including the project and unexported filters.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Dim strCurr As String
        Dim strCurrID As String
        Dim strPrevID As String
        Dim iPos As Integer
        Dim iSubPos As Integer
        Dim iRefPos As Integer

        Dim iCount As Integer
        Dim iRowCount As Integer = 0
        Dim dtFrom As String = String.Empty
        Dim dtTo As String = String.Empty
        Dim bFirst As Boolean
        Dim sFilters As String = String.Empty
        Try
            ' Shows a wait cursor and resets the progress bar; DoEvents lets the MDI window
            ' repaint before the long read starts.
            With My.Forms.AbstractPlusMDI
                .Cursor = Cursors.WaitCursor
                .tsStatus.Text = My.Resources.StatusLabelPrintIdentifying
                .ProgressBar.Visible = True
                .ProgressBar.Value = 0
                My.Application.DoEvents()
            End With
            ' Every run starts with code 8; the all-abstracts branch appends a second 8.
            ExportType = "8,"
            strWhere = String.Empty
            bFirst = False
            ' All abstracts leaves strWhere empty, so ReadAbstractsForExport is passed no
            ' condition.
            If chkAllAbstracts.Checked Then
                strWhere = String.Empty
                ExportType = String.Format("{0}8,", ExportType)
            Else
                If chkPrevious.Checked Then
                    ExportType = String.Format("{0}2,", ExportType)
                    ' bFirst is still False at this point, so the offload range is always the
                    ' first condition when it is used.
                    If bFirst Then strWhere = String.Format("{0} AND", strWhere)
                    dtFrom = Format(dtFromOffLoad.Value, "MM/dd/yyyy")
                    dtTo = Format(dtToOffload.Value, "MM/dd/yyyy")
                    ' Access takes #...# date literals in MM/dd/yyyy; other databases get CONVERT
                    ' with style 102, which reads yyyy.MM.dd. Both forms run from 00:00:00 on the
                    ' From day to 23:59:58 on the To day.
                    If GlobalVariables.objApp.DBType = My.Resources.DBTypeAccess Then
                        strWhere = String.Format("{0} DATEOFFLOADED >= #{1} 00:00:00# AND DATEOFFLOADED <= #{2} 23:59:58#", strWhere, dtFrom, dtTo)
                    Else
                        strWhere = String.Format("{0} DATEOFFLOADED >= CONVERT(DATETIME,'{1} 00:00:00', 102) AND DATEOFFLOADED <= CONVERT(DATETIME,'{2} 23:59:58', 102)", strWhere, Format(dtFromOffLoad.Value, "yyyy.MM.dd"), Format(dtToOffload.Value, "yyyy.MM.dd"))
                    End If
                    bFirst = True
                End If

                ' Created-date range, built the same way as the offload range and joined with AND
                ' when another condition came first.
                If chkbyDateCreated.Checked Then
                    ExportType = String.Format("{0}3,", ExportType)
                    If bFirst Then strWhere = String.Format("{0} AND", strWhere)
                    dtFrom = Format(dtFromCreate.Value, "MM/dd/yyyy")
                    dtTo = Format(dtToCreate.Value, "MM/dd/yyyy")
                    If GlobalVariables.objApp.DBType = My.Resources.DBTypeAccess Then
                        strWhere = String.Format("{0} DATECREATED >= #{1} 00:00:00# AND DATECREATED <= #{2} 23:59:58#", strWhere, dtFrom, dtTo)
                    Else
                        strWhere = String.Format("{0} DATECREATED >= CONVERT(DATETIME,'{1} 00:00:00', 102) AND DATECREATED <= CONVERT(DATETIME,'{2} 23:59:58', 102)", strWhere, Format(dtFromCreate.Value, "yyyy.MM.dd"), Format(dtToCreate.Value, "yyyy.MM.dd"))
                    End If
                    bFirst = True
                End If

                If chkbyHosp.Checked Then
                    ExportType = String.Format("{0}4,", ExportType)
                    If bFirst Then strWhere = String.Format("{0} AND", strWhere)
                    ' The hospital code is trimmed and left-padded with zeros to 10 characters,
                    ' and single quotes are doubled; for example "123" becomes RepHosp =
                    ' '0000000123'.
                    strWhere = String.Format("{0} RepHosp = '{1}'", strWhere, txtHosp.Text.Trim.PadLeft(10, "0"c).Replace("'", "''"))
                    bFirst = True
                End If

                If chkbyAbstractor.Checked Then
                    ExportType = String.Format("{0}5,", ExportType)
                    If bFirst Then strWhere = String.Format("{0} AND", strWhere)
                    ' Abstractor is compared as trimmed text with quotes doubled; no padding is
                    ' applied.
                    strWhere = String.Format("{0} ABSTRACTOR = '{1}'", strWhere, txtAbstractor.Text.Trim.Replace("'", "''"))
                    bFirst = True
                End If

                ' Parses a comma-separated list of IDs and ranges into OR-joined conditions on
                ' Abstracts.AbsRefID. For example, "5,10-20,30" gives " (Abstracts.AbsRefID = 5)
                ' or (Abstracts.AbsRefID between 10 AND 20) or (Abstracts.AbsRefID = 30)". Blank
                ' text adds no condition.
                If chkbyAbstractID.Checked Then
                    If txtAbstractID.Text.Trim.Length > 0 Then
                        iCount = 0
                        iPos = 0
                        ' Parentheses and brackets are refused before parsing, and the format hint
                        ' is shown instead.
                        If txtAbstractID.Text.IndexOf("(") >= 0 Or txtAbstractID.Text.IndexOf("[") >= 0 Then
                            MessageBox.Show(My.Resources.AbsIDFormatInfo, "AbstractID", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
' Each pass takes one segment starting at iCount; iPos keeps the position of the last comma found.
Loop1:
                        'Checking comma
                        If txtAbstractID.Text.IndexOf(",", iCount) >= 0 Then
                            ' The segment runs from iCount up to the next comma, and iCount moves
                            ' past that comma; with "5,10-20,30" the first pass takes "5" and sets
                            ' iCount to 2.
                            iPos = txtAbstractID.Text.IndexOf(",", iCount)
                            strCurr = txtAbstractID.Text.Substring(iCount, iPos - iCount)
                            iCount = iPos + 1
                            ' A hyphen makes the segment a range: the text before it is the low
                            ' bound, the text after it the high bound. For "10-20", strCurrID is
                            ' "10" and strPrevID is "20".
                            If strCurr.IndexOf("-") >= 0 Then
                                iRefPos = strCurr.IndexOf("-")
                                strCurrID = strCurr.Substring(0, iRefPos)
                                If strCurr.IndexOf(",", iRefPos) >= 0 Then
                                    iSubPos = strCurr.IndexOf(",", iRefPos)
                                Else
                                    iSubPos = iRefPos
                                End If
                                strPrevID = strCurr.Substring(iSubPos + 1)
                                ' Both bounds must be numeric after trimming, or the hint is shown
                                ' and the whole selection stops without querying.
                                If Not IsNumeric(strPrevID.Trim) Or Not IsNumeric(strCurrID.Trim) Then
                                    MessageBox.Show(My.Resources.AbsIDFormatInfo, "Abstract ID range", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                                If String.IsNullOrEmpty(sFilters) Then
                                    sFilters = String.Format(" (Abstracts.AbsRefID between {0} AND {1})", strCurrID.Trim, strPrevID.Trim)
                                Else
                                    sFilters = String.Format("{0} or (Abstracts.AbsRefID between {1} AND {2})", sFilters, strCurrID.Trim, strPrevID.Trim)
                                End If
                            Else
                                ' A segment with no hyphen is one ID and becomes an equality test.
                                If Not IsNumeric(strCurr.Trim) Then
                                    MessageBox.Show(My.Resources.AbsIDFormatInfo, "Abstract ID range", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                                If String.IsNullOrEmpty(sFilters) Then
                                    sFilters = String.Format(" (Abstracts.AbsRefID = {0})", strCurr.Trim)
                                Else
                                    sFilters = String.Format("{0} or (Abstracts.AbsRefID = {1})", sFilters, strCurr.Trim)
                                End If
                            End If
                        Else
                            ' No comma remains, so this is the final segment, or the whole text
                            ' when it has no comma at all.
                            If txtAbstractID.Text.IndexOf("-", iCount) >= 0 Then
                                ' iPos still 0 means no comma was ever found, so the whole text is
                                ' the range; otherwise the text after the last comma is used. With
                                ' "5,10-20", iPos is 1 and strCurrID becomes "10-20".
                                If iPos = 0 Then
                                    strCurrID = txtAbstractID.Text
                                Else
                                    strCurrID = txtAbstractID.Text.Substring(iPos + 1)
                                End If

                                ' Here the text before the hyphen is split into strPrevID and is
                                ' the low bound, so the names are the other way round from the
                                ' comma branch while the BETWEEN order stays low then high.
                                If strCurrID.IndexOf("-") >= 0 Then
                                    iRefPos = strCurrID.IndexOf("-")
                                    strPrevID = strCurrID.Substring(0, iRefPos)
                                    strCurrID = strCurrID.Substring(iRefPos + 1)
                                    If Not IsNumeric(strPrevID.Trim) Or Not IsNumeric(strCurrID.Trim) Then
                                        MessageBox.Show(My.Resources.AbsIDFormatInfo, "Abstract ID range", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                    If String.IsNullOrEmpty(sFilters) Then
                                        sFilters = String.Format(" (Abstracts.AbsRefID between {0} AND {1})", strPrevID.Trim, strCurrID.Trim)
                                    Else
                                        sFilters = String.Format("{0} or (Abstracts.AbsRefID between {1} AND {2})", sFilters, strPrevID.Trim, strCurrID.Trim)
                                    End If
                                Else
                                    strPrevID = txtAbstractID.Text.Substring(0, iRefPos)
                                    If String.IsNullOrEmpty(sFilters) Then
                                        sFilters = String.Format(" (Abstracts.AbsRefID between {0} AND {1})", strCurrID.Trim, strPrevID.Trim)
                                    Else
                                        sFilters = String.Format("{0} or (Abstracts.AbsRefID between {1} AND {2})", sFilters, strCurrID.Trim, strPrevID.Trim)
                                    End If
                                End If
                            Else
                                ' The final segment without a hyphen is the rest of the text from
                                ' iCount; for "...,30" that is "30".
                                strCurrID = txtAbstractID.Text.Substring(iCount, txtAbstractID.Text.Length - iCount).Trim
                                If Not IsNumeric(strCurrID) Then
                                    MessageBox.Show(My.Resources.AbsIDFormatInfo, "Abstract ID range", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                                If String.IsNullOrEmpty(sFilters) Then
                                    sFilters = String.Format(" (Abstracts.AbsRefID = {0})", strCurrID.Trim)
                                Else
                                    sFilters = String.Format("{0} or (Abstracts.AbsRefID = {1})", sFilters, strCurrID.Trim)
                                End If
                            End If
                            ' Pushes iCount past the end so the loop test below fails and parsing
                            ' stops.
                            iCount = txtAbstractID.Text.Length + 1
                        End If

                        ' Loops while unread characters remain. A trailing comma, as in "5,",
                        ' leaves iCount at the text length, so no empty segment is parsed.
                        If iCount <= txtAbstractID.Text.Length - 1 Then GoTo Loop1
                        If bFirst Then strWhere = String.Format("{0} AND", strWhere)
                        ' The OR list is wrapped in one pair of parentheses so it binds as a
                        ' single condition against the AND-joined filters.
                        strWhere = String.Format("{0}({1})", strWhere, sFilters)
                        bFirst = True
                    End If

                End If

                ' Index 0 is the "none" item added in PrintAbstracts_Load, so only a real project
                ' adds a filter. The project ID names a flag column; for example ID 3 gives
                ' PROJECT3 = 1.
                If cboProjects.SelectedIndex > 0 Then
                    ExportType = String.Format("{0}7,", ExportType)
                    If bFirst Then strWhere = String.Format("{0} AND", strWhere)
                    strWhere = String.Format("{0} PROJECT{1} = 1", strWhere, cboProjects.SelectedItem.Value)
                    bFirst = True
                End If

                ' Limits the selection to abstracts with no offload date; the checkbox handlers
                ' keep this and the offload-date filter from both being checked.
                If chkExportonlyunexported.Checked Then
                    ExportType = String.Format("{0}1,", ExportType)
                    If bFirst Then strWhere = String.Format("{0} AND", strWhere)
                    strWhere = String.Format("{0}(DATEOFFLOADED IS NULL)", strWhere)
                    bFirst = True
                End If
            End If
            ' Drops the trailing comma from the code list, so "8,2,4," becomes "8,2,4".
            If ExportType.Length > 1 Then ExportType = ExportType.Substring(0, ExportType.Length - 1)

            ' The dictionary table supplies the column layout, and objDT lists the display's
            ' fields that GetAbstractForExport and GeneratePrintFile work from.
            dtAbsID = GlobalVariables.objDBManager.ReadAbstractsForExport(strWhere, String.Empty)
            objAbstract = GlobalVariables.objDBManager.GetPrintDictionary(GlobalVariables.objApp.DictionaryTable, GlobalVariables.g_lDisplayID)
            objDT = GlobalVariables.objDisplayHandler.GetPrintDataTable(GlobalVariables.g_lDisplayID, False)

            ' For each selected ID, a new row of the dictionary table is passed to
            ' GetAbstractForExport together with objDT and then appended to objAbstract.
            For Each myDR As DataRow In dtAbsID.Rows
                objAbstracts = objAbstract.NewRow
                GlobalVariables.objDBManager.GetAbstractForExport(CType(myDR("AbsRefID"), Long), objAbstracts, objDT)
                objAbstract.Rows.Add(objAbstracts)
                iRowCount += 1
                ' Percent done, rounded to a whole number: 3 of 8 gives 37.5, which the conversion
                ' to Long rounds to 38. The loop body only runs when there are rows, so the count
                ' is never zero here.
                Dim myProgress As Integer = CType(((iRowCount / dtAbsID.Rows.Count) * 100), Long) \ 1
                My.Forms.AbstractPlusMDI.ProgressBar.Value = myProgress
                My.Application.DoEvents()
            Next
            With My.Forms.AbstractPlusMDI
                ' Print stays disabled when nothing matched, so GeneratePrintFile is not reached
                ' from btnPrint with an empty set.
                Select Case dtAbsID.Rows.Count
                    Case 0
                        .tsStatus.Text = " " & My.Resources.NoAbstractsSelected
                        btnPrint.Enabled = False
                    Case 1
                        .tsStatus.Text = " " & My.Resources.OneAbstractSelected
                        btnPrint.Enabled = True
                    Case Is > 1
                        .tsStatus.Text = String.Format(" {0} {1}", CStr(dtAbsID.Rows.Count), My.Resources.AbstractsSelected)
                        btnPrint.Enabled = True
                End Select
                .ProgressBar.Value = 0
                .Cursor = Cursors.Default
            End With
            ' Confirms the count and points the user to the print step; no print rows exist until
            ' Print is clicked.
            MessageBox.Show(CStr(dtAbsID.Rows.Count) & " Abstract(s) selected" & vbCrLf & "Please click on Print Preview to proceed for printing", "Print Abstracts", MessageBoxButtons.OK)
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\PrintAbstracts.btnSelect_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Flattens objAbstract into print rows: one row per abstract for each field in objDT, with
    ''' section number, running sequence, patient name, hospital, label and a display value. It
    ''' clears the previous print records first and saves the new table at the end.
    ''' </summary>
    Private Sub GeneratePrintFile()
        Dim strSection As String = String.Empty
        ' With Resume Next, any runtime error in a lookup or a parse moves on to the next
        ' statement instead of ending the run, so one bad value does not stop the other rows.
        On Error Resume Next
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim strCurr As String
        Dim objPrint As DataTable
        Dim objPrint1 As DataRow
        With My.Forms.AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelGeneratingPrint
            .ProgressBar.Visible = True
            .ProgressBar.Value = 0
        End With
        My.Application.DoEvents()
        ' Old print records are removed before new ones are saved, so the report only sees this
        ' run.
        GlobalVariables.objDBManager.DeletePrintRecords()
        objPrint = General.BuildPrintEntryTable()
        For Each myRowAbst As DataRow In objAbstract.Rows
            I = I + 1
            For Each objColPr As DataRow In objDT.Rows
                ' ABSREFID in the ADDED section is skipped, so it gets no print row of its own.
                If objColPr("FieldName").ToString.ToUpper = "ABSREFID" And String.Format("{0}", objColPr("FieldSection")) = "ADDED" Then
                    Continue For
                End If
                ' J counts section changes over the whole run and is not reset per abstract. With
                ' sections A, A, B for two abstracts, Num runs 1, 1, 2, 3, 3, 4, while K runs 1 to
                ' 6.
                If String.Format("{0}", objColPr("FieldSection")) <> strSection Then
                    J += 1
                    strSection = String.Format("{0}", objColPr("FieldSection"))
                End If
                K += 1
                objPrint1 = objPrint.NewRow
                objPrint1.Item("Num") = J
                objPrint1.Item("seq") = K
                objPrint1.Item("Section") = String.Format("{0}", objColPr("FieldSection"))
                objPrint1.Item("AbsRefID") = myRowAbst("AbsRefID")
                ' Name is printed as "LastName, FirstName".
                objPrint1.Item("Name") = String.Format("{0}, {1}", myRowAbst("LastName"), myRowAbst("FirstName"))
                objPrint1.Item("RepHosp") = myRowAbst("RepHosp")
                objPrint1.Item("Label") = objColPr("FieldLabel")
                ' Fields with a known lookup print as "code - description"; PSITE puts the
                ' description in parentheses.
                Select Case objColPr("FieldName").ToString.ToUpper
                    Case "HISTTYPEICDO2"
                        strCurr = GlobalVariables.objLookupHandler.GetHistTypeICDO2Desc(myRowAbst.Item("HISTTYPEICDO2").ToString.ToUpper, myRowAbst.Item("BehaviorICDO2").ToString.ToUpper)
                        objPrint1.Item("Value") = String.Format("{0} - {1}", myRowAbst.Item("HISTTYPEICDO2"), strCurr)
                    Case "HISTTYPEICDO3"
                        strCurr = GlobalVariables.objLookupHandler.GetHistTypeICDO3Desc(myRowAbst.Item("HISTTYPEICDO3").ToString.ToUpper, myRowAbst.Item("BehaviorICDO3").ToString.ToUpper)
                        objPrint1.Item("Value") = String.Format("{0} - {1}", myRowAbst.Item("HISTTYPEICDO3"), strCurr)
                    Case "DXCOUNTY"
                        strCurr = GlobalVariables.objLookupHandler.GetCountyDesc(myRowAbst.Item("DXCOUNTY").ToString.ToUpper, myRowAbst.Item("DXState").ToString.ToUpper)
                        objPrint1.Item("Value") = String.Format("{0} - {1}", myRowAbst.Item("DXCOUNTY"), strCurr)
                    Case "CURRCOUNTY"
                        strCurr = GlobalVariables.objLookupHandler.GetCountyDesc(myRowAbst.Item("CURRCOUNTY").ToString.ToUpper, myRowAbst.Item("CurrState").ToString.ToUpper)
                        objPrint1.Item("Value") = String.Format("{0} - {1}", myRowAbst.Item("CURRCOUNTY"), strCurr)
                    Case "DX_COUNTRY"
                        strCurr = GlobalVariables.objLookupHandler.GetDPCountry(myRowAbst.Item("DX_COUNTRY").ToString.ToUpper)
                        objPrint1.Item("Value") = String.Format("{0} - {1}", myRowAbst.Item("DX_COUNTRY"), strCurr)
                    Case "PSITE"
                        strCurr = GlobalVariables.objLookupHandler.GetPSite(myRowAbst.Item("PSITE").ToString.ToUpper)
                        objPrint1.Item("Value") = String.Format("{0} - ({1})", myRowAbst.Item("PSITE"), strCurr)
                    Case "CURR_COUNTRY"
                        strCurr = GlobalVariables.objLookupHandler.GetDPCountry(myRowAbst.Item("CURR_COUNTRY").ToString.ToUpper)
                        objPrint1.Item("Value") = String.Format("{0} - {1}", myRowAbst.Item("CURR_COUNTRY"), strCurr)
                    Case "DTHPLACE"
                        strCurr = GlobalVariables.objLookupHandler.GetDPCountry(myRowAbst.Item("DTHPLACE").ToString.ToUpper)
                        objPrint1.Item("Value") = String.Format("{0} - {1}", myRowAbst.Item("DTHPLACE"), strCurr)
                    Case "BPCODE"
                        strCurr = GlobalVariables.objLookupHandler.GetBPCountry(myRowAbst.Item("BPCODE").ToString.ToUpper)
                        objPrint1.Item("Value") = String.Format("{0} - {1}", myRowAbst.Item("BPCODE"), strCurr)
                    Case "SEX"
                        strCurr = GlobalVariables.objLookupHandler.GetSex(myRowAbst.Item("SEX").ToString.ToUpper)
                        objPrint1.Item("Value") = String.Format("{0} - {1}", myRowAbst.Item("SEX"), strCurr)
                    ' Surgery fields need both primary site and ICD-O-3 histology;
                    ' SurgeryTable_SiteLookup picks the site table and GetSiteSp describes the
                    ' code. Without both values, no value is set for this field.
                    Case "RXSUMSURGPSITE", "RXHSURGPSITE"
                        Dim sFieldNo As String = String.Empty
                        If Not String.IsNullOrEmpty(myRowAbst.Item("PSite").ToString) And Not String.IsNullOrEmpty(myRowAbst.Item("HISTTYPEICDO3").ToString) Then
                            sFieldNo = General.SurgeryTable_SiteLookup(myRowAbst.Item("PSite").ToString, myRowAbst.Item("HISTTYPEICDO3").ToString)
                            Dim strField As String = CType(objColPr("FieldName"), String)
                            strCurr = GlobalVariables.objLookupHandler.GetSiteSp(sFieldNo, myRowAbst.Item(strField))
                            objPrint1.Item("Value") = String.Format("{0} - {1}", myRowAbst.Item(strField), strCurr)
                        End If
                    Case Else
                        Dim strFlNm As String = CStr(objColPr("FieldName"))
                        ' Justify code "D" marks a date field. The stored text is read as year in
                        ' characters 0-3, curDay in characters 4-5 and curMnth in characters 6-7.
                        ' A part that parses to zero becomes "0".
                        If objColPr("FieldJustify").ToString.ToUpper = "D" Then
                            Dim curMnth As String = "0"
                            Dim curDay As String = "0"
                            Dim curYear As String = "0"
                            If myRowAbst.Item(strFlNm).ToString.Length > 4 Then
                                curDay = IIf(Integer.Parse(myRowAbst.Item(strFlNm).ToString.Trim.Substring(4, 2)) > 0, myRowAbst.Item(strFlNm).ToString.Trim.Substring(4, 2), "0")
                            End If
                            If myRowAbst.Item(strFlNm).ToString.Length > 6 Then
                                curMnth = IIf(Integer.Parse(myRowAbst.Item(strFlNm).ToString.Trim.Substring(6, 2)) > 0, myRowAbst.Item(strFlNm).ToString.Trim.Substring(6, 2), "0")
                            End If
                            If myRowAbst.Item(strFlNm).ToString.Length > 3 Then
                                curYear = IIf(Integer.Parse(myRowAbst.Item(strFlNm).ToString.Trim.Substring(0, 4)) > 0, myRowAbst.Item(strFlNm).ToString.Trim.Substring(0, 4), "0")
                            End If
                            If curYear Is Nothing Then curYear = "0"
                            If curDay Is Nothing Then curDay = "0"
                            If curMnth Is Nothing Then curMnth = "0"
                            ' A date is only formatted when a four-character year was found;
                            ' otherwise the row keeps whatever Value the new row held.
                            If curYear.Trim.Length = 4 Then
                                objPrint1.Item("Value") = General.FormatDatesforReportTitles(curDay, curMnth, curYear)
                                Dim dtattr As String = objPrint1.Item("Value").ToString
                                ' Month "00" blanks both day and month in the formatted text, and
                                ' day "00" alone blanks just the day; the positions come from
                                ' General.GetMonthIndex and GetDayIndex.
                                If (dtattr.Substring(General.GetMonthIndex, 2) = "00") And (dtattr.Substring(General.GetDayIndex, 2) = "00") Or (dtattr.Substring(General.GetMonthIndex, 2) = "00") Then
                                    dtattr = General.StringReplaceAtIndex(dtattr, "  ", General.GetDayIndex, 2)
                                    dtattr = General.StringReplaceAtIndex(dtattr, "  ", General.GetMonthIndex, 2)
                                ElseIf (dtattr.Substring(General.GetDayIndex, 2) = "00") Then
                                    dtattr = General.StringReplaceAtIndex(dtattr, "  ", General.GetDayIndex, 2)
                                End If
                                objPrint1.Item("Value") = dtattr
                            End If
                        Else
                            ' Fields with prompting value "49" are described through objCStage by
                            ' field number; field numbers 3030, 3040 and 3050 print their raw
                            ' value in upper case with no description.
                            If objColPr("PromptingValue") & String.Empty = "49" Then
                                If objColPr("FieldNumber") = "3030" Or objColPr("FieldNumber") = "3040" Or objColPr("FieldNumber") = "3050" Then
                                    objPrint1.Item("Value") = myRowAbst.Item(strFlNm).ToString.ToUpper
                                Else
                                    strCurr = GlobalVariables.objCStage.GetCSDescription(CInt(objColPr("FieldNumber")), myRowAbst.Item(strFlNm).ToString)
                                    objPrint1.Item("Value") = String.Format("{0} - {1}", myRowAbst.Item(strFlNm).ToString.ToUpper, strCurr)
                                End If
                            Else
                                Dim sFieldNo As String = String.Empty
                                ' Prompting type "T" takes the table number from PromptingValue;
                                ' anything in parentheses wins, so "XYZ(7)" gives "7".
                                If objColPr("FieldPrompting").ToString = "T" Then
                                    sFieldNo = CType(objColPr("PromptingValue"), String)
                                    If sFieldNo.IndexOf("(") >= 0 Then
                                        sFieldNo = sFieldNo.Substring(sFieldNo.IndexOf("(") + 1)
                                        sFieldNo = sFieldNo.Replace(")", String.Empty)
                                    End If
                                End If

                                If Not String.IsNullOrEmpty(sFieldNo) Then
                                    strCurr = GlobalVariables.objLookupHandler.GetSiteSp(sFieldNo, CStr(myRowAbst.Item(strFlNm)))
                                    objPrint1.Item("Value") = String.Format("{0} - {1}", myRowAbst.Item(strFlNm), strCurr)
                                Else
                                    ' The field named by the SocialField resource is zero-padded
                                    ' to nine digits and grouped 3-2-4; "12345" prints as
                                    ' "000-01-2345".
                                    If strFlNm.ToString.ToUpper = My.Resources.SocialField Then
                                        strCurr = CStr(myRowAbst.Item(strFlNm))
                                        strCurr = strCurr.PadLeft(9, "0"c)
                                        objPrint1.Item("Value") = String.Format("{0}-{1}-{2}", strCurr.Substring(0, 3), strCurr.Substring(3, 2), strCurr.Substring(5, 4))
                                    Else
                                        objPrint1.Item("Value") = myRowAbst.Item(strFlNm)
                                    End If
                                End If
                            End If
                        End If
                End Select

                ' Single quotes in every value are doubled before saving, so "it's" is stored as
                ' "it''s".
                objPrint1.Item("Value") = objPrint1.Item("Value").ToString.Replace("'", "''")
                objPrint.Rows.Add(objPrint1)
            Next
            ' Progress is counted per abstract, not per field row.
            Dim myProgress As Integer = CType(((I / objAbstract.Rows.Count) * 100), Long) \ 1
            My.Forms.AbstractPlusMDI.ProgressBar.Value = myProgress
            My.Application.DoEvents()
        Next
        ' The whole table is saved in one call after all abstracts are processed; Print is enabled
        ' again afterwards.
        GlobalVariables.objDBManager.SavePrintRecord(objPrint)
        btnPrint.Enabled = True
        With My.Forms.AbstractPlusMDI
            .ProgressBar.Value = 0
            .tsStatus.Text = My.Resources.StatusLabelPrintGenerated
            .Cursor = Cursors.Default
        End With
    End Sub

    ''' <summary>
    ''' Prints just the abstract in GlobalVariables.g_iSelectedAbstract, without using the filters.
    ''' It reloads objAbstract and objDT itself, adds that one row, generates the print rows, and
    ''' configures the same report as btnPrint_Click.
    ''' </summary>
    Public Sub PrintCurrent()
        Try
            With My.Forms.AbstractPlusMDI
                .Cursor = Cursors.WaitCursor
                .tsStatus.Text = My.Resources.StatusLabelPreparePrint
                .ProgressBar.Value = 0
                My.Application.DoEvents()
                GlobalVariables.objDBManager.DeletePrintRecords()
                objAbstract = GlobalVariables.objDBManager.GetPrintDictionary(GlobalVariables.objApp.DictionaryTable, GlobalVariables.g_lDisplayID)
                objDT = GlobalVariables.objDisplayHandler.GetPrintDataTable(GlobalVariables.g_lDisplayID, False)

                ' Same row-building step as in btnSelect_Click, but for the single selected ID.
                objAbstracts = objAbstract.NewRow
                GlobalVariables.objDBManager.GetAbstractForExport(GlobalVariables.g_iSelectedAbstract, objAbstracts, objDT)
                objAbstract.Rows.Add(objAbstracts)

                GeneratePrintFile()
                .tsStatus.Text = String.Empty
                .Cursor = Cursors.Default
                My.Application.DoEvents()
            End With
            ' Same report settings as btnPrint_Click, so both paths give the same layout over
            ' PrtFile.
            With GlobalVariables.g_ReportsGenerator
                .bDBAudit = False
                .strCaption = GlobalVariables.objEdset.Name
                .strHeader = My.Resources.ReportPrintAbstractReportFooter1 & GlobalVariables.objEdset.Name & My.Resources.ReportPrintAbstractReportFooter2
                .strReportName = String.Format("{0}\{1}", GlobalVariables.objAppConfig.ReportTempaltePath, My.Resources.ReportPrintAbstractReport)
                .strFullReportName = My.Resources.ReportPrintAbstractReport
                .strSQL = "SELECT * FROM PrtFile "
                .ConfigureReports()
            End With

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\PrintAbstracts.PrintCurrent", ex.Message, True)
            ' Unlike the button handlers, errors here are logged and shown to the user, not
            ' rethrown.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Typing a hospital checks its filter and clearing the text unchecks it; the checkbox handler
    ''' then unchecks "all abstracts".
    ''' </summary>
    Private Sub txtHosp_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHosp.TextChanged
        If txtHosp.Text.Length > 0 Then
            chkbyHosp.Checked = True
        Else
            chkbyHosp.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the abstract ID box: any text turns the ID filter on.
    ''' </summary>
    Private Sub txtAbstractID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAbstractID.TextChanged
        If txtAbstractID.Text.Length > 0 Then
            chkbyAbstractID.Checked = True
        Else
            chkbyAbstractID.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the abstractor box.
    ''' </summary>
    Private Sub txtAbstractor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAbstractor.TextChanged
        If txtAbstractor.Text.Length > 0 Then
            chkbyAbstractor.Checked = True
        Else
            chkbyAbstractor.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' After closing, focus goes back to the MDI parent.
    ''' </summary>
    Private Sub PrintAbstracts_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        MyBase.Dispose()
        My.Forms.AbstractPlusMDI.Focus()
    End Sub

    Private Sub PrintAbstracts_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The MDI window is refreshed while this form is still closing.
        Main.RefreshMDI()
    End Sub

    ''' <summary>
    ''' Sets both date ranges to run from 1 January of the current year to today, and fills the
    ''' project list with a "none" item at index 0 followed by each project.
    ''' </summary>
    Private Sub PrintAbstracts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objDTProjects As DataTable = GlobalVariables.objDisplayHandler.GetProjects.Tables(0)
        Dim objID As ListItem
        Dim xdate As Date = Date.Today

        Try
            dtFromCreate.Value = CType("01/01/" & DateAndTime.Year(xdate), Date)
            dtToCreate.Value = xdate
            dtFromOffLoad.Value = CType("01/01/" & DateAndTime.Year(xdate), Date)
            dtToOffload.Value = xdate

            ' The "none" item has value 0 and sits at index 0, which btnSelect_Click reads as no
            ' project filter.
            objID = New ListItem
            objID.Text = My.Resources.ListItemNone
            objID.Value = 0
            cboProjects.Items.Add(objID)
            For Each myRow As DataRow In objDTProjects.Rows
                With cboProjects.Items
                    objID = New ListItem
                    objID.Text = CStr(myRow("projectname"))
                    ' The project ID is kept as the item value and later becomes part of the
                    ' PROJECT column name in the filter.
                    objID.Value = CStr(myRow("projectID"))
                    cboProjects.Items.Add(objID)
                End With
            Next
            cboProjects.SelectedIndex = 0
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\PrintAbstracts.PrintAbstracts_Load", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The offload-date range excludes both "only unexported" and "all abstracts", then moves focus
    ''' to its From date.
    ''' </summary>
    Private Sub chkPrevious_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPrevious.CheckedChanged
        If chkPrevious.Checked Then
            chkExportonlyunexported.Checked = False
            chkAllAbstracts.Checked = False
            dtFromOffLoad.Focus()
        End If
    End Sub

    ''' <summary>
    ''' "Only unexported" and the offload-date range exclude each other, and either one clears "all
    ''' abstracts".
    ''' </summary>
    Private Sub chkExportonlyunexported_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExportonlyunexported.CheckedChanged
        If chkExportonlyunexported.Checked Then
            chkPrevious.Checked = False
            chkAllAbstracts.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Choosing all abstracts clears every other filter checkbox and text box. Clearing the text
    ''' boxes also fires their TextChanged handlers, which uncheck the matching filters again. The
    ''' project choice is left as it is.
    ''' </summary>
    Private Sub chkAllAbstracts_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllAbstracts.CheckedChanged
        If chkAllAbstracts.Checked Then
            chkbyAbstractID.Checked = False
            chkbyAbstractor.Checked = False
            chkbyDateCreated.Checked = False
            chkbyHosp.Checked = False
            chkExportonlyunexported.Checked = False
            chkPrevious.Checked = False
            txtAbstractID.Text = String.Empty
            txtAbstractor.Text = String.Empty
            txtHosp.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Any single filter being checked clears "all abstracts", so the two modes never stay on
    ''' together.
    ''' </summary>
    Private Sub chkbyAbstractID_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbyAbstractID.CheckedChanged
        If chkbyAbstractID.Checked Then
            chkAllAbstracts.Checked = False
        End If
    End Sub

    Private Sub chkbyAbstractor_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbyAbstractor.CheckedChanged
        If chkbyAbstractor.Checked Then
            chkAllAbstracts.Checked = False
        End If
    End Sub

    Private Sub chkbyDateCreated_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkbyDateCreated.CheckedChanged
        If chkbyDateCreated.Checked Then
            chkAllAbstracts.Checked = False
        End If
    End Sub

    Private Sub chkbyHosp_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkbyHosp.CheckedChanged
        If chkbyHosp.Checked Then
            chkAllAbstracts.Checked = False
        End If
    End Sub

End Class
