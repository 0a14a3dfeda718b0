''' <summary>
''' The pick list of a TNM 7 table (T, N, M or stage group of the current schema): its rows in a
''' grid; a double click or OK takes the row's code.
''' </summary>
Public Class PicklistForm
    Inherits Form

    ''' <summary>The table shown.</summary>
    Public table As TNM_Staging.TNMTable
    ''' <summary>The code chosen.</summary>
    Public selectedCode As String = String.Empty

    Private ReadOnly m_LookupName As String

    Friend WithEvents lblSubtitle As New Label
    Friend WithEvents dgTable As New DataGridView
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    ''' <summary>lookupName names the kind of list (TNMLOOKUP).</summary>
    Public Sub New(ByVal lookupName As String)
        m_LookupName = lookupName
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(700, 460)
        lblSubtitle.SetBounds(8, 8, 684, 20)
        dgTable.SetBounds(8, 32, 684, 388)
        dgTable.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgTable.ReadOnly = True
        dgTable.AllowUserToAddRows = False
        dgTable.RowHeadersVisible = False
        dgTable.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgTable.MultiSelect = False
        btnOK.Text = "OK"
        btnOK.SetBounds(536, 428, 75, 25)
        btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(617, 428, 75, 25)
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.DialogResult = DialogResult.Cancel
        CancelButton = btnCancel
        Controls.AddRange(New Control() {lblSubtitle, dgTable, btnOK, btnCancel})
    End Sub

    Private Sub PicklistForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If table Is Nothing Then Exit Sub
            lblSubtitle.Text = table.Subtitle
            For i As Integer = 0 To table.Columns.Count - 1
                dgTable.Columns.Add("col" & i, table.Columns(i).Title)
                If table.Columns(i).IsDescription Then dgTable.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Next
            For Each row As TNM_Staging.TNMTableRow In table.Rows
                dgTable.Rows.Add(row.Codes.ToArray())
            Next
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\PicklistForm.PicklistForm_Load " & m_LookupName, ex.Message, True)
        End Try
    End Sub

    ''' <summary>The code of a row: its last column that is not a description (a stage group
    ''' table's stage, after its T, N and M).</summary>
    Private Function RowCode(ByVal rowIndex As Integer) As String
        For i As Integer = table.Columns.Count - 1 To 0 Step -1
            If Not table.Columns(i).IsDescription Then Return CStr(dgTable(i, rowIndex).Value)
        Next
        Return CStr(dgTable(0, rowIndex).Value)
    End Function

    Private Sub Choose(ByVal rowIndex As Integer)
        If rowIndex < 0 OrElse table Is Nothing Then Exit Sub
        selectedCode = RowCode(rowIndex)
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub dgTable_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgTable.CellDoubleClick
        Choose(e.RowIndex)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If dgTable.CurrentRow IsNot Nothing Then Choose(dgTable.CurrentRow.Index)
    End Sub
End Class
