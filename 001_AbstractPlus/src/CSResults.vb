''' <summary>
''' Displays results in text boxes; the Close button clears them before closing, and closing
''' disposes the form and hands focus back to AbstractPlusMain.
''' </summary>
Public Class CSResults

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        txtAJCC.Text = String.Empty
        txtAJCC7.Text = String.Empty
        txtMessage.Text = String.Empty
        txtSEER1997.Text = String.Empty
        txtSEER2000.Text = String.Empty
        Me.Close()
    End Sub

    Private Sub CSResults_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        MyBase.Dispose()

        AbstractPlusMain.Focus()
    End Sub

    Private Sub CSResults_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Puts the caret at the start of the message box before it becomes read-only.
        txtMessage.SelectionStart = 0
        txtMessage.ReadOnly = True
    End Sub
End Class
