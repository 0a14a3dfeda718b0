''' <summary>
''' The doctor look-up: doctors found by code or name in the doctor table; when opened from a
''' doctor field (bEnableSelect), Select writes the chosen doctor's code into that field.
''' </summary>
Public Class DocQuery
    Inherits Form

    ''' <summary>The label of the field the look-up was opened from.</summary>
    Public sFieldLabel As String = String.Empty
    ''' <summary>Whether a chosen doctor may be written into the field g_strFieldName.</summary>
    Public bEnableSelect As Boolean
    ''' <summary>The doctor table of the field's look-up (DoctorQuery when not given).</summary>
    Public CodeField As String = String.Empty

    Private dtDoctors As DataTable

    Friend WithEvents lblField As New Label
    Friend WithEvents txtSearch As New TextBox
    Friend WithEvents rbID As New RadioButton
    Friend WithEvents rbName As New RadioButton
    Friend WithEvents btnSearch As New Button
    Friend WithEvents dgDoctors As New DataGridView
    Friend WithEvents btnSelect As New Button
    Friend WithEvents btnClose As New Button

    Public Sub New()
        Text = "Doctor Query"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(700, 420)
        MinimizeBox = False
        lblField.SetBounds(8, 8, 684, 20)
        txtSearch.SetBounds(8, 34, 300, 20)
        rbID.Text = "Doctor ID"
        rbID.SetBounds(318, 34, 90, 20)
        rbName.Text = "Name"
        rbName.SetBounds(410, 34, 80, 20)
        rbName.Checked = True
        btnSearch.Text = "&Search"
        btnSearch.SetBounds(500, 31, 75, 25)
        dgDoctors.SetBounds(8, 64, 684, 316)
        dgDoctors.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgDoctors.ReadOnly = True
        dgDoctors.AllowUserToAddRows = False
        dgDoctors.RowHeadersVisible = False
        dgDoctors.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgDoctors.MultiSelect = False
        dgDoctors.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        btnSelect.Text = "Se&lect"
        btnSelect.SetBounds(536, 388, 75, 25)
        btnSelect.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnClose.Text = "Close"
        btnClose.SetBounds(617, 388, 75, 25)
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        AcceptButton = btnSearch
        CancelButton = btnClose
        Controls.AddRange(New Control() {lblField, txtSearch, rbID, rbName, btnSearch, dgDoctors, btnSelect, btnClose})
    End Sub

    Private Sub DocQuery_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            lblField.Text = sFieldLabel
            btnSelect.Enabled = bEnableSelect
            Dim sTable As String = If(String.IsNullOrEmpty(CodeField), "DoctorQuery", CodeField)
            dtDoctors = objDBManager.GetDoctorsRecords(sTable, String.Empty, String.Empty)
            dgDoctors.DataSource = dtDoctors.DefaultView
            txtSearch.Text = String.Empty
            txtSearch.Focus()
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\DocQuery.DocQuery_Load", ex.Message, True)
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>Keeps the doctors whose code (or name) starts with the search text.</summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        If dtDoctors Is Nothing Then Exit Sub
        Dim sText As String = txtSearch.Text.Trim.Replace("'", "''").Replace("[", "[[]").Replace("*", "[*]").Replace("%", "[%]")
        If sText.Length = 0 Then
            dtDoctors.DefaultView.RowFilter = String.Empty
        ElseIf rbID.Checked Then
            dtDoctors.DefaultView.RowFilter = String.Format("Convert(DOCID, 'System.String') LIKE '{0}*'", sText)
        Else
            dtDoctors.DefaultView.RowFilter = String.Format("Name LIKE '{0}*'", sText)
        End If
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        If dgDoctors.CurrentRow Is Nothing Then Exit Sub
        Dim sCode As String = dgDoctors.CurrentRow.Cells("DOCID").Value.ToString
        Dim found As Control() = g_pnlMain.Controls.Find(g_strFieldName, True)
        If found.Length > 0 Then found(0).Text = sCode
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub dgDoctors_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgDoctors.CellDoubleClick
        If bEnableSelect AndAlso e.RowIndex >= 0 Then btnSelect_Click(sender, e)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
