Imports System.IO

''' <summary>
''' File > Extract: writes abstracts (those not yet exported, or all) as fixed-width NAACCR records,
''' each field at its dictionary position, to a file the user names. Preview lists them first;
''' its column sort becomes the export order (strSortCol).
''' </summary>
Public Class ExportNAACCRFile
    Inherits Form

    ''' <summary>The ORDER BY of the export, set by the preview's sort.</summary>
    Public strSortCol As String = "RepHosp, AccNumHosp, SeqNumHosp"

    Friend WithEvents grpSelect As New GroupBox
    Friend WithEvents rbUnexported As New RadioButton
    Friend WithEvents rbAll As New RadioButton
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
        ClientSize = New Size(500, 200)
        grpSelect.Text = "Abstracts"
        grpSelect.SetBounds(8, 8, 484, 70)
        rbUnexported.Text = "Not yet exported"
        rbUnexported.SetBounds(12, 20, 200, 20)
        rbUnexported.Checked = True
        rbAll.Text = "All abstracts"
        rbAll.SetBounds(12, 42, 200, 20)
        grpSelect.Controls.AddRange(New Control() {rbUnexported, rbAll})
        lblFile.Text = "Export file:"
        lblFile.SetBounds(8, 91, 80, 20)
        txtExportFile.SetBounds(90, 88, 321, 20)
        btnBrowse.Text = "Browse..."
        btnBrowse.SetBounds(417, 86, 75, 25)
        lblMessage.SetBounds(8, 120, 484, 36)
        btnFields.Text = "&Fields..."
        btnFields.SetBounds(8, 166, 75, 25)
        btnPreview.Text = "Pre&view"
        btnPreview.SetBounds(255, 166, 75, 25)
        btnExport.Text = "&Export"
        btnExport.SetBounds(336, 166, 75, 25)
        btnClose.Text = "Close"
        btnClose.SetBounds(417, 166, 75, 25)
        CancelButton = btnClose
        Controls.AddRange(New Control() {grpSelect, lblFile, txtExportFile, btnBrowse, lblMessage, btnFields, btnPreview, btnExport, btnClose})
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
            Dim iCount As Integer = WriteRecords(txtExportFile.Text.Trim, strWhere, strSortCol)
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
    ''' program's record length a line; returns how many were written.
    ''' </summary>
    Public Shared Function WriteRecords(ByVal sFile As String, ByVal sWhere As String, ByVal sOrderBy As String) As Integer
        Dim dtAbsID As DataTable = objDBManager.ReadAbstractsForExport(sWhere, sOrderBy)
        Dim objAbstract As DataTable = objDBManager.GetExtractDictionary(objApp.DictionaryTable)
        Dim objDT As DataTable = objDBManager.GetCaseDictionary(objApp.DictionaryTable)
        Using writer As New StreamWriter(sFile)
            For Each dr As DataRow In dtAbsID.Rows
                Dim objRow As DataRow = objAbstract.NewRow()
                objDBManager.GetAbstractForExport(CLng(dr("AbsRefID")), objRow, objDT)
                writer.WriteLine(FormatRecord(objRow, objDT, objApp.RecordLength))
            Next
        End Using
        Return dtAbsID.Rows.Count
    End Function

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
