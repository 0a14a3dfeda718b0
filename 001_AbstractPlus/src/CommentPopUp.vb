''' <summary>
''' The audit comment of one field, edited in a larger box beside it: OK writes the text back to
''' the field's comment box (the control named sName + sField), Cancel leaves it.
''' </summary>
Public Class CommentPopUp
    Inherits Form

    ''' <summary>The NAACCR item number of the field the comment belongs to.</summary>
    Public sField As String
    ''' <summary>The three-character name prefix of the comment box.</summary>
    Public sName As String

    Friend WithEvents txtComment As New TextBox
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        Text = "Comment"
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        ClientSize = New Size(400, 200)
        txtComment.SetBounds(8, 8, 384, 150)
        txtComment.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        txtComment.Multiline = True
        txtComment.ScrollBars = ScrollBars.Vertical
        btnOK.Text = "OK"
        btnOK.SetBounds(236, 166, 75, 25)
        btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(317, 166, 75, 25)
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        CancelButton = btnCancel
        Controls.AddRange(New Control() {txtComment, btnOK, btnCancel})
    End Sub

    ''' <summary>Shows the comment at (x, y) of the abstract window.</summary>
    Public Sub LoadMsg(ByVal sComment As String, ByVal x As Integer, ByVal y As Integer, ByVal e As EventArgs)
        txtComment.Text = sComment
        Location = AbstractPlusMain.PointToScreen(New Point(x, y))
        Show(AbstractPlusMDI)
        txtComment.Focus()
        txtComment.SelectionStart = txtComment.TextLength
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim found As Control() = g_pnlMain.Controls.Find(sName & sField, True)
        If found.Length > 0 Then found(0).Text = txtComment.Text
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
