''' <summary>
''' Asked before an edited abstract is left (copy, print, exit, close): Yes saves it, No drops the
''' changes, Cancel goes back to it. Callers set g_bClosing before showing it; Cancel clears it.
''' </summary>
Public Class SaveAbstract
    Inherits Form

    Friend WithEvents lblMessage As New Label
    Friend WithEvents btnYes As New Button
    Friend WithEvents btnNo As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        Text = "Save Abstract"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 110)
        lblMessage.SetBounds(12, 12, 336, 50)
        lblMessage.Text = "The abstract has changed. Save the changes?"
        btnYes.Text = "&Yes"
        btnYes.SetBounds(111, 72, 75, 25)
        btnNo.Text = "&No"
        btnNo.SetBounds(192, 72, 75, 25)
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(273, 72, 75, 25)
        AcceptButton = btnYes
        CancelButton = btnCancel
        Controls.AddRange(New Control() {lblMessage, btnYes, btnNo, btnCancel})
    End Sub

    Private Sub btnYes_Click(sender As Object, e As EventArgs) Handles btnYes.Click
        Try
            If Abstract.SaveAbstracts(True) Then
                g_bAbstractChanged = False
            Else
                g_bClosing = False
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\SaveAbstract.btnYes_Click", ex.Message, True)
            MessageBox.Show(ex.Message, My.Resources.SaveAbstractTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            g_bClosing = False
        End Try
        DialogResult = DialogResult.Yes
    End Sub

    Private Sub btnNo_Click(sender As Object, e As EventArgs) Handles btnNo.Click
        g_bAbstractChanged = False
        DialogResult = DialogResult.No
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        g_bClosing = False
        DialogResult = DialogResult.Cancel
    End Sub
End Class
