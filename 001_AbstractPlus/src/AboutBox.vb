''' <summary>
''' Help > About: the program's name, version, copyright and company from its assembly.
''' </summary>
Public Class AboutBox
    Inherits Form

    Friend WithEvents lblTitle As New Label
    Friend WithEvents lblVersion As New Label
    Friend WithEvents lblCopyright As New Label
    Friend WithEvents lblCompany As New Label
    Friend WithEvents txtDescription As New TextBox
    Friend WithEvents btnOK As New Button

    Public Sub New()
        Text = "About"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(420, 230)
        Dim y As Integer = 12
        For Each lbl As Label In {lblTitle, lblVersion, lblCopyright, lblCompany}
            lbl.SetBounds(12, y, 396, 20)
            y += 24
            Controls.Add(lbl)
        Next
        txtDescription.SetBounds(12, y, 396, 70)
        txtDescription.Multiline = True
        txtDescription.ReadOnly = True
        txtDescription.TabStop = False
        btnOK.Text = "OK"
        btnOK.SetBounds(333, 195, 75, 25)
        btnOK.DialogResult = DialogResult.OK
        AcceptButton = btnOK
        CancelButton = btnOK
        Controls.Add(txtDescription)
        Controls.Add(btnOK)
    End Sub

    Private Sub AboutBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        With My.Application.Info
            Text = String.Format("About {0}", .Title)
            lblTitle.Text = .ProductName
            lblVersion.Text = String.Format("Version {0}", .Version.ToString)
            lblCopyright.Text = .Copyright
            lblCompany.Text = .CompanyName
            txtDescription.Text = .Description
        End With
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Close()
    End Sub
End Class
