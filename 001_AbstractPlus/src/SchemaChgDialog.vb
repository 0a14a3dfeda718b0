''' <summary>
''' Told when the Collaborative Stage schema of the abstract changes (site, histology or
''' discriminator edited): the CS fields coded under the old schema need checking.
''' </summary>
Public Class SchemaChgDialog
    Inherits Form

    Friend WithEvents picIcon As New PictureBox
    Friend WithEvents lblMessage As New Label
    Friend WithEvents btnOK As New Button

    Public Sub New()
        Text = "Schema Changed"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(400, 120)
        picIcon.SetBounds(12, 12, 32, 32)
        picIcon.Image = SystemIcons.Warning.ToBitmap()
        lblMessage.SetBounds(56, 12, 332, 64)
        lblMessage.Text = "The Collaborative Stage schema for this abstract has changed." & vbCrLf &
            "Please review the CS fields and the site-specific factors."
        btnOK.Text = "OK"
        btnOK.SetBounds(313, 86, 75, 25)
        btnOK.DialogResult = DialogResult.OK
        AcceptButton = btnOK
        CancelButton = btnOK
        Controls.AddRange(New Control() {picIcon, lblMessage, btnOK})
    End Sub
End Class
