''' <summary>
''' Dialog class whose only member is an empty handler for StiWizard1's Click event.
''' </summary>
Public Class ReportWizardDialog

    Private Sub StiWizard1_Click(sender As Object, e As EventArgs) Handles StiWizard1.Click

    End Sub
End Class
