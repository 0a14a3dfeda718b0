' Exports completed audits from a chosen audit database to a pipe-delimited text file. Load lists
' the candidate databases. Select opens the chosen database, reads every completed audit and fills
' eight parallel tables (one row per abstract, same order in each) plus an array of AbsRefIDs.
' Export reads those tables and arrays, so it depends on a prior Select; its button is enabled
' only once Select finds at least one abstract. Closing resets the audit values and re-enables the
' MDI menu and toolbar that Load disabled.
#Region "Imports statements"
Imports System.IO
#End Region

Public Class ExportAudit

#Region "Data Member Declarations"
    ''' <summary>
    ''' Entry table whose FieldName column sets, row by row, which columns are written for each
    ''' abstract and in what order.
    ''' </summary>
    Private objDT As DataTable
    Private objDTC As DataTable

    ''' <summary>
    ''' Eight value tables filled in step by Select; row i of each belongs to the abstract whose ID
    ''' is sAbsRefIDs(i).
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
    ''' Current new row of each value table, reused for every abstract in the Select loop.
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
    ''' Field-name arrays handed to the dictionary and entry-table calls; the loops that read them
    ''' stop one short of UBound, so the last element is never used as a field.
    ''' </summary>
    Private strFields() As String
    Private strAuditFields() As String

    Private dtAbsID As DataTable
    ''' <summary>
    ''' AbsRefIDs as strings, stored in the same order as the value-table rows so Export can put
    ''' each row's ID first.
    ''' </summary>
    Private sAbsRefIDs() As String

#End Region

#Region "Form Events"
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Dim DR As DataRow
        Dim iIndex As Integer = 0
        Dim sItems As String = String.Empty
        Dim sAuditItems As String = String.Empty
        Dim iPCStartDisplay As Integer

        ' Without a selected database nothing is opened or read; only an error box is shown.
        If cboDBName.SelectedIndex = -1 Then
            MessageBox.Show(My.Resources.OpenAuditDBMsg, My.Resources.OpenAuditDBTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        With AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelExportAudit2
            .ProgressBar.Visible = True
            .ProgressBar.Value = 0
            My.Application.DoEvents()

            ' Any audit connection already open is closed before switching to the selected
            ' database, and its name label is hidden.
            If dbConnection.Audit.State = ConnectionState.Open Then
                dbConnection.Audit.Close()
                .lblAuditDBName.Visible = False
            End If
        End With

        ' The chosen name is kept globally, both bare and with ".mdb", before the new connection
        ' is opened.
        g_strAuditDBName = CStr(cboDBName.SelectedItem)
        g_strAuditDBNameFull = g_strAuditDBName & ".mdb"

        objDatamanager.OpenDatabaseConnection(PickedAuditConnString())

        ' This display ID is passed to every dictionary and entry-table call below, so all tables
        ' share one field layout.
        iPCStartDisplay = objDisplayHandler.GetAuditDisplayID(2)

        With objDBManager
            ' Only audits whose COMPLETED value is '1' are exported.
            dtAbsID = .ReadAuditsForExport("COMPLETED = '1'", "")

            ' Both arrays go back to a single element before they are passed to the dictionary
            ' calls, so nothing from an earlier Select remains.
            ReDim strFields(0)
            ReDim strAuditFields(0)

            objAbstracts = .GetAuditExtractDelimitedDictionary(iPCStartDisplay, strFields)
            objAudits = .GetAuditExtractDelimitedDictionary(iPCStartDisplay, strFields)

            'Create the audit comment dictionaries
            objAuditComments = .GetAuditExtractDelimitedDictionary(iPCStartDisplay, strAuditFields)
            objReconcileComments = .GetAuditExtractDelimitedDictionary(iPCStartDisplay, strAuditFields)
            objClassifications = .GetAuditExtractDelimitedDictionary(iPCStartDisplay, strAuditFields)
            objDiscrepancys = .GetAuditExtractDelimitedDictionary(iPCStartDisplay, strAuditFields)
            objTypes = .GetAuditExtractDelimitedDictionary(iPCStartDisplay, strAuditFields)
            objAuditErrors = .GetAuditExtractDelimitedDictionary(iPCStartDisplay, strAuditFields)
        End With

        With objDisplayHandler
            objDT = .GetExportEntryTable(iPCStartDisplay, strFields)
            objDTC = .GetAuditCommentExportEntryTable(iPCStartDisplay, strAuditFields)
        End With

        'Determine the fields to be exported
        For idx As Integer = 0 To UBound(strFields) - 1
            sItems = String.Format("{0}{1}, ", sItems, strFields(idx))
        Next
        ' Both lists keep their trailing ", ": GetAuditForDelimitedExport puts its own AbsRefID
        ' column after them.

        'Determine the audit fields to be exported
        For idx As Integer = 0 To UBound(strAuditFields) - 1
            ' The ToUpper makes both tests ignore case: "txNote" and "LocalText" are left out,
            ' while "Reason" adds "Reason, ".
            If strAuditFields(idx).ToUpper.Substring(0, 2) <> "TX" And strAuditFields(idx).ToUpper <> "LOCALTEXT" Then
                sAuditItems = String.Format("{0}{1}, ", sAuditItems, strAuditFields(idx))
            End If
        Next

        'Loop through the abstracts and build the datatables
        iIndex = 0
        ' The array gains one slot after each stored ID, so n abstracts leave n+1 elements with
        ' the last one empty; Export reads only the first n.
        ReDim sAbsRefIDs(0)
        For Each DR In dtAbsID.Rows
            'Build the look-up string
            sAbsRefIDs(iIndex) = CStr(DR("AbsRefID"))

            'Create data rows
            objAbstract = objAbstracts.NewRow()
            objAudit = objAudits.NewRow
            objAuditComment = objAuditComments.NewRow()
            objReconcileComment = objReconcileComments.NewRow()
            objClassification = objClassifications.NewRow()
            objDiscrepancy = objDiscrepancys.NewRow()
            objType = objTypes.NewRow()
            objAuditError = objAuditErrors.NewRow()

            ' Fills all eight new rows for this abstract at once; the rows are added to their
            ' tables only after this call returns.
            objDBManager.GetAuditForDelimitedExport(CLng(DR("AbsRefID")), sItems, sAuditItems,
                                                    objDT, objDTC, objAbstract, objAudit,
                                                    objAuditComment, objReconcileComment, objClassification,
                                                    objDiscrepancy, objType, objAuditError)
            'Add data to datatable 
            objAbstracts.Rows.Add(objAbstract)
            objAudits.Rows.Add(objAudit)
            objAuditComments.Rows.Add(objAuditComment)
            objReconcileComments.Rows.Add(objReconcileComment)
            objClassifications.Rows.Add(objClassification)
            objDiscrepancys.Rows.Add(objDiscrepancy)
            objTypes.Rows.Add(objType)
            objAuditErrors.Rows.Add(objAuditError)

            iIndex += 1
            ReDim Preserve sAbsRefIDs(iIndex)
            ' Progress is an integer percent of abstracts done, e.g. 3 of 4 gives 75, and the last
            ' abstract gives 100. The loop body runs only when there are rows, so the count is
            ' never zero here.
            AbstractPlusMDI.ProgressBar.Value = CInt((iIndex / dtAbsID.Rows.Count * 100) \ 1)

            My.Application.DoEvents()
        Next

        With AbstractPlusMDI
            ' Export is enabled only when at least one completed abstract was found.
            If dtAbsID.Rows.Count = 0 Then
                .tsStatus.Text = My.Resources.NoAbstractsSelected
                lblMessage.Text = My.Resources.NoAbstractsSelected
                btnExport.Enabled = False
            ElseIf dtAbsID.Rows.Count = 1 Then
                .tsStatus.Text = My.Resources.OneAbstractSelected
                lblMessage.Text = My.Resources.OneAbstractSelected
                btnExport.Enabled = True
            ElseIf dtAbsID.Rows.Count > 1 Then
                .tsStatus.Text = String.Format("{0} {1}", CStr(dtAbsID.Rows.Count), My.Resources.AbstractsSelected)
                lblMessage.Text = String.Format("{0} {1}", CStr(dtAbsID.Rows.Count), My.Resources.AbstractsSelected)
                btnExport.Enabled = True
            End If
            .ProgressBar.Value = 0
            .ProgressBar.Visible = False
            .Cursor = Cursors.Default
        End With

    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim TW As TextWriter
        Dim sTemp As String
        Dim iAbsIdx As Integer
        Dim iFieldIdx As Integer
        Dim DR As DataRow

        Dim sBlankRecord As String = Space(objApp.RecordLength)
        Dim SaveFD As New SaveFileDialog()
        Dim sDefaultFileName As String = String.Empty
        Dim sPathAndName As String = String.Empty

        With AuditorLogIn
            ' The login prompt appears only when ExportPswProtect is 0 and neither pass flag is
            ' set. The flags are checked again after the modal dialog closes, and the export stops
            ' if both are still false.
            If objApp.ExportPswProtect = 0 Then
                If g_bAuditorPass = False And g_bAdminPass = False Then
                    .ShowDialog(Me)
                    .Close()

                    If g_bAuditorPass = False And g_bAdminPass = False Then
                        Exit Sub
                    End If
                End If
            End If
        End With

        SaveFD.InitialDirectory = objAppConfig.ExportPath
        SaveFD.Filter = My.Resources.DelimitedFilter
        ' FilterIndex is 1-based, so the second entry of the filter list is preselected.
        SaveFD.FilterIndex = 2
        SaveFD.RestoreDirectory = True
        If SaveFD.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        With AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelExportAudit
            My.Application.DoEvents()
        End With

        ' StreamWriter replaces any existing file at the chosen path.
        TW = New StreamWriter(SaveFD.FileName)

        'Write the field names to the file:
        sTemp = "AbsRefID|"

        ' Each field gets eight header columns in the same order as the values written below. For
        ' a field DOB: "DOB|Recode DOB|AuditComment DOB|ReconcileComment DOB|Classification
        ' DOB|Discrepancy DOB|Type DOB|CountAsError DOB|".
        For iIndex As Integer = 0 To UBound(strFields) - 1
            'Save each value to be included from the datarows
            sTemp = String.Format("{0}{1}|Recode {1}|AuditComment {1}|ReconcileComment {1}|Classification {1}|Discrepancy {1}|Type {1}|CountAsError {1}|", sTemp, strFields(iIndex))
        Next

        TW.WriteLine(sTemp)
        sTemp = String.Empty

        ' The loop runs over the table row count, not over sAbsRefIDs, whose extra empty last slot
        ' is never reached.
        For iAbsIdx = 0 To objAbstracts.Rows.Count - 1
            'Save each value to be included from the datarows
            sTemp = sAbsRefIDs(iAbsIdx) & "|"

            For Each DR In objDT.Rows
                ' Values are looked up by column name. DBNull prints as an empty string, giving an
                ' empty column between two pipes.
                sTemp = String.Format("{0}{1}|", sTemp, objAbstracts.Rows(iAbsIdx).Item(DR.Item("FieldName")))
                sTemp = String.Format("{0}{1}|", sTemp, objAudits.Rows(iAbsIdx).Item(DR.Item("FieldName")))
                sTemp = String.Format("{0}{1}|", sTemp, objAuditComments.Rows(iAbsIdx).Item(DR.Item("FieldName")))
                sTemp = String.Format("{0}{1}|", sTemp, objReconcileComments.Rows(iAbsIdx).Item(DR.Item("FieldName")))
                sTemp = String.Format("{0}{1}|", sTemp, objClassifications.Rows(iAbsIdx).Item(DR.Item("FieldName")))
                sTemp = String.Format("{0}{1}|", sTemp, objDiscrepancys.Rows(iAbsIdx).Item(DR.Item("FieldName")))
                sTemp = String.Format("{0}{1}|", sTemp, objTypes.Rows(iAbsIdx).Item(DR.Item("FieldName")))
                sTemp = String.Format("{0}{1}|", sTemp, objAuditErrors.Rows(iAbsIdx).Item(DR.Item("FieldName")))
            Next

            TW.WriteLine(sTemp)
            sTemp = String.Empty

            ' Progress is set before the index moves on, so with 4 abstracts it shows 0, 25, 50
            ' and 75, and is then reset once the file is closed.
            AbstractPlusMDI.ProgressBar.Value = CInt((iAbsIdx / objAbstracts.Rows.Count * 100) \ 1)
            My.Application.DoEvents()
        Next iAbsIdx

        TW.Close()

        With AbstractPlusMDI
            .ProgressBar.Value = 0
            .ProgressBar.Visible = False
            .tsStatus.Text = My.Resources.StatusLabelExportAuditDone
            .Cursor = Cursors.Default
        End With

        lblMessage.Text = My.Resources.StatusLabelExportAuditDone
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Close also raises FormClosing, which calls RefreshMDI as well.
        RefreshMDI()
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens the help file at a fixed topic ID.
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "79")
    End Sub

    Private Sub ExportAudit_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' The form is disposed on close, so it is not reused afterwards.
        Me.Dispose()
        AbstractPlusMDI.Focus()
    End Sub

    Private Sub ExportAudit_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Undoes Load's disabling of the MDI menu and toolbar and resets the audit values,
        ' whichever way the form is closed.
        ResetAuditValues()

        EnableMDIToolbar()
        EnableMDIMenu()
        RefreshMDI()
    End Sub
    Private Sub ExportAudit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sDB As String
        Dim iIndex As Integer
        Dim sPattern As String

        DisableMDIMenu()
        DisableMDIToolbar()

        'Clear items from the combo box
        cboDBName.Items.Clear()

        'Define a pattern based on the audit type
        If String.IsNullOrEmpty(g_sAuditType) Then
            ' With no audit type every .mdb file is listed; otherwise the file-name suffix follows
            ' the type, with RECODE used for any type that is neither case nor reabstract.
            sPattern = "*.mdb"
        Else
            Select Case g_sAuditType
                Case My.Resources.AuditTypeCase
                    sPattern = "*_CASEFIND.mdb"
                Case My.Resources.AuditTypeReabstract
                    sPattern = "*_REABSTRACT.mdb"
                Case Else
                    sPattern = "*_RECODE.mdb"
            End Select
        End If

        'Locate all audit files found in the designated folder
        Dim di As New DirectoryInfo(objAppConfig.AuditDatabasePath & "\")
        Dim aryFi As FileInfo() = di.GetFiles(sPattern)
        Dim fi As FileInfo

        'Load names of files into select list
        For Each fi In aryFi
            ' The name is cut at the first ".mdb", ignoring case.
            iIndex = fi.Name.IndexOf(".mdb", StringComparison.OrdinalIgnoreCase)
            If iIndex >= 0 Then
                sDB = fi.Name.Substring(0, iIndex)
            Else
                sDB = fi.Name
            End If
            'Check to see if name contains the word "Temp", if so do not add to list
            If sDB.IndexOf("Temp") < 0 Then
                cboDBName.Items.Add(sDB)
            End If
        Next
        With cboDBName
            ' The first eight characters of the MDI label are skipped and the rest is matched as a
            ' prefix by FindString. With no match, FindString returns -1 and nothing is selected.
            If Not String.IsNullOrEmpty(AbstractPlusMDI.lblAuditDBName.Text) And AbstractPlusMDI.lblAuditDBName.Text.Length > 8 Then
                .SelectedIndex = .FindString(AbstractPlusMDI.lblAuditDBName.Text.Substring(8))
            Else
                .SelectedIndex = -1
            End If

            .Refresh()
        End With

        'Initialize our 1D arrays to 1 element
        ReDim strFields(0)
        ReDim strAuditFields(0)
        ReDim sAbsRefIDs(0)

        btnExport.Enabled = False
    End Sub
#End Region
End Class
