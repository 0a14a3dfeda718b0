Imports System.Text.RegularExpressions

Public Class ChangePassword

    ''' <summary>
    ''' Order matters: empty fields, then new/confirm match, then strength policy, then old
    ''' password, then history. Each failure shows a warning and returns without saving.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If txtUsername.Text.Length = 0 Then
            MessageBox.Show(My.Resources.MissingUserName,
                            My.Resources.PasswordChangeTitle,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
            Exit Sub
        End If
        If txtPassword.Text.Length = 0 Then
            MessageBox.Show(My.Resources.MissingPassword,
                            My.Resources.PasswordChangeTitle,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
            Exit Sub
        End If

        If txtNewPassword.Text.Length = 0 Then
            MessageBox.Show(My.Resources.MissingPassword,
                            My.Resources.PasswordChangeTitle,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
            txtNewPassword.Focus()
            Exit Sub
        End If

        '---Check new password and confirmation.
        If String.Compare(txtNewPassword.Text, txtConfirmPassword.Text) = 0 Then
            If objApp.EnforceStgPswd Then
                Dim regex As Regex = New Regex(objApp.RegExpression)

                ' Testing the confirmation is enough, since it already equals the new password.
                If Not regex.IsMatch(txtConfirmPassword.Text) Then
                    MessageBox.Show(My.Resources.PswdFormatError & vbNewLine & vbNewLine & objApp.PolicyDesc, My.Resources.InvalidPassword,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Warning)
                    txtNewPassword.Text = String.Empty
                    txtConfirmPassword.Text = String.Empty
                    txtNewPassword.Focus()

                    Exit Sub
                End If
            End If
            '---Retrieve the user salt and password information
            Dim objUserInfo = objDBManager.LogInUser(txtUsername.Text)

            '---Check if old password is the same as stored one.
            ' The old password is hashed with the stored salt. The new hash reuses that salt, so
            ' the salt is never renewed here.
            If objUserInfo IsNot Nothing AndAlso String.Compare(Encryption.GenerateHashDigest(objUserInfo.Salt, txtPassword.Text), objUserInfo.Password) = 0 Then
                ' The new hash and expiry are written into the user record before the history check,
                ' because that check reads them.
                With objUserInfo
                    '---Populate the user password.
                    .Password = Encryption.GenerateHashDigest(.Salt, txtConfirmPassword.Text)

                    '---Get the new expiration date.
                    .PasswordExpires = Now.AddDays(objApp.PswdExpires).Date

                    '---check if password exists in userpswdhistory
                    If objDBManager.GetUsersPasswordHistory(objUserInfo) Then
                        '---The password has not existed in database.
                        '---Update user information - password and Expire date.
                        objDBManager.UpdatePassword(objUserInfo)

                        '---UpdatePasswordHistory.
                        objDBManager.UpdateUserPasswordHistory(.UserID, .Password, objApp.PasswordHistory)
                    Else
                        MessageBox.Show(My.Resources.PswdPreviousError, My.Resources.InvalidPassword,
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Warning)
                        txtNewPassword.Text = String.Empty
                        txtConfirmPassword.Text = String.Empty
                        txtNewPassword.Focus()
                        Exit Sub
                    End If
                    g_UserInfo = objUserInfo
                    g_bLogOnSuccessful = True

                    ' The status text below reads the user record, not this form's controls, so it
                    ' still works after FormClosed disposes the form.
                    Me.Close()

                    '---Update the logged on user name.
                    AbstractPlusMDI.tsUser.Text = String.Format("{0}({1})", .UserID, .Initials)
                End With
            Else
                MessageBox.Show(My.Resources.OldPswdWrong,
                                My.Resources.PasswordChangeTitle,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning)
                ' Only the old password is cleared; the new entries already passed their checks.
                txtPassword.Text = String.Empty
                txtPassword.Focus()
                Exit Sub
            End If
        Else
            MessageBox.Show(My.Resources.NewPswdNoMatch,
            My.Resources.PasswordChangeTitle,
            MessageBoxButtons.OK,
            MessageBoxIcon.Warning)
            txtNewPassword.Text = String.Empty
            txtConfirmPassword.Text = String.Empty
            txtNewPassword.Focus()

            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' The button's DialogResult closes only a modal dialog; Close also covers a modeless Show.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub ChangePassword_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposing here means the dialog cannot be reopened; show a new instance instead.
        Me.Dispose()
        AbstractPlusMDI.Focus()
    End Sub

    Private Sub ChangePassword_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtUsername.Text = g_UserInfo.UserID
        txtPassword.Text = String.Empty

        txtNewPassword.Text = String.Empty
        txtConfirmPassword.Text = String.Empty

        txtPassword.Focus()

        ' Stays False unless a change is saved, so Cancel or closing reports failure.
        g_bLogOnSuccessful = False
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, _
            HelpNavigator.TopicId, "48")
    End Sub
End Class
