''' <summary>
''' Auditor > Reported tumors: the abstracts case finding found reported (CaseFound 1, where the
''' case-finding screen saves them), listed for review.
''' </summary>
Public Class ReportedTumors
    Inherits Form

    Friend WithEvents lblAudit As New Label
    Friend WithEvents dgTumors As New DataGridView
    Friend WithEvents btnClose As New Button

    Public Sub New()
        Text = "Reported Tumors"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(760, 440)
        lblAudit.SetBounds(8, 8, 744, 20)
        dgTumors.SetBounds(8, 32, 744, 366)
        dgTumors.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgTumors.ReadOnly = True
        dgTumors.AllowUserToAddRows = False
        dgTumors.RowHeadersVisible = False
        dgTumors.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        btnClose.Text = "Close"
        btnClose.SetBounds(677, 406, 75, 25)
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        CancelButton = btnClose
        Controls.AddRange(New Control() {lblAudit, dgTumors, btnClose})
    End Sub

    Private Sub ReportedTumors_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dt As New DataTable
        Try
            lblAudit.Text = g_strAuditDBName
            Using cmd As New OleDbCommand("SELECT * FROM Abstracts WHERE CaseFound = 1", dbConnection.AbsPlus)
                Using da As New OleDbDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
            dgTumors.DataSource = dt
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ReportedTumors.ReportedTumors_Load", ex.Message, True)
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
