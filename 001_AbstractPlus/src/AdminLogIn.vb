''' <summary>
''' Gates administrator access by comparing the typed password with the AdminPassword column of the
''' first row that objDBManager.LogInAdmin returns, and can also replace that password. Change_Click
''' switches the form into change mode by showing the new and confirm fields and setting the
''' caption. OK_Click and btnHelp_Click read that mode back from field visibility or the caption.
''' The result is stored in the shared flag g_bAdminPass, which Cancel clears, and is reported on
''' the AbstractPlusMDI status bar.
''' </summary>
Public Class AdminLogIn
    Private Sub Change_Click(ByVal sender As System.Object, ByVal E As System.EventArgs) Handles Change.Click
        NewPassword.Visible = True
        txtNewPassword.Visible = True
        ConfirmPassword.Visible = True
        txtConfirmPassword.Visible = True
        ' Disabling the button makes change mode one-way for this form instance, and the caption
        ' set next is the marker that later handlers compare against.
        Change.Enabled = False
        Me.Text = My.Resources.Resources.AdminPasswordChg
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click

        ' Only Change_Click makes NewPassword visible, so this branch runs only in change mode.
        If (NewPassword.Visible = True) Then
            ' An empty new password, or one that differs case-sensitively from the confirmation,
            ' is rejected before the old password is checked.
            If (txtNewPassword.Text.Length > 0 AndAlso String.Compare(txtNewPassword.Text, txtConfirmPassword.Text) = 0) Then
                ' Row 0 is read directly, so an empty LogInAdmin table would throw here.
                Dim dr As DataRow = objDBManager.LogInAdmin.Rows(0)
                If (String.Compare(txtPassword.Text, CStr(dr("AdminPassword"))) = 0) Then
                    ' The update is reached only after both the confirmation and the old-password
                    ' checks pass.
                    objDBManager.UpdateAdmin(txtNewPassword.Text)
                    g_bAdminPass = True
                    Me.Close()
                Else
                    MessageBox.Show(My.Resources.OldPswdWrong, My.Resources.InvalidPassword, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtPassword.Text = String.Empty
                    txtPassword.Focus()
                    g_bAdminPass = False
                End If
            Else
                MessageBox.Show(My.Resources.NewPswdNoMatch, _
                        My.Resources.InvalidPassword, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtNewPassword.Text = String.Empty
                txtConfirmPassword.Text = String.Empty
                txtNewPassword.Focus()
                g_bAdminPass = False
            End If
        Else
            Dim dr As DataRow = objDBManager.LogInAdmin.Rows(0)
            If (String.Compare(CStr(dr("AdminPassword")), txtPassword.Text) <> 0) Then
                MessageBox.Show(My.Resources.PswdWrong, _
                        My.Resources.InvalidPassword, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtPassword.Text = String.Empty
                txtPassword.Focus()
                g_bAdminPass = False
            Else
                g_bAdminPass = True
                Me.Close()
            End If
        End If

        ' This runs after either path, including a successful one that has already called Close,
        ' and the caption tells a password change apart from a plain login.
        With AbstractPlusMDI
            If (g_bAdminPass) Then
                If (Me.Text = My.Resources.AdminPasswordChg) Then
                    .tsStatus.Text = My.Resources.StatusLabelAdminPasswordSuccess
                Else
                    .tsStatus.Text = My.Resources.StatusLabelAdminLoginSuccess
                End If
            Else
                If (Me.Text = My.Resources.AdminPasswordChg) Then
                    .tsStatus.Text = My.Resources.StatusLabelAdminPasswordFail
                Else
                    .tsStatus.Text = My.Resources.StatusLabelAdminLoginFail
                End If
            End If
        End With

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' A cancelled dialog is recorded as failed access.
        g_bAdminPass = False
        Me.Close()
    End Sub

    Private Sub AdminLogIn_FormClosed(ByVal sender As Object, _
                ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed

        Me.Dispose()
        AbstractPlusMDI.Focus()

    End Sub

    Private Sub AdminLogIn_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        txtPassword.Focus()
    End Sub

    Private Sub btnHelp_Click(sender As System.Object, e As System.EventArgs) Handles btnHelp.Click
        If (Me.Text = My.Resources.AdminPasswordChg) Then
            ' The help topic follows the caption, so it matches whichever mode the form is in.
            Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "98")
        Else
            Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "96")
        End If
    End Sub
End Class
