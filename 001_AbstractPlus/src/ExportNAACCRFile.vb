''' <summary>
''' File > Extract: writes abstracts (those not yet exported, or all) as fixed-width NAACCR records,
''' each field at its dictionary position, or as NAACCR XML, to a file the user names, marks them
''' exported and logs the export (ExportLog). Preview lists them first; its column sort becomes the
''' export order (strSortCol).
''' </summary>
Public Class ExportNAACCRFile
    Inherits Form

    ''' <summary>The ORDER BY of the export, set by the preview's sort.</summary>
    Public strSortCol As String = "RepHosp, AccNumHosp, SeqNumHosp"

    Friend WithEvents grpSelect As New GroupBox
    Friend WithEvents rbUnexported As New RadioButton
    Friend WithEvents rbAll As New RadioButton
    Friend WithEvents grpFormat As New GroupBox
    Friend WithEvents rbFlat As New RadioButton
    Friend WithEvents rbXML As New RadioButton
    Friend WithEvents lblFile As New Label
    Friend WithEvents txtExportFile As New TextBox
    Friend WithEvents btnBrowse As New Button
    Friend WithEvents lblMessage As New Label
    Friend WithEvents btnFields As New Button
    Friend WithEvents btnPreview As New Button
    Friend WithEvents btnExport As New Button
    Friend WithEvents btnClose As New Button

    Public Sub New()
        Text = "Extract Abstracts"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(500, 276)
        grpSelect.Text = "Abstracts"
        grpSelect.SetBounds(8, 8, 484, 70)
        rbUnexported.Text = "Not yet exported"
        rbUnexported.SetBounds(12, 20, 200, 20)
        rbUnexported.Checked = True
        rbAll.Text = "All abstracts"
        rbAll.SetBounds(12, 42, 200, 20)
        grpSelect.Controls.AddRange(New Control() {rbUnexported, rbAll})
        grpFormat.Text = "Format"
        grpFormat.SetBounds(8, 84, 484, 70)
        rbFlat.Text = "NAACCR flat file"
        rbFlat.SetBounds(12, 20, 200, 20)
        rbFlat.Checked = True
        rbXML.Text = "NAACCR XML"
        rbXML.SetBounds(12, 42, 200, 20)
        grpFormat.Controls.AddRange(New Control() {rbFlat, rbXML})
        lblFile.Text = "Export file:"
        lblFile.SetBounds(8, 167, 80, 20)
        txtExportFile.SetBounds(90, 164, 321, 20)
        btnBrowse.Text = "Browse..."
        btnBrowse.SetBounds(417, 162, 75, 25)
        lblMessage.SetBounds(8, 196, 484, 36)
        btnFields.Text = "&Fields..."
        btnFields.SetBounds(8, 242, 75, 25)
        btnPreview.Text = "Pre&view"
        btnPreview.SetBounds(255, 242, 75, 25)
        btnExport.Text = "&Export"
        btnExport.SetBounds(336, 242, 75, 25)
        btnClose.Text = "Close"
        btnClose.SetBounds(417, 242, 75, 25)
        CancelButton = btnClose
        Controls.AddRange(New Control() {grpSelect, grpFormat, lblFile, txtExportFile, btnBrowse, lblMessage, btnFields, btnPreview, btnExport, btnClose})
    End Sub

    ''' <summary>The abstracts chosen, as the WHERE of the export queries.</summary>
    Private ReadOnly Property strWhere As String
        Get
            If rbUnexported.Checked Then Return "(Abstracts.DateOffLoaded IS NULL OR Abstracts.DateOffLoaded = '')"
            Return String.Empty
        End Get
    End Property

    Private Sub ExportNAACCRFile_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtExportFile.Text = Path.Combine(objAppConfig.ExportPath, "Export.txt")
        btnExport.Enabled = True
        btnPreview.Enabled = True
    End Sub

    Private Sub Selection_Changed(sender As Object, e As EventArgs) Handles rbAll.CheckedChanged, rbUnexported.CheckedChanged
        btnExport.Enabled = True
        btnPreview.Enabled = True
    End Sub

    Private Sub Format_Changed(sender As Object, e As EventArgs) Handles rbXML.CheckedChanged
        txtExportFile.Text = Path.ChangeExtension(txtExportFile.Text, If(rbXML.Checked, ".xml", ".txt"))
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Using dlg As New SaveFileDialog
            dlg.InitialDirectory = objAppConfig.ExportPath
            dlg.Filter = My.Resources.TextFilter
            dlg.FileName = Path.GetFileName(txtExportFile.Text)
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtExportFile.Text = dlg.FileName
        End Using
    End Sub

    Private Sub btnFields_Click(sender As Object, e As EventArgs) Handles btnFields.Click
        ExtractFields.ShowDialog(Me)
    End Sub

    Private Sub btnPreview_Click(sender As Object, e As EventArgs) Handles btnPreview.Click
        With ExportPreview
            .strWhere = strWhere
            .strSortCol = strSortCol
            .ShowDialog(Me)
            If .bExport Then btnExport_Click(sender, e)
        End With
    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Try
            If txtExportFile.Text.Trim.Length = 0 Then Exit Sub
            Cursor = Cursors.WaitCursor
            AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelExportCases2
            Dim iCount As Integer = WriteRecords(txtExportFile.Text.Trim, strWhere, strSortCol, rbXML.Checked)
            Cursor = Cursors.Default
            Select Case iCount
                Case 0
                    lblMessage.Text = My.Resources.NoAbstractsSelected
                Case 1
                    lblMessage.Text = My.Resources.OneAbstractSelected
                Case Else
                    lblMessage.Text = String.Format("{0} {1}", iCount, My.Resources.AbstractsSelected)
            End Select
            AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelReady
        Catch ex As Exception
            Cursor = Cursors.Default
            Logger.Log.Write("AbstractPlus\ExportNAACCRFile.btnExport_Click", ex.Message, True)
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the abstracts of the WHERE (in the given order) to the file, one record of the
    ''' program's record length a line, or one patient with its tumor each in NAACCR XML; marks them
    ''' exported and logs the export; returns how many were written (none: the file is left as it is).
    ''' </summary>
    Public Shared Function WriteRecords(ByVal sFile As String, ByVal sWhere As String, ByVal sOrderBy As String, Optional ByVal bXML As Boolean = False) As Integer
        Dim dtAbsID As DataTable = objDBManager.ReadAbstractsForExport(sWhere, sOrderBy)
        If dtAbsID.Rows.Count = 0 Then Return 0
        Dim objAbstract As DataTable = objDBManager.GetExtractDictionary(objApp.DictionaryTable)
        Dim objDT As DataTable = objDBManager.GetCaseDictionary(objApp.DictionaryTable)
        Dim records As New List(Of String)
        For Each dr As DataRow In dtAbsID.Rows
            Dim objRow As DataRow = objAbstract.NewRow()
            objDBManager.GetAbstractForExport(CLng(dr("AbsRefID")), objRow, objDT)
            records.Add(FormatRecord(objRow, objDT, objApp.RecordLength))
        Next
        If bXML Then
            WriteXML(sFile, records)
        Else
            File.WriteAllText(sFile, String.Concat(records.Select(Function(r) r & vbCrLf)))
        End If
        LogExport(sFile, dtAbsID, sOrderBy, If(bXML, "9", "1"))
        Return dtAbsID.Rows.Count
    End Function

    ''' <summary>
    ''' The fixed-width records as a NAACCR XML file: each item of the current dictionary read from
    ''' its columns, the registry of the first record in the header.
    ''' </summary>
    Private Shared Sub WriteXML(ByVal sFile As String, ByVal records As List(Of String))
        Dim dictionary As New XMLExchangePlus.NAACCRDictionary
        Dim v210 As New XMLAbstract.Version210(CStr(NAACCR_RECORD_VERSION), Common.NAACCRDictionary.LayoutName, Common.NAACCRDictionary.MetaFileName)
        v210.LoadDictionary(dictionary)
        Dim converter As New XMLExchangePlus.FlatToXmlConverter(dictionary, "A", CStr(NAACCR_RECORD_VERSION))
        converter.WriteEmptyElement = False
        For iRecord As Integer = 0 To records.Count - 1
            Dim sRecord As String = records(iRecord)
            Dim buffer As New Dictionary(Of Integer, XMLExchangePlus.NAACCRItem)
            For Each item As XMLExchangePlus.NAACCRItem In dictionary._dictionaryItems.Values
                item.Selected = True
                If item.ColumnStart < 1 OrElse item.ColumnStart - 1 + item.Length > sRecord.Length Then Continue For
                Dim value As XMLExchangePlus.NAACCRItem = item.Copy()
                value.DataValue = sRecord.Substring(item.ColumnStart - 1, item.Length)
                buffer(value.ItemNumber) = value
            Next
            If iRecord = 0 Then
                converter.RegistryId = sRecord.Substring(29, 10).Trim
                converter.RegistryType = sRecord.Substring(1, 1).Trim
                converter.StartDocument(sFile)
            End If
            converter.WritePatient(buffer)
            converter.WriteTumor(buffer)
        Next
        converter.CloseDocument()
    End Sub

    ''' <summary>
    ''' Marks the exported abstracts off-loaded today and adds the export to ExportLog (its type,
    ''' the count, the file, the order and the abstract numbers), which the export log and its
    ''' transmittal read back. Its extract is 0: a NAACCR record carries every item, not the fields
    ''' of an extract definition (the log joins the abstract tables for those).
    ''' </summary>
    Private Shared Sub LogExport(ByVal sFile As String, ByVal dtAbsID As DataTable, ByVal sOrderBy As String, ByVal sType As String)
        Dim sIDs As String = String.Join(",", dtAbsID.AsEnumerable().Select(Function(dr) dr("AbsRefID").ToString))
        Using cn As OleDbConnection = dbConnection.AbsPlus
            cn.Open()
            For Each dr As DataRow In dtAbsID.Rows
                Using cmd As New OleDbCommand("UPDATE Abstracts SET DateOffLoaded = ? WHERE AbsRefID = ?", cn)
                    cmd.Parameters.AddWithValue("@DateOffLoaded", Date.Today)
                    cmd.Parameters.AddWithValue("@AbsRefID", CInt(dr("AbsRefID")))
                    cmd.ExecuteNonQuery()
                End Using
            Next
            Using cmd As New OleDbCommand("INSERT INTO ExportLog (DateExported, UserID, Type, ExportFieldsID, RecordCount, FileName, SQLtext, RegIDs) VALUES (?, ?, ?, ?, ?, ?, ?, ?)", cn)
                cmd.Parameters.AddWithValue("@DateExported", Date.Now)
                cmd.Parameters.AddWithValue("@UserID", If(g_UserInfo Is Nothing, String.Empty, g_UserInfo.Initials))
                cmd.Parameters.AddWithValue("@Type", sType)
                cmd.Parameters.AddWithValue("@ExportFieldsID", 0)
                cmd.Parameters.AddWithValue("@RecordCount", dtAbsID.Rows.Count)
                cmd.Parameters.AddWithValue("@FileName", sFile)
                cmd.Parameters.AddWithValue("@SQLtext", If(sOrderBy.Length > 0, "ORDER BY " & sOrderBy, String.Empty))
                cmd.Parameters.AddWithValue("@RegIDs", sIDs)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' One fixed-width record: each dictionary field's value at its start column, right-justified
    ''' (R) or zero-filled (Y) when the dictionary says so, cut to its length.
    ''' </summary>
    Public Shared Function FormatRecord(ByVal objRow As DataRow, ByVal objDT As DataTable, ByVal iRecordLength As Integer) As String
        Dim arr() As Char = Space(iRecordLength)
        For Each dr As DataRow In objDT.Rows
            Dim sName As String = CStr(dr("FieldName"))
            If Not objRow.Table.Columns.Contains(sName) OrElse IsDBNull(dr("FieldStart")) OrElse CStr(dr("FieldStart")).Trim.Length = 0 Then Continue For
            Dim iStart As Integer = CInt(dr("FieldStart")) - 1
            Dim iLength As Integer = CInt(dr("FieldLength"))
            Dim sValue As String = objRow(sName).ToString
            If dr.Table.Columns.Contains("FieldJustify") AndAlso Not IsDBNull(dr("FieldJustify")) AndAlso sValue.Trim.Length > 0 AndAlso sValue.Trim.Length < iLength Then
                Select Case CStr(dr("FieldJustify"))
                    Case "R"
                        sValue = sValue.Trim.PadLeft(iLength)
                    Case "Y"
                        sValue = sValue.Trim.PadLeft(iLength, "0"c)
                End Select
            End If
            If sValue.Length > iLength Then sValue = sValue.Substring(0, iLength)
            If iStart >= 0 AndAlso iStart + sValue.Length <= iRecordLength Then sValue.CopyTo(0, arr, iStart, sValue.Length)
        Next
        Return New String(arr)
    End Function

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
