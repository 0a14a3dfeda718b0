Namespace TNM9

    ''' <summary>
    ''' The value look-up of a 2018+ staging field: the schema's table for the field (codes and
    ''' descriptions, with its notes); a double click or OK takes the row's code as Value.
    ''' </summary>
    Public Class TNM9LookupForm
        Inherits Form

        Public StagingTable As TNM9_Staging.SchemaTable
        Public SchemdID As String
        Public SchemaTitle As String
        Public TNMEdition As String
        Public SEERVersion As String
        ''' <summary>The code chosen.</summary>
        Public Value As String = String.Empty

        Friend WithEvents lblSchema As New Label
        Friend WithEvents dgTable As New DataGridView
        Friend WithEvents txtNotes As New TextBox
        Friend WithEvents btnOK As New Button
        Friend WithEvents btnCancel As New Button

        Public Sub New()
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(720, 520)
            lblSchema.SetBounds(8, 8, 704, 36)
            dgTable.SetBounds(8, 48, 704, 320)
            dgTable.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            dgTable.ReadOnly = True
            dgTable.AllowUserToAddRows = False
            dgTable.RowHeadersVisible = False
            dgTable.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            dgTable.MultiSelect = False
            txtNotes.SetBounds(8, 374, 704, 106)
            txtNotes.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            txtNotes.Multiline = True
            txtNotes.ReadOnly = True
            txtNotes.ScrollBars = ScrollBars.Vertical
            btnOK.Text = "OK"
            btnOK.SetBounds(556, 488, 75, 25)
            btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            btnCancel.Text = "Cancel"
            btnCancel.SetBounds(637, 488, 75, 25)
            btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            btnCancel.DialogResult = DialogResult.Cancel
            CancelButton = btnCancel
            Controls.AddRange(New Control() {lblSchema, dgTable, txtNotes, btnOK, btnCancel})
        End Sub

        Private Sub TNM9LookupForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Try
                lblSchema.Text = String.Format("{0} ({1}){2}AJCC edition {3}, SEER version {4}", SchemaTitle, SchemdID, vbCrLf, TNMEdition, SEERVersion)
                If StagingTable Is Nothing Then Exit Sub
                Text = StagingTable.Title
                For i As Integer = 0 To StagingTable.Columns.Count - 1
                    dgTable.Columns.Add("col" & i, StagingTable.Columns(i).Title)
                Next
                If dgTable.Columns.Count > 0 Then dgTable.Columns(dgTable.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                For Each row As List(Of String) In StagingTable.Data
                    dgTable.Rows.Add(row.ToArray())
                Next
                txtNotes.Text = String.Join(vbCrLf, StagingTable.Notes)
            Catch ex As Exception
                Logger.Log.Write("AbstractPlus\TNM9LookupForm.TNM9LookupForm_Load", ex.Message, True)
            End Try
        End Sub

        Private Sub Choose(ByVal rowIndex As Integer)
            If rowIndex < 0 Then Exit Sub
            Value = CStr(dgTable(0, rowIndex).Value)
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
End Namespace
