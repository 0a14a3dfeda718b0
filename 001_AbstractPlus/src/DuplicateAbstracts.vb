''' <summary>
''' The abstracts that match the one just saved on social security number, names and birth date,
''' listed after a save when there is more than one.
''' </summary>
Public Class DuplicateAbstracts
    Inherits Form

    Friend WithEvents lblInfo As New Label
    Friend WithEvents dgAbstracts As New DataGridView
    Friend WithEvents btnClose As New Button

    Public Sub New()
        Name = "DuplicateAbstracts"
        Text = "Possible Duplicate Abstracts"
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(640, 300)
        lblInfo.SetBounds(8, 8, 624, 20)
        lblInfo.Text = "These abstracts have the same social security number, name or birth date:"
        dgAbstracts.SetBounds(8, 32, 624, 226)
        dgAbstracts.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgAbstracts.ReadOnly = True
        dgAbstracts.AllowUserToAddRows = False
        dgAbstracts.RowHeadersVisible = False
        dgAbstracts.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        btnClose.Text = "Close"
        btnClose.SetBounds(557, 266, 75, 25)
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        CancelButton = btnClose
        Controls.AddRange(New Control() {lblInfo, dgAbstracts, btnClose})
    End Sub

    Public Property DuplicateAbstractList As DataTable
        Get
            Return CType(dgAbstracts.DataSource, DataTable)
        End Get
        Set(value As DataTable)
            dgAbstracts.DataSource = value
        End Set
    End Property

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
