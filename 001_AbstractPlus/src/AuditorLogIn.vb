''' <summary>
''' Checks an auditor's password against the first row returned by objDBManager.LogInAuditor, and
''' can switch into a mode that also stores a new password. The outcome goes into the shared
''' GlobalVariables.g_bAuditorPass flag and into a status message on the AbstractPlusMDI status
''' strip. The change mode is signalled in two places: the visibility of the new-password fields,
''' which OK_Click checks, and the form caption, which the status and help code compare against
''' My.Resources.AuditorPasswordChg.
''' </summary>
Public Class AuditorLogIn

    ''' <summary>
    ''' Turns on change mode, which cannot be turned off once on; disabling the button stops it from
    ''' being entered twice.
    ''' </summary>
    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        NewPassword.Visible = True
        txtNewPassword.Visible = True
        ConfirmPassword.Visible = True
        txtConfirmPassword.Visible = True
        Change.Enabled = False
        Me.Text = My.Resources.AuditorPasswordChg
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click

        Dim dr As DataRow

        ' NewPassword becomes visible only through Change_Click, so this branch runs only in
        ' change mode.
        If NewPassword.Visible = True Then
            'if we are changing the password, the validity of the "old" password is checked
            'here, before continuing.

            If txtNewPassword.Text.Length > 0 AndAlso String.Compare(txtNewPassword.Text, txtConfirmPassword.Text) = 0 Then
                ' Reads only the first row; if LogInAuditor returns no rows, Rows(0) throws.
                dr = GlobalVariables.objDBManager.LogInAuditor().Rows(0)
                ' String.Compare is case-sensitive, so "Secret" does not match "secret".
                If String.Compare(txtPassword.Text, CStr(dr.Item("AuditorPassword"))) = 0 Then
                    ' The new password is written only after the old one has matched;
                    ' g_bAuditorPass is then set to True as for a normal login.
                    GlobalVariables.objDBManager.UpdateAuditor(txtNewPassword.Text)
                    GlobalVariables.g_bAuditorPass = True
                    Me.Close()
                Else
                    ' The password was incorrect.
                    MessageBox.Show(My.Resources.OldPswdWrong, My.Resources.InvalidPassword, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' The form stays open, so clearing the field and moving focus back to it
                    ' allows another try.
                    txtPassword.Text = String.Empty
                    txtPassword.Focus()
                    GlobalVariables.g_bAuditorPass = False
                End If
            Else
                ' The new passswords did not match.
                MessageBox.Show(My.Resources.NewPswdNoMatch, My.Resources.InvalidPassword, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Both new fields are cleared, because the entries do not say which of the two was
                ' mistyped.
                txtNewPassword.Text = String.Empty
                txtConfirmPassword.Text = String.Empty
                txtNewPassword.Focus()
                GlobalVariables.g_bAuditorPass = False
            End If

        Else
            ' compare the entered password to the one in the database.
            dr = GlobalVariables.objDBManager.LogInAuditor().Rows(0)
            If String.Compare(CStr(dr.Item("AuditorPassword")), txtPassword.Text) <> 0 Then
                ' the passwords did not match.
                MessageBox.Show(My.Resources.PswdWrong, My.Resources.InvalidPassword, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtPassword.Text = String.Empty
                txtPassword.Focus()
                GlobalVariables.g_bAuditorPass = False
            Else
                ' The passwords matched because we got through that.
                GlobalVariables.g_bAuditorPass = True
                Me.Close()
            End If


        End If
        ' The flag and the caption together pick one of four status messages: success or failure,
        ' for either a login or a password change.
        With AbstractPlusMDI
            If GlobalVariables.g_bAuditorPass = True Then
                If Me.Text = My.Resources.AuditorPasswordChg Then

                    .tsStatus.Text = My.Resources.StatusLabelAuditorPasswordSuccess
                Else

                    .tsStatus.Text = My.Resources.StatusLabelAuditorLoginSuccess
                End If

            Else
                If Me.Text = My.Resources.AuditorPasswordChg Then

                    .tsStatus.Text = My.Resources.StatusLabelAuditorPasswordFail
                Else

                    .tsStatus.Text = My.Resources.StatusLabelAuditorLoginFail
                End If

            End If
        End With


    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Cancelling counts as a failed login.
        GlobalVariables.g_bAuditorPass = False
        Me.Close()
    End Sub

    Private Sub AuditorLogIn_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes the form after each close and gives focus back to the MDI parent.
        Me.Dispose()
        AbstractPlusMDI.Focus()
    End Sub

    Private Sub AuditorLogIn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        txtPassword.Focus()

    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ' The help topic follows the caption, so change mode opens a different topic from plain
        ' login.
        If Me.Text = My.Resources.AuditorPasswordChg Then
            Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "99")
        Else
            Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "97")
        End If
    End Sub
End Class
