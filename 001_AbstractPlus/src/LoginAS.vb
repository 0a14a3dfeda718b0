''' <summary>
''' Dialog that fills the domain box with the current user's domain name on load; its OK and Cancel
''' handlers set the matching dialog result and close.
''' </summary>
Public Class LoginAS
   Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      Me.DialogResult = System.Windows.Forms.DialogResult.OK
      Me.Close()
   End Sub

   Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.Close()
   End Sub

   Private Sub LoginAS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      txtDomain.Text = Environment.UserDomainName
   End Sub
End Class
