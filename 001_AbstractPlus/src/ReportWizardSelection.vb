''' <summary>
''' Reports > Report wizard: a new report through the wizard, or a blank one in the designer.
''' </summary>
Public Class ReportWizardSelection
    Inherits Form

    Friend WithEvents rbWizard As New RadioButton
    Friend WithEvents rbBlank As New RadioButton
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        Text = "Report Wizard"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(320, 120)
        rbWizard.Text = "Create a report with the wizard"
        rbWizard.SetBounds(12, 12, 296, 22)
        rbWizard.Checked = True
        rbBlank.Text = "Start with a blank report in the designer"
        rbBlank.SetBounds(12, 38, 296, 22)
        btnOK.Text = "OK"
        btnOK.SetBounds(152, 84, 75, 25)
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(233, 84, 75, 25)
        btnCancel.DialogResult = DialogResult.Cancel
        AcceptButton = btnOK
        CancelButton = btnCancel
        Controls.AddRange(New Control() {rbWizard, rbBlank, btnOK, btnCancel})
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            Hide()
            If rbWizard.Checked Then
                ReportWizardDialog.ShowDialog(AbstractPlusMDI)
            Else
                Dim report As New StiReport
                General.ConnectCurrentDBforCustomReport(report)
                report.ScriptLanguage = StiReportLanguageType.VB
                Call New ReportDesigner().LoadDesignerProperties()
                report.Design()
            End If
            DialogResult = DialogResult.OK
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ReportWizardSelection.btnOK_Click", ex.Message, True)
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
