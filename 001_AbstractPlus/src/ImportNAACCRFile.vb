''' <summary>
''' File > Import: reads a NAACCR file (fixed-width of the current or the previous record version,
''' or NAACCR XML) into the abstracts, or into the open audit database.
''' </summary>
Public Class ImportNAACCRFile
    Inherits Form

    Private bPreVersion As Boolean
    Private bXML As Boolean

    Friend WithEvents lblFile As New Label
    Friend WithEvents txtImportFile As New TextBox
    Friend WithEvents btnBrowse As New Button
    Friend WithEvents chkAudit As New CheckBox
    Friend WithEvents lblVersionCaption As New Label
    Friend WithEvents lblVersion As New Label
    Friend WithEvents lblNAACCRCaption As New Label
    Friend WithEvents lblNAACCR As New Label
    Friend WithEvents lblCrLfCaption As New Label
    Friend WithEvents lblCrLf As New Label
    Friend WithEvents lblTotalCaption As New Label
    Friend WithEvents lblTotal As New Label
    Friend WithEvents lblAbstractNoCaption As New Label
    Friend WithEvents lblAbstractNo As New Label
    Friend WithEvents lblTotalImportedCaption As New Label
    Friend WithEvents lblTotalImported As New Label
    Friend WithEvents btnImport As New Button
    Friend WithEvents btnLog As New Button
    Friend WithEvents btnClose As New Button

    Public Sub New()
        Text = "Import Abstracts"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(500, 250)
        lblFile.Text = "Import file:"
        lblFile.SetBounds(8, 15, 80, 20)
        txtImportFile.SetBounds(90, 12, 321, 20)
        btnBrowse.Text = "Browse..."
        btnBrowse.SetBounds(417, 10, 75, 25)
        chkAudit.Text = "Import into the audit database"
        chkAudit.SetBounds(90, 38, 300, 20)
        ' Offered only in an audit (the flags that choose the audit connection).
        chkAudit.Enabled = g_bAudit Or g_bCaseFind
        Dim y As Integer = 66
        For Each pair As Label() In {New Label() {lblVersionCaption, lblVersion}, New Label() {lblNAACCRCaption, lblNAACCR},
                                    New Label() {lblCrLfCaption, lblCrLf}, New Label() {lblTotalCaption, lblTotal},
                                    New Label() {lblAbstractNoCaption, lblAbstractNo}, New Label() {lblTotalImportedCaption, lblTotalImported}}
            pair(0).SetBounds(90, y, 160, 20)
            pair(1).SetBounds(250, y, 160, 20)
            Controls.AddRange(pair)
            y += 22
        Next
        lblVersionCaption.Text = "Record version:"
        lblNAACCRCaption.Text = "Record type:"
        lblCrLfCaption.Text = "Line breaks:"
        lblTotalCaption.Text = "Records in file:"
        lblAbstractNoCaption.Text = "Records read:"
        lblTotalImportedCaption.Text = "Records imported:"
        btnLog.Text = "&Log..."
        btnLog.SetBounds(8, 216, 75, 25)
        btnImport.Text = "&Import"
        btnImport.SetBounds(336, 216, 75, 25)
        btnImport.Enabled = False
        btnClose.Text = "Close"
        btnClose.SetBounds(417, 216, 75, 25)
        CancelButton = btnClose
        Controls.AddRange(New Control() {lblFile, txtImportFile, btnBrowse, chkAudit, btnLog, btnImport, btnClose})
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Using dlg As New OpenFileDialog
            dlg.InitialDirectory = objAppConfig.ImportPath
            dlg.Filter = "NAACCR files (*.txt;*.dat;*.xml)|*.txt;*.dat;*.xml|All files (*.*)|*.*"
            dlg.Title = My.Resources.ImportFileSelect
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                txtImportFile.Text = dlg.FileName
                btnImport.Enabled = CheckFile(dlg.FileName)
            End If
        End Using
    End Sub

    ''' <summary>Reads the file's version, type and size into the labels; False if it cannot be imported.</summary>
    Private Function CheckFile(ByVal sFile As String) As Boolean
        bXML = sFile.EndsWith(".xml", StringComparison.OrdinalIgnoreCase)
        bPreVersion = False
        If bXML Then
            Dim sRegistryType As String = String.Empty
            Return General.GetXMLAbstractDetail(sFile, lblCrLf, lblTotalImported, lblTotal, lblVersion, lblNAACCR, sRegistryType, bPreVersion)
        End If
        Return General.xValidateImportFile(sFile, lblCrLf, lblTotalImported, lblTotal, lblVersion, lblNAACCR, bPreVersion)
    End Function

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Dim sFile As String = txtImportFile.Text.Trim
        Dim bAudit As Boolean = chkAudit.Checked
        Try
            btnImport.Enabled = False
            If bXML Then sFile = XMLToFlatFile(sFile)
            If bPreVersion Then
                General.ImportPreviousNAACCRVersionRecords(sFile, bAudit, sFile, lblAbstractNo, lblTotalImported, lblTotal)
            Else
                General.ImportAbstracts(bAudit, sFile, lblAbstractNo, lblTotalImported, lblTotal, , , txtImportFile.Text.Trim)
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ImportNAACCRFile.btnImport_Click", ex.Message, True)
            MessageBox.Show(ex.Message, My.Resources.ImportTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The tumors of a NAACCR XML file as a temporary fixed-width file of the current layout (each
    ''' item at its start column), which the fixed-width import then reads.
    ''' </summary>
    Private Function XMLToFlatFile(ByVal sXmlFile As String) As String
        Dim v210 As New XMLAbstract.Version210(NAACCR_RECORD_VERSION, Common.NAACCRDictionary.LayoutName, Common.NAACCRDictionary.MetaFileName)
        Dim dtItems As DataTable = v210.ImportAbstract(sXmlFile)
        Dim dtLayout As DataTable = objDBManager.GetCaseDictionary(objApp.DictionaryTable)
        Dim starts As New Dictionary(Of Integer, Integer)
        For Each dr As DataRow In dtLayout.Rows
            Dim iItem, iStart As Integer
            If Integer.TryParse(dr("FieldNumber").ToString, iItem) AndAlso Integer.TryParse(dr("FieldStart").ToString, iStart) Then starts(iItem) = iStart
        Next
        Dim sFlat As String = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(sXmlFile) & "_flat.txt")
        Using writer As New StreamWriter(sFlat) With {.NewLine = vbCrLf}
            Dim iRecord As Integer = -1
            Dim arr() As Char = Nothing
            For Each dr As DataRow In dtItems.Rows
                If CInt(dr("RecordID")) <> iRecord Then
                    If arr IsNot Nothing Then writer.WriteLine(New String(arr))
                    arr = Space(objApp.RecordLength)
                    iRecord = CInt(dr("RecordID"))
                End If
                Dim iStart As Integer
                Dim sValue As String = dr("FieldValue").ToString
                If starts.TryGetValue(CInt(dr("NAACCRItemNumber")), iStart) AndAlso iStart - 1 + sValue.Length <= arr.Length Then
                    sValue.CopyTo(0, arr, iStart - 1, sValue.Length)
                End If
            Next
            If arr IsNot Nothing Then writer.WriteLine(New String(arr))
        End Using
        bPreVersion = False
        General.xValidateImportFile(sFlat, lblCrLf, lblTotalImported, lblTotal, lblVersion, lblNAACCR, bPreVersion)
        Return sFlat
    End Function

    Private Sub btnLog_Click(sender As Object, e As EventArgs) Handles btnLog.Click
        ImportLog.Show(Me)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
