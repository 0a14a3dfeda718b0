Module PrintAuditReports
    ''' <summary>
    ''' Display field table shared by each Select routine and the Generate routine paired with it.
    ''' Each Create method must therefore run its Select step before its Generate step. For the
    ''' data-quality report, the rows of this table also carry the MajorErrors and MinorErrors
    ''' counts that SelectAuditDataQualityRecords writes and GenerateAuditDataQualityCounts reads.
    ''' </summary>
    Private objDT As DataTable
    ''' <summary>
    ''' Second copy of the audit display table. GetAuditForPrinting receives it together with objDT,
    ''' and nothing else in this module reads it.
    ''' </summary>
    Private objDTC As DataTable
    ''' <summary>
    ''' The eight dictionary tables from here through objAuditErrors get one appended row per
    ''' selected record, in dtAbsID order. GenerateAuditPrintFile and GenerateTumorPrintFile read
    ''' them by position with one shared counter, so row k of every table describes the same record.
    ''' </summary>
    Private objAbstracts As DataTable
    Private objAudits As DataTable
    Private objAuditComments As DataTable
    Private objReconcileComments As DataTable
    Private objClassifications As DataTable
    Private objDiscrepancys As DataTable
    Private objTypes As DataTable
    Private objAuditErrors As DataTable
    ''' <summary>
    ''' Rows for the record being loaded. They are created from the matching dictionary table and
    ''' filled by the database call before being appended. The Generate routines declare locals with
    ''' the same names, and those locals hide these fields inside them.
    ''' </summary>
    Private objAbstract As DataRow
    Private objAudit As DataRow
    Private objAuditComment As DataRow
    Private objReconcileComment As DataRow
    Private objClassification As DataRow
    Private objDiscrepancy As DataRow
    Private objType As DataRow
    Private objAuditError As DataRow
    ''' <summary>
    ''' WHERE and ORDER BY text for the record query. Each filter sorts by Namex, so dtAbsID,
    ''' Patients and the printed rows follow that order.
    ''' </summary>
    Private strWhere As String
    ''' <summary>
    ''' Records chosen for the current report. Its AbsRefID column drives every per-record lookup
    ''' below.
    ''' </summary>
    Private dtAbsID As DataTable
    ''' <summary>
    ''' Display ID from GetAuditDisplayID(2). The display table call and the dictionary call both
    ''' receive it, so they describe the same field set.
    ''' </summary>
    Private iDisplayID As Integer
    ''' <summary>
    ''' Overall share of field values without a major error. Only GenerateAuditDataQualityCounts
    ''' sets it, yet CallReportGenerator passes it for every report, so other reports receive
    ''' whatever value it last held (zero before any data-quality run).
    ''' </summary>
    Private dPercent As Double
    ''' <summary>
    ''' Audit count used as the denominator of the data-quality percentages. Only
    ''' CreateAuditDataQualityReport assigns it, and CallReportGenerator forwards it for every
    ''' report.
    ''' </summary>
    Private lAbsRecCount As Long
    ''' <summary>
    ''' Caption passed to the report generator. The Select routines set it from the first selected
    ''' record or from the CCR name, and CreateCasefindingReport looks it up directly.
    ''' </summary>
    Private sFacility As String
    ''' <summary>
    ''' Slot k holds the identifying details of row k of dtAbsID. The Generate routines read it
    ''' alongside the dictionary tables with the same index.
    ''' </summary>
    Private Patients() As PatientInfo
    ''' <summary>
    ''' Caption and count pairs gathered by GenerateCasefindingResults before they are saved for the
    ''' case-finding report.
    ''' </summary>
    Private AuditCaseResults() As AuditCaseResult

    ''' <summary>
    ''' Identifying text for one record. The tumor path fills all six fields. The audit path fills
    ''' only the name, SSN and MRN, and ReDim Preserve leaves any other values from an earlier run
    ''' in place.
    ''' </summary>
    Private Structure PatientInfo
        Public sName As String
        Public sSSN As String
        Public sMRN As String
        Public sAuditComment As String
        Public sReconcileComment As String
        Public sCaseSource As String
    End Structure

    ''' <summary>
    ''' One case-source caption with its record count.
    ''' </summary>
    Private Structure AuditCaseResult
        Public sCaption As String
        Public iTotal As Integer
    End Structure

    ''' <summary>
    ''' Results are saved before the facility lookup and the report call, so the report reads
    ''' freshly rebuilt records. bGraph only chooses between the graph template and the plain
    ''' template.
    ''' </summary>
    Public Sub CreateCasefindingReport(sTitle As String, sHeader As String, bGraph As Boolean)
        GenerateCasefindingResults()
        ' The case-finding report takes its facility from this direct lookup, not from a Select
        ' routine.
        sFacility = GlobalVariables.objDBManager.GetFacilityForAuditPrinting(GlobalVariables.dbConnection.Audit)
        If bGraph Then
            CallReportGenerator(My.Resources.ReportCasefindingPostGraph, sFacility, sTitle, sHeader)
        Else
            CallReportGenerator(My.Resources.ReportCasefinding, sFacility, sTitle, sHeader)
        End If
    End Sub

    ''' <summary>
    ''' The caller supplies the template name. The facility caption comes from SelectTumorRecords,
    ''' which must run before CallReportGenerator.
    ''' </summary>
    Public Sub CreateTumorsByPatientReport(sReportName As String)
        ' Keeps tumors with CaseFound = 2 that are counted as not reported, sorted by Namex.
        strWhere = "WHERE(CaseFound = 2 And CountAsNotReported = 1) ORDER BY Namex"
        dtAbsID = GlobalVariables.objDBManager.ReadTumorsForPrint(strWhere)
        ' With no matching rows, only a message is shown and no print records are deleted or
        ' rebuilt.
        If dtAbsID.Rows.Count > 0 Then
            SelectTumorRecords()
            GenerateTumorPrintFile()
            CallReportGenerator(sReportName, sFacility)
        Else
            MessageBox.Show(My.Resources.PrintMsg, My.Resources.PrintMsgTumorTitle,
                MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Builds the per-patient data-quality listing. bPost only chooses which of the two templates
    ''' is handed to the generator.
    ''' </summary>
    Public Sub CreateAuditByPatientReport(sTitle As String, sHeader As String, bPost As Boolean)
        ' Keeps completed audits (Completed '1' or '3') that have at least one audit error.
        strWhere = "WHERE AuditErrorCount > 0 AND Completed IN ('1','3') ORDER BY Namex"
        dtAbsID = GlobalVariables.objDBManager.ReadAuditsForPrint(strWhere)
        If dtAbsID.Rows.Count > 0 Then
            SelectAuditRecords()
            GenerateAuditPrintFile()
            If bPost Then
                CallReportGenerator(My.Resources.ReportPostDataQualityPatient, sFacility, sTitle, sHeader)
            Else
                CallReportGenerator(My.Resources.ReportDataQualityPatient, sFacility, sTitle, sHeader)
            End If
        Else
            MessageBox.Show(My.Resources.PrintMsg, My.Resources.PrintMsgAuditTitle,
                MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Builds per-field error counts over all completed audits and prints them as a table or a
    ''' graph.
    ''' </summary>
    Public Sub CreateAuditDataQualityReport(sTitle As String, sHeader As String, bGraph As Boolean)
        ' Unlike the per-patient report, this filter keeps completed audits with no errors as
        ' well, so every completed audit adds its ID to the count queries.
        strWhere = "WHERE Completed IN ('1','3') ORDER BY Namex"
        dtAbsID = GlobalVariables.objDBManager.ReadAuditsForPrint(strWhere)
        If dtAbsID.Rows.Count > 0 Then
            SelectAuditDataQualityRecords()
            ' Must be set before GenerateAuditDataQualityCounts, which divides by it for every
            ' field and for the overall percentage.
            lAbsRecCount = GlobalVariables.objDBManager.GetAuditCount()
            GenerateAuditDataQualityCounts(bGraph)
            If bGraph Then
                CallReportGenerator(My.Resources.ReportDataQualityGraph, sFacility, sTitle, sHeader)
            Else
                CallReportGenerator(My.Resources.ReportDataQuality, sFacility, sTitle, sHeader)
            End If
        Else
            MessageBox.Show(My.Resources.PrintMsg, My.Resources.PrintMsgDataQTitle,
                MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Fills the MajorErrors and MinorErrors columns of objDT, one row per audited field. Each
    ''' count is taken over every AbsRefID in dtAbsID, and the facility caption is set from the
    ''' first record.
    ''' </summary>
    Private Sub SelectAuditDataQualityRecords()
        Dim objAbstract As DataRow
        Dim iCnt As Integer = 0
        Dim strIDs As String
        Dim strClassifications As String = "Classifications"
        Dim strAuditErrors As String = "AuditErrors"

        ' Shows a wait cursor, a status text and an empty progress bar. DoEvents lets the main
        ' form repaint before the long loop blocks it.
        With AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelGetAuditRecReport
            .ProgressBar.Visible = True
            .ProgressBar.Value = 0
            My.Application.DoEvents()
        End With

        'GET AUDIT FIELDS
        iDisplayID = GlobalVariables.objDisplayHandler.GetAuditDisplayID(2)
        ' Here objDT comes from the data-count dictionary. Its rows need FieldName, APAbsTable,
        ' MajorErrors and MinorErrors columns, because the loop below reads and writes them.
        objDT = GlobalVariables.objDBManager.GetPrintDataCountDictionary(GlobalVariables.objApp.DictionaryTable, iDisplayID)
        strIDs = String.Empty
        ' Builds a comma-separated ID list. For example, IDs 101, 102 and 103 become "101, 102,
        ' 103". The facility is fetched once, while the list still holds only the first ID.
        For Each objAbstract In dtAbsID.Rows
            If Not String.IsNullOrEmpty(strIDs) Then
                strIDs = String.Format("{0}, {1}", strIDs, CStr(objAbstract.Item("AbsRefID")))
            Else
                strIDs = CStr(objAbstract.Item("AbsRefID"))
                If GlobalVariables.g_bCCRAudit Then
                    sFacility = GlobalVariables.g_strCCRName
                Else
                    sFacility = GlobalVariables.objDBManager.GetFacilityForAuditPrintingDataCounts(strIDs, GlobalVariables.dbConnection.Audit)
                End If
            End If
        Next
        ' Resets the counter used for progress, since the field loop below starts from zero.
        iCnt = 0

        ' Each field row picks the classification and error table pair that matches its APAbsTable
        ' value before querying counts.
        For Each objAbstract In objDT.Rows
            ' 1 and any unlisted value use the base tables, 2 uses the "_2" pair and 4 uses the
            ' "_3" pair. No case maps to 3.
            Select Case objAbstract.Item("APAbsTable")
                Case 1
                    strClassifications = "Classifications"
                    strAuditErrors = "AuditErrors"
                Case 2
                    strClassifications = "Classifications_2"
                    strAuditErrors = "AuditErrors_2"
                Case 4
                    strClassifications = "Classifications_3"
                    strAuditErrors = "AuditErrors_3"
                Case Else
                    strClassifications = "Classifications"
                    strAuditErrors = "AuditErrors"
            End Select
            ' Two queries per field, one for "Major" and one for "Minor". Both use the same field
            ' name, ID list and table pair, and the results are stored back on the objDT row.
            objAbstract.Item("MajorErrors") = GlobalVariables.objDBManager.GetAuditForPrintingDataCounts(
                CStr(objAbstract.Item("FieldName")), strIDs, strClassifications, strAuditErrors, "Major")
            objAbstract.Item("MinorErrors") = GlobalVariables.objDBManager.GetAuditForPrintingDataCounts(
                CStr(objAbstract.Item("FieldName")), strIDs, strClassifications, strAuditErrors, "Minor")
            iCnt += 1
            ' Progress is the share of fields done. For example, 3 of 12 fields gives CInt(0.25 *
            ' 100) = 25.
            AbstractPlusMDI.ProgressBar.Value = CInt((iCnt / objDT.Rows.Count) * 100)
            My.Application.DoEvents()
        Next

        ' Restores the status area and cursor that were set at the start of the routine.
        With AbstractPlusMDI
            .tsStatus.Text = My.Resources.StatusLabelGetAuditRecReportDone
            .ProgressBar.Value = 0
            .ProgressBar.Visible = False
            .Cursor = Cursors.Default
        End With
    End Sub

    ''' <summary>
    ''' Loads one printable row per selected tumor into objAbstracts and the matching identification
    ''' into Patients, both in dtAbsID order. GenerateTumorPrintFile later pairs them by index.
    ''' </summary>
    Private Sub SelectTumorRecords()
        Dim objRow As DataRow
        Dim iCnt As Integer = 0
        Dim strIDs As String
        Dim strLastName As String = String.Empty
        Dim strSSN As String = String.Empty
        Dim strMRN As String = String.Empty
        Dim strAuditComment As String = String.Empty
        Dim strReconcileComment As String = String.Empty
        Dim strCaseSource As String = String.Empty

        With AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelGetAuditRecReport
            .ProgressBar.Visible = True
            .ProgressBar.Value = 0
            My.Application.DoEvents()
        End With

        'GET AUDIT FIELDS
        iDisplayID = GlobalVariables.objDisplayHandler.GetAuditDisplayID(2)
        ' Display table of fields to print. Its FieldName, FieldSection, FieldLabel and prompting
        ' columns drive both the column list built here and the print rows built later.
        objDT = GlobalVariables.objDisplayHandler.GetTumorPrintDataTable(iDisplayID, False)
        objAbstracts = GlobalVariables.objDBManager.GetTumorPrintDictionary(iDisplayID)
        strIDs = String.Empty
        ' Here strIDs is a comma-separated list of the display's field names, not record IDs; the
        ' key is selected by GetTumorsForPrinting itself.
        For Each objRow In objDT.Rows
            ' The key column is left out of the list. The comparison is case-insensitive because
            ' both sides are uppercased.
            If objRow.Item("FieldName").ToString.ToUpper = "ABSREFID" Then Continue For
            If String.IsNullOrEmpty(strIDs) Then
                strIDs = CStr(objRow.Item("FieldName"))
            Else
                strIDs = String.Format("{0}, {1}", strIDs, objRow.Item("FieldName"))
            End If
        Next
        iCnt = 0
        ' ReDim Preserve sizes the array to indexes 0 through Count, one slot more than there are
        ' rows. Preserve keeps any values already in the slots.
        ReDim Preserve Patients(dtAbsID.Rows.Count)

        For Each objRow In dtAbsID.Rows
            ' The facility caption is taken from the first record only and used for the whole
            ' report.
            If iCnt = 0 Then
                sFacility = GlobalVariables.objDBManager.GetFacilityForTumorReport(CStr(objRow.Item("AbsRefID")), GlobalVariables.dbConnection.Audit)
            End If
            ' The six strings are not reset between records, so Patients(iCnt) gets whatever they
            ' hold after this call.
            GlobalVariables.objDBManager.GetPatientTumorInfo(CStr(objRow.Item("AbsRefID")),
                strLastName, strSSN, strMRN, strAuditComment, strReconcileComment, strCaseSource)
            With Patients(iCnt)
                .sName = strLastName
                .sSSN = strSSN
                .sMRN = strMRN
                .sAuditComment = strAuditComment
                .sReconcileComment = strReconcileComment
                .sCaseSource = strCaseSource
            End With

            ' NewRow gives a row with the dictionary's columns. The database call fills it for
            ' this AbsRefID using the field list, and it is then appended in the same order as
            ' Patients.
            objAbstract = objAbstracts.NewRow
            GlobalVariables.objDBManager.GetTumorsForPrinting(CLng(objRow.Item("AbsRefID")),
                strIDs, objDT, objAbstract)
            objAbstracts.Rows.Add(objAbstract)

            iCnt += 1
            ' Progress is the share of records done, computed after the counter advances. The last
            ' record therefore shows 100.
            AbstractPlusMDI.ProgressBar.Value = CInt((iCnt / dtAbsID.Rows.Count) * 100)
            My.Application.DoEvents()
        Next

        With AbstractPlusMDI
            .tsStatus.Text = My.Resources.StatusLabelGetAuditRecReportDone
            .ProgressBar.Value = 0
            .ProgressBar.Visible = False
            .Cursor = Cursors.Default
        End With
    End Sub

    ''' <summary>
    ''' Audit version of SelectTumorRecords. Each record is loaded into eight parallel dictionary
    ''' tables: abstract values, audit values, audit comments, reconcile comments, classifications,
    ''' discrepancies, types and audit errors. Patients gets the record's name, SSN and MRN.
    ''' </summary>
    Private Sub SelectAuditRecords()
        Dim objRow As DataRow
        Dim iCnt As Integer = 0
        Dim strIDs As String = String.Empty
        Dim strLastName As String = String.Empty
        Dim strSSN As String = String.Empty
        Dim strMRN As String = String.Empty

        With AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelGetAuditRecReport
            .ProgressBar.Visible = True
            .ProgressBar.Value = 0
            My.Application.DoEvents()
        End With

        'GET AUDIT FIELDS
        iDisplayID = GlobalVariables.objDisplayHandler.GetAuditDisplayID(2)
        ' The display table is loaded twice, once as objDT and once as objDTC. The two copies are
        ' separate objects passed together to GetAuditForPrinting.
        objDT = GlobalVariables.objDisplayHandler.GetAuditPrintDataTable(iDisplayID, False)
        objDTC = GlobalVariables.objDisplayHandler.GetAuditPrintDataTable(iDisplayID, False)
        ' Each of the eight dictionaries is fetched by its own call, so each is a separate table
        ' with the same columns and can receive its own row per record.
        objAbstracts = GlobalVariables.objDBManager.GetAuditPrintDictionary(GlobalVariables.objApp.DictionaryTable, iDisplayID)
        objAudits = GlobalVariables.objDBManager.GetAuditPrintDictionary(GlobalVariables.objApp.DictionaryTable, iDisplayID)
        objClassifications = GlobalVariables.objDBManager.GetAuditPrintDictionary(GlobalVariables.objApp.DictionaryTable, iDisplayID)
        objDiscrepancys = GlobalVariables.objDBManager.GetAuditPrintDictionary(GlobalVariables.objApp.DictionaryTable, iDisplayID)
        objTypes = GlobalVariables.objDBManager.GetAuditPrintDictionary(GlobalVariables.objApp.DictionaryTable, iDisplayID)
        objAuditErrors = GlobalVariables.objDBManager.GetAuditPrintDictionary(GlobalVariables.objApp.DictionaryTable, iDisplayID)
        objAuditComments = GlobalVariables.objDBManager.GetAuditPrintDictionary(GlobalVariables.objApp.DictionaryTable, iDisplayID)
        objReconcileComments = GlobalVariables.objDBManager.GetAuditPrintDictionary(GlobalVariables.objApp.DictionaryTable, iDisplayID)
        strIDs = String.Empty
        For Each objRow In objDT.Rows
            ' Leaves out the key, any field whose name starts with "TX", and LOCALTEXT.
            ' GenerateAuditPrintFile skips the same "TX" and LOCALTEXT fields, so both lists cover
            ' the same fields.
            If (objRow.Item("FieldName").ToString.ToUpper <> "ABSREFID") And
                (objRow.Item("FieldName").ToString.ToUpper.Substring(0, 2) <> "TX") And
                (objRow.Item("FieldName").ToString.ToUpper <> "LOCALTEXT") Then
                If String.IsNullOrEmpty(strIDs) Then
                    strIDs = CStr(objRow.Item("FieldName"))
                Else
                    strIDs = String.Format("{0}, {1}", strIDs, objRow.Item("FieldName"))
                End If
            End If
        Next
        iCnt = 0
        ' Same sizing as in SelectTumorRecords: Count plus one slots, with existing values kept.
        ReDim Preserve Patients(dtAbsID.Rows.Count)

        For Each objRow In dtAbsID.Rows
            ' For the first record only, the facility caption is taken from the CCR name when
            ' g_bCCRAudit is set, or looked up by that record's AbsRefID otherwise.
            If iCnt = 0 Then
                If GlobalVariables.g_bCCRAudit Then
                    sFacility = GlobalVariables.g_strCCRName
                Else
                    sFacility = GlobalVariables.objDBManager.GetFacilityForAuditPrintingDataCounts(CStr(objRow.Item("AbsRefID")), GlobalVariables.dbConnection.Audit)
                End If
            End If
            ' Only three strings are fetched here. The comment and case-source fields of Patients
            ' are not written on this path.
            GlobalVariables.objDBManager.GetPatientInfo(CStr(objRow.Item("AbsRefID")),
                strLastName, strSSN, strMRN)
            With Patients(iCnt)
                .sName = strLastName
                .sSSN = strSSN
                .sMRN = strMRN
            End With

            ' One new row per table for this record. A single GetAuditForPrinting call receives
            ' all eight along with objDT and objDTC.
            objAbstract = objAbstracts.NewRow
            objAudit = objAudits.NewRow
            objAuditComment = objAuditComments.NewRow
            objReconcileComment = objReconcileComments.NewRow
            objClassification = objClassifications.NewRow
            objDiscrepancy = objDiscrepancys.NewRow
            objType = objTypes.NewRow
            objAuditError = objAuditErrors.NewRow
            GlobalVariables.objDBManager.GetAuditForPrinting(CLng(objRow.Item("AbsRefID")), strIDs, objDT, objDTC,
                objAbstract, objAudit, objAuditComment, objReconcileComment, objClassification, objDiscrepancy, objType, objAuditError)
            ' The eight rows are appended together, which keeps every table the same length and
            ' aligned by position with Patients.
            objAbstracts.Rows.Add(objAbstract)
            objAudits.Rows.Add(objAudit)
            objAuditComments.Rows.Add(objAuditComment)
            objReconcileComments.Rows.Add(objReconcileComment)
            objClassifications.Rows.Add(objClassification)
            objDiscrepancys.Rows.Add(objDiscrepancy)
            objTypes.Rows.Add(objType)
            objAuditErrors.Rows.Add(objAuditError)

            iCnt += 1
            ' Progress is measured against the number of selected records.
            AbstractPlusMDI.ProgressBar.Value = CInt((iCnt / dtAbsID.Rows.Count) * 100)
            My.Application.DoEvents()
        Next

        With AbstractPlusMDI
            .tsStatus.Text = My.Resources.StatusLabelGetAuditRecReportDone
            .ProgressBar.Value = 0
            .ProgressBar.Visible = False
            .Cursor = Cursors.Default
        End With
    End Sub

    ''' <summary>
    ''' Turns the per-field counts on objDT into rows with SectionOrder 1 and ascending FieldOrder.
    ''' It saves them and then derives dPercent over every field and audit. lAbsRecCount must
    ''' already be set, and bGraph only changes the percentage scale.
    ''' </summary>
    Private Sub GenerateAuditDataQualityCounts(Optional ByVal bGraph As Boolean = False)
        Dim objAbstract As DataRow
        Dim objData As DataTable
        Dim iRowNumber As Integer
        Dim objNewRow As DataRow
        Dim iTotal As Integer
        Dim dErrors As Decimal

        With AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelGeneratingPrint
            .ProgressBar.Visible = True
            .ProgressBar.Value = 0
            My.Application.DoEvents()
        End With
        ' Earlier count records are removed first, so the saved table holds only this run's rows.
        GlobalVariables.objDBManager.DeleteAuditPrintDataCountRecords()
        objData = General.BuildAuditPrintDataQualityCountTable()
        iTotal = 0
        ' iRowNumber starts at zero, so FieldOrder runs 1, 2, 3 and so on in objDT row order,
        ' which also drives the progress bar.
        For Each objAbstract In objDT.Rows
            iRowNumber += 1
            objNewRow = objData.NewRow
            objNewRow.Item("SectionOrder") = 1
            objNewRow.Item("FieldOrder") = iRowNumber
            objNewRow.Item("Section") = String.Empty
            objNewRow.Item("FieldName") = objAbstract.Item("FieldName")
            objNewRow.Item("MajorCount") = objAbstract.Item("MajorErrors")
            ' Only positive major counts add to the total used for the overall percentage below.
            If objAbstract.Item("MajorErrors") > 0 Then
                iTotal += objAbstract.Item("MajorErrors")
            End If
            objNewRow.Item("MinorCount") = objAbstract.Item("MinorErrors")
            ' Share of audits without a major error for this field. For example, 200 audits with
            ' 10 major errors gives (200 - 10) / 200 = 0.95.
            dErrors = CDec((lAbsRecCount - objAbstract.Item("MajorErrors")) / lAbsRecCount)
            ' Graph templates receive a percentage and table templates a fraction. Rounded to
            ' three places, 0.95 is stored as 95.000 for a graph and as 0.950 otherwise.
            If bGraph Then
                objNewRow.Item("Percents") = (Decimal.Round(dErrors, 3) * 100)
            Else
                objNewRow.Item("Percents") = Decimal.Round(dErrors, 3)
            End If
            objData.Rows.Add(objNewRow)

            'PROGRESS
            AbstractPlusMDI.ProgressBar.Value = CInt((iRowNumber / objDT.Rows.Count) * 100)
            My.Application.DoEvents()
        Next

        ' All field rows are saved in one call after the loop.
        GlobalVariables.objDBManager.SaveAuditPrintDataCountRecords(objData)
        ' Overall share of field values free of major errors. For example, 200 audits, 50 fields
        ' and 100 major errors give (10000 - 100) / 10000 = 0.99.
        dPercent = CDbl(lAbsRecCount * objDT.Rows.Count - iTotal) / CDbl(lAbsRecCount * objDT.Rows.Count)

        ' The progress bar is reset here but stays visible until a later routine hides it.
        With AbstractPlusMDI
            .ProgressBar.Value = 0
            .tsStatus.Text = My.Resources.StatusLabelPrintGenerated
            .Cursor = Cursors.Default
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the case-finding result records. Each case-source lookup code is counted, every
    ''' returned caption and total is gathered, and each is saved with its share of the grand total.
    ''' </summary>
    Private Sub GenerateCasefindingResults()
        ' A statement that raises an error is skipped, and execution goes on with the next
        ' statement.
        On Error Resume Next
        Dim i As Integer
        Dim objAbstract As DataTable
        Dim objAbstractRow As DataRow
        Dim dtAbstract As DataTable
        Dim dtRow As DataRow
        Dim iCaseFindingTotal As Integer

        With AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelGeneratingPrint
            My.Application.DoEvents()
        End With

        ' Earlier case-finding results are removed first, so the saved set reflects this run only.
        GlobalVariables.objDBManager.DeleteAuditCasefindingResultsRecords()
        ' Each row of the CaseSource lookup supplies a code in the column named by
        ' ColumnHeaderLabelField.
        objAbstract = GlobalVariables.objLookupHandler.GetAuditLookups("CaseSource", GlobalVariables.dbConnection.AbsPlus, False)
        ' The array gets one slot more than there are lookup rows. Preserve keeps values from an
        ' earlier call in slots this run does not overwrite.
        ReDim Preserve AuditCaseResults(objAbstract.Rows.Count)
        i = 0
        iCaseFindingTotal = 0
        For Each objAbstractRow In objAbstract.Rows
            ' Lookup rows with an empty code are skipped and add nothing to the results.
            If Not String.IsNullOrEmpty(CStr(objAbstractRow.Item(My.Resources.ColumnHeaderLabelField))) Then
                dtAbstract = GlobalVariables.objDBManager.ReadCasefindingCaseSourceCounts(CStr(objAbstractRow.Item(My.Resources.ColumnHeaderLabelField)))
                ' A single code can return several count rows. Each row takes the next slot, so i
                ' counts rows returned, not lookup codes.
                For Each dtRow In dtAbstract.Rows
                    With AuditCaseResults(i)
                        .sCaption = CStr(dtRow.Item("caption"))
                        .iTotal = CInt(dtRow.Item("Total"))
                    End With
                    i += 1
                    ' Grand total across every returned row. It is the denominator for each saved
                    ' share.
                    iCaseFindingTotal += dtRow.Item("Total")
                Next
            End If
        Next

        i = 0
        ' Saves slots 0 through UBound - 1, which matches the number of lookup rows. Each share is
        ' total divided by grand total; for example, counts of 30 and 10 give 0.75 and 0.25.
        For i = 0 To UBound(AuditCaseResults) - 1
            With AuditCaseResults(i)
                GlobalVariables.objDBManager.SaveAuditCasefindingResultsRecords(
                    .sCaption, .iTotal, .iTotal / iCaseFindingTotal)
            End With
        Next

        With AbstractPlusMDI
            .tsStatus.Text = My.Resources.StatusLabelPrintGenerated
            .ProgressBar.Visible = False
            .Cursor = Cursors.Default
        End With
    End Sub

    ''' <summary>
    ''' Expands each record in objAbstracts into one print row per display field. Each row carries
    ''' the patient's details from Patients and the field's value formatted for reading, and the
    ''' whole set is saved once at the end.
    ''' </summary>
    Private Sub GenerateTumorPrintFile()
        Dim iCnt As Integer = 0
        Dim objAbstract As DataRow
        Dim objAudit As DataRow
        Dim objNewRow As DataRow
        Dim objData As DataTable
        Dim iSeq As Integer
        Dim iNum As Integer
        Dim strSection As String = String.Empty
        ' With this in force, a failing statement such as a lookup or Substring is skipped, and
        ' the row is still added with whatever columns were set.
        On Error Resume Next
        Dim strSSN As String
        Dim strTemp As String
        Dim strType As String
        Dim strField As String

        With AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelGeneratingPrint
            .ProgressBar.Visible = True
            .ProgressBar.Value = 0
            My.Application.DoEvents()
        End With
        ' Earlier print rows are removed first, so the report sees only this run's rows.
        GlobalVariables.objDBManager.DeleteAuditPrintRecords()
        objData = General.BuildAuditPrintEntryTable()
        iCnt = 0
        ' The outer loop visits the records in order. iCnt advances once per pass, so it indexes
        ' both Patients and objAbstracts.Rows for the current record.
        For Each objAbstract In objAbstracts.Rows
            For Each objAudit In objDT.Rows
                ' seq goes up whenever the section changes from the previous printed field,
                ' including across records. For example, sections A, A, B give 1, 1, 2, and the
                ' next record's A gives 3.
                If CStr(objAudit.Item("FieldSection") & String.Empty) <> strSection Then
                    iSeq += 1
                    strSection = CStr(objAudit.Item("FieldSection") & String.Empty)
                End If
                ' num is a running counter over every row written, and it is not reset per record.
                iNum += 1
                objNewRow = objData.NewRow
                objNewRow.Item("error") = String.Empty
                objNewRow.Item("seq") = iSeq
                objNewRow.Item("num") = iNum
                objNewRow.Item("Section") = CStr(objAudit.Item("FieldSection") & String.Empty)
                objNewRow.Item("Name") = Patients(iCnt).sName
                ' RepHosp comes from the abstract row of the current record.
                objNewRow.Item("RepHosp") = objAbstracts.Rows(iCnt).Item("RepHosp")
                objNewRow.Item("Label") = objAudit.Item("FieldLabel")
                objNewRow.Item("AuditComment") = Patients(iCnt).sAuditComment
                objNewRow.Item("ReconcileComment") = Patients(iCnt).sReconcileComment
                ' The stored SSN is split into 3-2-4 groups with hyphens.
                objNewRow.Item("SSN") = String.Format("{0}-{1}-{2}",
                    Patients(iCnt).sSSN.Substring(0, 3), Patients(iCnt).sSSN.Substring(3, 2),
                    Patients(iCnt).sSSN.Substring(5, 4))
                objNewRow.Item("MRN") = Patients(iCnt).sMRN
                objNewRow.Item("Auditor") = Patients(iCnt).sCaseSource
                ' The field name is uppercased before matching. Named fields get a code paired
                ' with a description; all other fields go through the generic branch.
                Select Case objAudit.Item("FieldName").ToString.ToUpper
                    Case "HISTTYPEICDO2"
                        ' The histology description lookup uses the matching behavior code as
                        ' well, and the value is printed as "code - description".
                        strTemp = GlobalVariables.objLookupHandler.GetHistTypeICDO2Desc(
                            objAbstracts.Rows(iCnt).Item("HISTTYPEICDO2").ToString.ToUpper, objAbstracts.Rows(iCnt).Item("BehaviorICDO2").ToString.ToUpper)
                        objNewRow.Item("Value") = String.Format("{0} - {1}",
                            objAbstracts.Rows(iCnt).Item("HISTTYPEICDO2"), strTemp)
                    Case "HISTTYPEICDO3"
                        strTemp = GlobalVariables.objLookupHandler.GetHistTypeICDO3Desc(
                            objAbstracts.Rows(iCnt).Item("HISTTYPEICDO3").ToString.ToUpper, objAbstracts.Rows(iCnt).Item("BehaviorICDO3").ToString.ToUpper)
                        objNewRow.Item("Value") = String.Format("{0} - {1}",
                            objAbstracts.Rows(iCnt).Item("HISTTYPEICDO3"), strTemp)
                    Case "DXCOUNTY'"
                        ' Both county branches pass the county code together with the state field
                        ' from the same record to GetCountyDesc.
                        strTemp = GlobalVariables.objLookupHandler.GetCountyDesc(
                            objAbstracts.Rows(iCnt).Item("DXCOUNTY").ToString.ToUpper, objAbstracts.Rows(iCnt).Item("DXState").ToString.ToUpper)
                        objNewRow.Item("Value") = String.Format("{0} - {1}",
                            objAbstracts.Rows(iCnt).Item("DXCOUNTY"), strTemp)
                    Case "CURRCOUNTY"
                        strTemp = GlobalVariables.objLookupHandler.GetCountyDesc(
                            objAbstracts.Rows(iCnt).Item("CURRCOUNTY").ToString.ToUpper, objAbstracts.Rows(iCnt).Item("CurrState").ToString.ToUpper)
                        objNewRow.Item("Value") = String.Format("{0} - {1}",
                            objAbstracts.Rows(iCnt).Item("CURRCOUNTY"), strTemp)
                    Case "DX_COUNTRY"
                        strTemp = GlobalVariables.objLookupHandler.GetDPCountry(
                            objAbstracts.Rows(iCnt).Item("DX_COUNTRY").ToString.ToUpper)
                        objNewRow.Item("Value") = String.Format("{0} - {1}",
                            objAbstracts.Rows(iCnt).Item("DX_COUNTRY"), strTemp)
                    Case "PSITE"
                        ' PSITE prints its description in parentheses, as "code - (description)".
                        strTemp = GlobalVariables.objLookupHandler.GetPSite(
                            objAbstracts.Rows(iCnt).Item("PSITE").ToString.ToUpper)
                        objNewRow.Item("Value") = String.Format("{0} - ({1})",
                             objAbstracts.Rows(iCnt).Item("PSITE"), strTemp)
                    Case "CURR_COUNTRY"
                        strTemp = GlobalVariables.objLookupHandler.GetDPCountry(
                            objAbstracts.Rows(iCnt).Item("CURR_COUNTRY").ToString.ToUpper)
                        objNewRow.Item("Value") = String.Format("{0} - {1}",
                             objAbstracts.Rows(iCnt).Item("CURR_COUNTRY"), strTemp)
                    Case "DTHPLACE"
                        strTemp = GlobalVariables.objLookupHandler.GetDPCountry(
                            objAbstracts.Rows(iCnt).Item("DTHPLACE").ToString.ToUpper)
                        objNewRow.Item("Value") = String.Format("{0} - {1}",
                            objAbstracts.Rows(iCnt).Item("DTHPLACE"), strTemp)
                    Case "BPCODE"
                        ' Birthplace uses GetBPCountry, while the diagnosis, current and death
                        ' place fields use GetDPCountry.
                        strTemp = GlobalVariables.objLookupHandler.GetBPCountry(
                            objAbstracts.Rows(iCnt).Item("BPCODE").ToString.ToUpper)
                        objNewRow.Item("Value") = String.Format("{0} - {1}",
                            objAbstracts.Rows(iCnt).Item("BPCODE"), strTemp)
                    Case "SEX"
                        ' objAbstract is the outer loop row, which is the same row as
                        ' objAbstracts.Rows(iCnt).
                        strTemp = GlobalVariables.objLookupHandler.GetSex(
                            objAbstract.Item("SEX").ToString.ToUpper)
                        objNewRow.Item("Value") = String.Format("{0} - {1}",
                            objAbstract.Item("SEX"), strTemp)
                    Case "RxSumSurgPSite", "RxHSurgPSite"
                        strType = String.Empty
                        ' The surgery lookup table is chosen from site and histology. When either
                        ' is empty, Value is left unset for this row.
                        If (Not String.IsNullOrEmpty(objAbstracts.Rows(iCnt).Item("PSITE").ToString)) And Not String.IsNullOrEmpty(objAbstracts.Rows(iCnt).Item("HISTTYPEICDO3").ToString) Then
                            strType = General.SurgeryTable_SiteLookup(objAbstracts.Rows(iCnt).Item("PSITE").ToString,
                                objAbstracts.Rows(iCnt).Item("HISTTYPEICDO3").ToString)
                            strField = CStr(objAudit.Item("FieldName"))
                            strTemp = GlobalVariables.objLookupHandler.GetSiteSp(strType, CStr(objAbstracts.Rows(iCnt).Item(strField)))
                            objNewRow.Item("Value") = String.Format("{0} - {1}", objAbstracts.Rows(iCnt).Item(strField), strTemp)
                        End If
                    Case Else
                        strField = CStr(objAudit.Item("FieldName"))
                        ' Date fields (FieldJustify "D") are stored as yyyymmdd. They are cut into
                        ' month (4,2), day (6,2) and year (0,4) and passed in that order.
                        If objAudit.Item("FieldJustify").ToString.ToUpper = "D" Then
                            objNewRow.Item("Value") = General.FormatDatesforReportTitles(
                           objAbstracts.Rows(iCnt).Item(strField).ToString.Substring(4, 2),
                           objAbstracts.Rows(iCnt).Item(strField).ToString.Substring(6, 2),
                           objAbstracts.Rows(iCnt).Item(strField).ToString.Substring(0, 4))
                        Else
                            ' Fields with PromptingValue "49" print the raw code in uppercase for
                            ' field numbers 3030, 3040 and 3050. Other field numbers add the
                            ' GetCSDescription text.
                            If (objAudit.Item("PromptingValue") & String.Empty = "49") Then
                                If (objAudit.Item("FieldNumber") = 3030) Or (objAudit.Item("FieldNumber") = 3040) Or (objAudit.Item("FieldNumber") = 3050) Then
                                    objNewRow.Item("Value") = objAbstracts.Rows(iCnt).Item(strField).ToString.ToUpper
                                Else
                                    strTemp = GlobalVariables.objCStage.GetCSDescription(CInt(objAudit.Item("FieldNumber")), CStr(objAbstracts.Rows(iCnt).Item(strField)))
                                    objNewRow.Item("Value") = String.Format("{0} - {1}", objAbstracts.Rows(iCnt).Item(strField).ToString.ToUpper, strTemp)
                                End If
                            Else
                                ' Fields with FieldPrompting "T" get a lookup table name from
                                ' their field number. Without a table name, the value falls
                                ' through to the SSN formatting or is printed as stored.
                                If objAudit.Item("FieldPrompting") = "T" Then
                                    strType = General.GetLookUpTableName(CInt(objAudit.Item("FieldNumber")))
                                Else
                                    strType = String.Empty
                                End If
                                ' With a table name, the value is printed as "code - description"
                                ' from GetSiteSp.
                                If Not String.IsNullOrEmpty(strType) Then
                                    strTemp = GlobalVariables.objLookupHandler.GetSiteSp(strType, CStr(objAbstracts.Rows(iCnt).Item(strField)))
                                    objNewRow.Item("Value") = String.Format("{0} - {1}", objAbstracts.Rows(iCnt).Item(strField), strTemp)
                                Else
                                    ' The value is left-padded with zeros to nine characters
                                    ' before splitting. For example, "1234567" becomes "001234567"
                                    ' and prints as "001-23-4567".
                                    If strField.ToString.ToUpper = My.Resources.SocialField Then
                                        strSSN = CStr(objAbstracts.Rows(iCnt).Item(strField))
                                        strSSN = strSSN.PadLeft(9, "0"c)
                                        objNewRow.Item("Value") = String.Format("{0}-{1}-{2}",
                                            strSSN.Substring(0, 3), strSSN.Substring(3, 2),
                                            strSSN.Substring(5, 4))
                                    Else
                                        objNewRow.Item("Value") = objAbstracts.Rows(iCnt).Item(strField)
                                    End If
                                End If
                            End If
                        End If
                End Select
                ' Every single quote is doubled, so "it's" is stored as "it''s".
                objNewRow.Item("Value") = objNewRow.Item("Value").ToString.Replace("'", "''")
                objData.Rows.Add(objNewRow)
            Next

            'PROGRESS
            AbstractPlusMDI.ProgressBar.Value = CInt((iCnt / objAbstracts.Rows.Count) * 100)
            iCnt += 1
        Next
        My.Application.DoEvents()

        ' All print rows are saved in one call after the loop.
        GlobalVariables.objDBManager.SaveAuditPrintRecord(objData)

        With AbstractPlusMDI
            .ProgressBar.Value = 0
            .tsStatus.Text = My.Resources.StatusLabelPrintGenerated
            .Cursor = Cursors.Default
        End With
    End Sub

    ''' <summary>
    ''' Builds per-patient audit rows. For each record and each printable field, it writes the
    ''' abstracted value (Value) next to the audited value (Audit), along with that field's error,
    ''' classification, discrepancy, type and comments. All of these come from the parallel tables
    ''' filled in SelectAuditRecords.
    ''' </summary>
    Private Sub GenerateAuditPrintFile()
        Dim iCnt As Integer = 0
        Dim objAbstract As DataRow
        Dim objAudit As DataRow
        Dim objNewRow As DataRow
        Dim objData As DataTable
        Dim iSeq As Integer
        Dim iNum As Integer
        Dim strSection As String = String.Empty
        ' A failing statement is skipped. The row is still added, with any column it would have
        ' set left unfilled.
        On Error Resume Next
        Dim strSSN As String
        Dim strTemp As String
        Dim strType As String
        Dim strField As String

        With AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelGeneratingPrint
            .ProgressBar.Visible = True
            .ProgressBar.Value = 0
            My.Application.DoEvents()
        End With
        ' Earlier print rows are removed before the new set is built.
        GlobalVariables.objDBManager.DeleteAuditPrintRecords()
        objData = General.BuildAuditPrintEntryTable()
        iCnt = 0
        ' The loop runs once per row of objAuditErrors. Inside it, iCnt indexes Patients and all
        ' eight dictionary tables, which hold the same number of rows.
        For Each objAbstract In objAuditErrors.Rows
            For Each objAudit In objDT.Rows
                ' These are the same "TX" and LOCALTEXT exclusions used when SelectAuditRecords
                ' built the column list. Such fields produce no print row.
                If (objAudit.Item("FieldName").ToString.ToUpper.Substring(0, 2) <> "TX") And
                    (objAudit.Item("FieldName").ToString.ToUpper <> "LOCALTEXT") Then
                    ' seq changes with each new section and carries across records. num counts
                    ' every row written.
                    If CStr(objAudit.Item("FieldSection") & String.Empty) <> strSection Then
                        iSeq += 1
                        strSection = CStr(objAudit.Item("FieldSection") & String.Empty)
                    End If
                    iNum += 1
                    objNewRow = objData.NewRow
                    objNewRow.Item("seq") = iSeq
                    objNewRow.Item("num") = iNum
                    objNewRow.Item("Section") = CStr(objAudit.Item("FieldSection") & String.Empty)
                    objNewRow.Item("Name") = Patients(iCnt).sName
                    objNewRow.Item("RepHosp") = objAbstracts.Rows(iCnt).Item("RepHosp")
                    objNewRow.Item("Label") = objAudit.Item("FieldLabel")
                    ' The comment, error, classification, discrepancy and type tables are read at
                    ' the column named by the current field, so each print row carries per-field
                    ' audit detail.
                    objNewRow.Item("AuditComment") = objAuditComments.Rows(iCnt).Item(objAudit.Item("FieldName"))
                    objNewRow.Item("ReconcileComment") = objReconcileComments.Rows(iCnt).Item(objAudit.Item("FieldName"))
                    objNewRow.Item("Error") = objAuditErrors.Rows(iCnt).Item(objAudit.Item("FieldName"))
                    objNewRow.Item("Classification") = objClassifications.Rows(iCnt).Item(objAudit.Item("FieldName"))
                    objNewRow.Item("Discrepancy") = objDiscrepancys.Rows(iCnt).Item(objAudit.Item("FieldName"))
                    objNewRow.Item("Type") = objTypes.Rows(iCnt).Item(objAudit.Item("FieldName"))
                    ' The patient SSN is split into 3-2-4 groups, as in the tumor listing.
                    objNewRow.Item("SSN") = String.Format("{0}-{1}-{2}",
                        Patients(iCnt).sSSN.Substring(0, 3), Patients(iCnt).sSSN.Substring(3, 2),
                        Patients(iCnt).sSSN.Substring(5, 4))
                    objNewRow.Item("MRN") = Patients(iCnt).sMRN
                    ' The Auditor column is taken from the Abstractor column of the audit row.
                    objNewRow.Item("Auditor") = objAudits.Rows(iCnt).Item("Abstractor")
                    ' Each named case below fills Value from the abstract row and Audit from the
                    ' audit row with the same lookup, so the two sides can be compared.
                    Select Case objAudit.Item("FieldName").ToString.ToUpper
                        Case "HISTTYPEICDO2"
                            strTemp = GlobalVariables.objLookupHandler.GetHistTypeICDO2Desc(
                                objAbstracts.Rows(iCnt).Item("HISTTYPEICDO2").ToString.ToUpper, objAbstracts.Rows(iCnt).Item("BehaviorICDO2").ToString.ToUpper)
                            objNewRow.Item("Value") = String.Format("{0} - {1}",
                                objAbstracts.Rows(iCnt).Item("HISTTYPEICDO2"), strTemp)
                            ' The same description lookup is repeated on the audit row to fill the
                            ' Audit column.
                            strTemp = GlobalVariables.objLookupHandler.GetHistTypeICDO2Desc(
                                objAudits.Rows(iCnt).Item("HISTTYPEICDO2").ToString.ToUpper, objAudits.Rows(iCnt).Item("BehaviorICDO2").ToString.ToUpper)
                            objNewRow.Item("Audit") = String.Format("{0} - {1}",
                                objAudits.Rows(iCnt).Item("HISTTYPEICDO2"), strTemp)
                        Case "HISTTYPEICDO3"
                            strTemp = GlobalVariables.objLookupHandler.GetHistTypeICDO3Desc(
                                objAbstracts.Rows(iCnt).Item("HISTTYPEICDO3").ToString.ToUpper, objAbstracts.Rows(iCnt).Item("BehaviorICDO3").ToString.ToUpper)
                            objNewRow.Item("Value") = String.Format("{0} - {1}",
                                objAbstracts.Rows(iCnt).Item("HISTTYPEICDO3"), strTemp)
                            strTemp = GlobalVariables.objLookupHandler.GetHistTypeICDO3Desc(
                                objAudits.Rows(iCnt).Item("HISTTYPEICDO3").ToString.ToUpper, objAudits.Rows(iCnt).Item("BehaviorICDO3").ToString.ToUpper)
                            objNewRow.Item("Audit") = String.Format("{0} - {1}",
                                objAudits.Rows(iCnt).Item("HISTTYPEICDO3"), strTemp)
                        Case "DXCOUNTY'"
                            strTemp = GlobalVariables.objLookupHandler.GetCountyDesc(
                                objAbstracts.Rows(iCnt).Item("DXCOUNTY").ToString.ToUpper, objAbstracts.Rows(iCnt).Item("DXState").ToString.ToUpper)
                            objNewRow.Item("Value") = String.Format("{0} - {1}",
                                objAbstracts.Rows(iCnt).Item("DXCOUNTY"), strTemp)
                            strTemp = GlobalVariables.objLookupHandler.GetCountyDesc(
                                objAudits.Rows(iCnt).Item("DXCOUNTY").ToString.ToUpper, objAudits.Rows(iCnt).Item("DXState").ToString.ToUpper)
                            objNewRow.Item("Audit") = String.Format("{0} - {1}",
                                objAudits.Rows(iCnt).Item("DXCOUNTY"), strTemp)
                        Case "CURRCOUNTY"
                            strTemp = GlobalVariables.objLookupHandler.GetCountyDesc(
                                objAbstracts.Rows(iCnt).Item("CURRCOUNTY").ToString.ToUpper, objAbstracts.Rows(iCnt).Item("CurrState").ToString.ToUpper)
                            objNewRow.Item("Value") = String.Format("{0} - {1}",
                                objAbstracts.Rows(iCnt).Item("CURRCOUNTY"), strTemp)
                            strTemp = GlobalVariables.objLookupHandler.GetCountyDesc(
                                objAudits.Rows(iCnt).Item("CURRCOUNTY").ToString.ToUpper, objAudits.Rows(iCnt).Item("CurrState").ToString.ToUpper)
                            objNewRow.Item("Audit") = String.Format("{0} - {1}",
                                objAudits.Rows(iCnt).Item("CURRCOUNTY"), strTemp)
                        Case "DX_COUNTRY"
                            strTemp = GlobalVariables.objLookupHandler.GetDPCountry(
                                objAbstracts.Rows(iCnt).Item("DX_COUNTRY").ToString.ToUpper)
                            objNewRow.Item("Value") = String.Format("{0} - {1}",
                                objAbstracts.Rows(iCnt).Item("DX_COUNTRY"), strTemp)
                            strTemp = GlobalVariables.objLookupHandler.GetDPCountry(
                                objAudits.Rows(iCnt).Item("DX_COUNTRY").ToString.ToUpper)
                            objNewRow.Item("Audit") = String.Format("{0} - {1}",
                                objAudits.Rows(iCnt).Item("DX_COUNTRY"), strTemp)
                        Case "PSITE"
                            strTemp = GlobalVariables.objLookupHandler.GetPSite(
                                objAbstracts.Rows(iCnt).Item("PSITE").ToString.ToUpper)
                            objNewRow.Item("Value") = String.Format("{0} - ({1})",
                                 objAbstracts.Rows(iCnt).Item("PSITE"), strTemp)
                            strTemp = GlobalVariables.objLookupHandler.GetPSite(
                                objAudits.Rows(iCnt).Item("PSITE").ToString.ToUpper)
                            objNewRow.Item("Audit") = String.Format("{0} - ({1})",
                                 objAudits.Rows(iCnt).Item("PSITE"), strTemp)
                        Case "CURR_COUNTRY"
                            strTemp = GlobalVariables.objLookupHandler.GetDPCountry(
                                objAbstracts.Rows(iCnt).Item("CURR_COUNTRY").ToString.ToUpper)
                            objNewRow.Item("Value") = String.Format("{0} - {1}",
                                 objAbstracts.Rows(iCnt).Item("CURR_COUNTRY"), strTemp)
                            strTemp = GlobalVariables.objLookupHandler.GetDPCountry(
                                objAudits.Rows(iCnt).Item("CURR_COUNTRY").ToString.ToUpper)
                            objNewRow.Item("Audit") = String.Format("{0} - {1}",
                                 objAudits.Rows(iCnt).Item("CURR_COUNTRY"), strTemp)
                        Case "DTHPLACE"
                            strTemp = GlobalVariables.objLookupHandler.GetDPCountry(
                                objAbstracts.Rows(iCnt).Item("DTHPLACE").ToString.ToUpper)
                            objNewRow.Item("Value") = String.Format("{0} - {1}",
                                objAbstracts.Rows(iCnt).Item("DTHPLACE"), strTemp)
                            strTemp = GlobalVariables.objLookupHandler.GetDPCountry(
                                    objAudits.Rows(iCnt).Item("DTHPLACE").ToString.ToUpper)
                            objNewRow.Item("Audit") = String.Format("{0} - {1}",
                                objAudits.Rows(iCnt).Item("DTHPLACE"), strTemp)
                        Case "BPCODE"
                            strTemp = GlobalVariables.objLookupHandler.GetBPCountry(
                                objAbstracts.Rows(iCnt).Item("BPCODE").ToString.ToUpper)
                            objNewRow.Item("Value") = String.Format("{0} - {1}",
                                objAbstracts.Rows(iCnt).Item("BPCODE"), strTemp)
                            strTemp = GlobalVariables.objLookupHandler.GetBPCountry(
                                objAudits.Rows(iCnt).Item("BPCODE").ToString.ToUpper)
                            objNewRow.Item("Audit") = String.Format("{0} - {1}",
                                objAudits.Rows(iCnt).Item("BPCODE"), strTemp)
                        Case "SEX"
                            strTemp = GlobalVariables.objLookupHandler.GetSex(
                                objAbstracts.Rows(iCnt).Item("SEX").ToString.ToUpper)
                            objNewRow.Item("Value") = String.Format("{0} - {1}",
                                objAbstracts.Rows(iCnt).Item("SEX"), strTemp)
                            strTemp = GlobalVariables.objLookupHandler.GetSex(
                                objAudits.Rows(iCnt).Item("SEX").ToString.ToUpper)
                            objNewRow.Item("Audit") = String.Format("{0} - {1}",
                                objAudits.Rows(iCnt).Item("SEX"), strTemp)
                        ' The surgery branches build Value and Audit separately. Each side uses
                        ' its own site and histology and is left unset when either of them is
                        ' empty.
                        Case "RxSumSurgPSite", "RxHSurgPSite"
                            strType = String.Empty
                            If (Not String.IsNullOrEmpty(objAbstracts.Rows(iCnt).Item("PSITE").ToString)) And Not String.IsNullOrEmpty(objAbstracts.Rows(iCnt).Item("HISTTYPEICDO3").ToString) Then
                                strType = General.SurgeryTable_SiteLookup(objAbstracts.Rows(iCnt).Item("PSITE").ToString,
                                objAbstracts.Rows(iCnt).Item("HISTTYPEICDO3").ToString)
                                strField = CStr(objAudit.Item("FieldName"))
                                strTemp = GlobalVariables.objLookupHandler.GetSiteSp(strType, CStr(objAbstracts.Rows(iCnt).Item(strField)))
                                objNewRow.Item("Value") = String.Format("{0} - {1}", objAbstracts.Rows(iCnt).Item(strField), strTemp)
                            End If

                            If (Not String.IsNullOrEmpty(objAudits.Rows(iCnt).Item("PSITE").ToString)) And Not String.IsNullOrEmpty(objAudits.Rows(iCnt).Item("HISTTYPEICDO3").ToString) Then
                                strType = General.SurgeryTable_SiteLookup(objAudits.Rows(iCnt).Item("PSITE").ToString, objAudits.Rows(iCnt).Item("HISTTYPEICDO3").ToString)

                                strField = CStr(objAudit.Item("FieldName"))
                                strTemp = GlobalVariables.objLookupHandler.GetSiteSp(strType, CStr(objAudits.Rows(iCnt).Item(strField)))
                                objNewRow.Item("Audit") = String.Format("{0} - {1}", objAudits.Rows(iCnt).Item(strField), strTemp)
                            End If

                        ' The generic branch first builds Value from the abstract row and then
                        ' builds Audit from the audit row with a parallel chain of checks.
                        Case Else
                            strField = CStr(objAudit.Item("FieldName"))
                            ' Date fields stored as yyyymmdd are reordered into month, day and
                            ' year, as in the tumor listing.
                            If objAudit.Item("FieldJustify").ToString.ToUpper = "D" Then
                                objNewRow.Item("Value") = General.FormatDatesforReportTitles(
                                objAbstracts.Rows(iCnt).Item(strField).ToString.Substring(4, 2),
                                objAbstracts.Rows(iCnt).Item(strField).ToString.Substring(6, 2),
                                objAbstracts.Rows(iCnt).Item(strField).ToString.Substring(0, 4))
                            Else
                                If (objAudit.Item("PromptingValue") & String.Empty = "49") Then
                                    If (objAudit.Item("FieldNumber") = 3030) Or (objAudit.Item("FieldNumber") = 3040) Or (objAudit.Item("FieldNumber") = 3050) Then
                                        objNewRow.Item("Value") = objAbstracts.Rows(iCnt).Item(strField).ToString.ToUpper
                                    Else
                                        strTemp = GlobalVariables.objCStage.GetCSDescription(CInt(objAudit.Item("FieldNumber")), CStr(objAbstracts.Rows(iCnt).Item(strField)))
                                        objNewRow.Item("Value") = String.Format("{0} - {1}", objAbstracts.Rows(iCnt).Item(strField).ToString.ToUpper, strTemp)
                                    End If
                                Else
                                    ' On the Value side, the lookup table name comes from
                                    ' General.GetLookUpTableName using the field number.
                                    If objAudit.Item("FieldPrompting") = "T" Then
                                        strType = General.GetLookUpTableName(CInt(objAudit.Item("FieldNumber")))
                                    Else
                                        strType = String.Empty
                                    End If
                                    If strType <> String.Empty Then
                                        strTemp = GlobalVariables.objLookupHandler.GetSiteSp(strType, CStr(objAbstracts.Rows(iCnt).Item(strField)))
                                        objNewRow.Item("Value") = String.Format("{0} - {1}", objAbstracts.Rows(iCnt).Item(strField), strTemp)
                                    Else
                                        If strField.ToString.ToUpper = My.Resources.SocialField Then
                                            strSSN = CStr(objAbstracts.Rows(iCnt).Item(strField))
                                            strSSN = strSSN.PadLeft(9, "0"c)
                                            objNewRow.Item("Value") = String.Format("{0}-{1}-{2}",
                                               strSSN.Substring(0, 3), strSSN.Substring(3, 2),
                                               strSSN.Substring(5, 4))
                                        Else
                                            objNewRow.Item("Value") = objAbstracts.Rows(iCnt).Item(strField)
                                        End If
                                    End If
                                End If
                            End If
                            ' The Audit side starts here. It repeats the date test on the audit
                            ' row's value.
                            If objAudit.Item("FieldJustify").ToString.ToUpper = "D" Then
                                objNewRow.Item("Audit") = General.FormatDatesforReportTitles(
                                   objAudits.Rows(iCnt).Item(strField).ToString.Substring(4, 2),
                                   objAudits.Rows(iCnt).Item(strField).ToString.Substring(6, 2),
                                   objAudits.Rows(iCnt).Item(strField).ToString.Substring(0, 4))
                            Else
                                If (objAudit.Item("PromptingValue") & String.Empty = "49") Then
                                    ' Here the field number is compared with string literals,
                                    ' while the Value side above compares with numbers.
                                    If (objAudit.Item("FieldNumber") = "3030") Or (objAudit.Item("FieldNumber") = "3040") Or (objAudit.Item("FieldNumber") = "3050") Then
                                        objNewRow.Item("Audit") = objAudits.Rows(iCnt).Item(strField).ToString.ToUpper
                                    Else
                                        strTemp = GlobalVariables.objCStage.GetCSDescription(CInt(objAudit.Item("FieldNumber")), CStr(objAudits.Rows(iCnt).Item(strField)))
                                        objNewRow.Item("Audit") = String.Format("{0} - {1}", objAudits.Rows(iCnt).Item(strField).ToString.ToUpper, strTemp)
                                    End If
                                Else
                                    ' On the Audit side, the lookup table name comes from
                                    ' PromptingValue instead. For example, "X(ABC)" gives "ABC",
                                    ' and a value with no "(" is used whole.
                                    strType = String.Empty
                                    If objAudit.Item("FieldPrompting") = "T" Then
                                        strType = CStr(objAudit.Item("PromptingValue"))
                                        If strType.IndexOf("(") >= 0 Then
                                            strType = strType.Substring(strType.IndexOf("(") + 1)
                                            strType = strType.Replace(")", String.Empty)
                                        End If
                                    End If
                                    If Not String.IsNullOrEmpty(strType) Then
                                        strTemp = GlobalVariables.objLookupHandler.GetSiteSp(strType, CStr(objAudits.Rows(iCnt).Item(strField)))
                                        objNewRow.Item("Audit") = String.Format("{0} - {1}", objAudits.Rows(iCnt).Item(strField), strTemp)
                                    Else
                                        ' On the audit side, the SSN field gets the same zero
                                        ' padding and 3-2-4 split.
                                        If strField.ToString.ToUpper = My.Resources.SocialField Then
                                            strSSN = CStr(objAudits.Rows(iCnt).Item(strField))
                                            strSSN = strSSN.PadLeft(9, "0"c)
                                            objNewRow.Item("Audit") = String.Format("{0}-{1}-{2}",
                                                strSSN.Substring(0, 3), strSSN.Substring(3, 2),
                                                strSSN.Substring(5, 4))
                                        Else
                                            objNewRow.Item("Audit") = objAudits.Rows(iCnt).Item(strField)
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                    ' Single quotes are doubled in both text columns before the row is added.
                    objNewRow.Item("Value") = objNewRow.Item("Value").ToString.Replace("'", "''")
                    objNewRow.Item("Audit") = objNewRow.Item("Audit").ToString.Replace("'", "''")
                    objData.Rows.Add(objNewRow)
                End If
            Next

            'PROGRESS
            AbstractPlusMDI.ProgressBar.Value = CInt((iCnt / objAbstracts.Rows.Count) * 100)
            iCnt += 1
        Next
        My.Application.DoEvents()

        ' The full set of rows is saved in a single call.
        GlobalVariables.objDBManager.SaveAuditPrintRecord(objData)

        With AbstractPlusMDI
            .ProgressBar.Value = 0
            .tsStatus.Text = My.Resources.StatusLabelPrintGenerated
            .Cursor = Cursors.Default
        End With
    End Sub

    ''' <summary>
    ''' Configures the shared report generator and starts it. The template path joins the configured
    ''' template folder and the report name, and dPercent and lAbsRecCount are forwarded as they
    ''' currently stand.
    ''' </summary>
    Private Sub CallReportGenerator(ByVal sReportName As String, ByVal sCaption As String, Optional ByVal sReportTitle As String = "", Optional ByVal sHeader As String = "")
        With GlobalVariables.g_ReportsGenerator
            .bDBAudit = True
            ' The path is joined with a backslash. For example, folder "C:\T" and name "R.rpt"
            ' give "C:\T\R.rpt".
            .strReportName = String.Format("{0}\{1}", GlobalVariables.objAppConfig.ReportTempaltePath, sReportName)
            .strFullReportName = sReportName
            ' The SQL text is left empty, so the report reads the records saved by the Generate
            ' routines.
            .strSQL = String.Empty
            ' The first header line is always the application's report state, and the caller's
            ' header becomes the second line.
            .strHeader = GlobalVariables.objApp.ReportState
            .strHeader2 = sHeader
            .strReportTitle = sReportTitle
            .strCaption = sCaption
            ' Only the data-quality report sets these two values in this module. Other reports
            ' pass along whatever they last held.
            .Percent = dPercent
            .AbstractTotal = lAbsRecCount
            .ConfigureReports()
        End With
    End Sub
End Module
