''' <summary>
''' Options > Language: the language of the look-ups and of day/month order in dates; kept in the
''' user settings and taken by the data manager at once.
''' </summary>
Public Class LanguageSelection
    Inherits Form

    Friend WithEvents lblLanguage As New Label
    Friend WithEvents cboLanguage As New ComboBox
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        Text = "Language"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(300, 100)
        lblLanguage.Text = "Language:"
        lblLanguage.SetBounds(12, 15, 80, 20)
        cboLanguage.SetBounds(96, 12, 192, 21)
        cboLanguage.DropDownStyle = ComboBoxStyle.DropDownList
        cboLanguage.Items.AddRange(New Object() {My.Resources.LanguageEnglishType, "French"})
        btnOK.Text = "OK"
        btnOK.SetBounds(132, 64, 75, 25)
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(213, 64, 75, 25)
        btnCancel.DialogResult = DialogResult.Cancel
        AcceptButton = btnOK
        CancelButton = btnCancel
        Controls.AddRange(New Control() {lblLanguage, cboLanguage, btnOK, btnCancel})
    End Sub

    Private Sub LanguageSelection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cboLanguage.SelectedIndex = Math.Max(0, cboLanguage.FindStringExact(objApp.CurrentLanguage))
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        objApp.CurrentLanguage = cboLanguage.Text
        objDBManager.Language = cboLanguage.Text
        My.Settings.Language = cboLanguage.Text
        My.Settings.Save()
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
