''' <summary>
''' Asks for the schema discriminators a 2018+ schema needs: each table given is listed, and the
''' code chosen in it is kept (Nothing when none is chosen).
''' </summary>
Public Class Discriminator
    Inherits Form

    Public discriminator1Table As TNM9_Staging.SchemaTable
    Public discriminator2Table As TNM9_Staging.SchemaTable
    Public Discriminator1Code As String
    Public Discriminator2Code As String

    Friend WithEvents lblTable1 As New Label
    Friend WithEvents dgTable1 As New DataGridView
    Friend WithEvents lblTable2 As New Label
    Friend WithEvents dgTable2 As New DataGridView
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        Text = "Schema Discriminator"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(640, 480)
        lblTable1.SetBounds(8, 8, 624, 20)
        dgTable1.SetBounds(8, 30, 624, 190)
        lblTable2.SetBounds(8, 228, 624, 20)
        dgTable2.SetBounds(8, 250, 624, 190)
        For Each dg As DataGridView In {dgTable1, dgTable2}
            dg.ReadOnly = True
            dg.AllowUserToAddRows = False
            dg.RowHeadersVisible = False
            dg.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            dg.MultiSelect = False
        Next
        btnOK.Text = "OK"
        btnOK.SetBounds(476, 448, 75, 25)
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(557, 448, 75, 25)
        btnCancel.DialogResult = DialogResult.Cancel
        CancelButton = btnCancel
        Controls.AddRange(New Control() {lblTable1, dgTable1, lblTable2, dgTable2, btnOK, btnCancel})
    End Sub

    Private Sub Discriminator_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Fill(dgTable1, lblTable1, discriminator1Table)
        Fill(dgTable2, lblTable2, discriminator2Table)
    End Sub

    Private Shared Sub Fill(ByVal dg As DataGridView, ByVal lbl As Label, ByVal table As TNM9_Staging.SchemaTable)
        dg.Columns.Clear()
        dg.Enabled = table IsNot Nothing
        If table Is Nothing Then Exit Sub
        lbl.Text = table.Title
        For i As Integer = 0 To table.Columns.Count - 1
            dg.Columns.Add("col" & i, table.Columns(i).Title)
        Next
        dg.Columns(dg.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        For Each row As List(Of String) In table.Data
            dg.Rows.Add(row.ToArray())
        Next
        dg.ClearSelection()
    End Sub

    Private Shared Function Chosen(ByVal dg As DataGridView) As String
        If Not dg.Enabled OrElse dg.SelectedRows.Count = 0 Then Return Nothing
        Return CStr(dg.SelectedRows(0).Cells(0).Value)
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Discriminator1Code = Chosen(dgTable1)
        Discriminator2Code = Chosen(dgTable2)
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
