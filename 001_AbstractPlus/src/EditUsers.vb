' A Windows Forms dialog for managing user accounts. It lists users from the database manager and
' lets the operator add a user with the default password, reset or delete the selected user, or
' log in as someone else. Picking a list entry fills the text boxes and loads that user's record
' into mUserInfo, which the add and reset handlers then write back. SetUserList rebuilds the list
' after each change and clears the inputs. The MDI menu and toolbar are disabled on load and
' activation and re-enabled when the form closes.
Imports AbstractPlus.Entities
Public Class EditUsers
    ''' <summary>
    ''' Holds the record being added, or the one last loaded by LogInUser on selection; the reset
    ''' handler reuses its Salt.
    ''' </summary>
    Private mUserInfo As New UserInformation
    ''' <summary>
    ''' True only while Load fills the form, so the selection handler ignores list changes made
    ''' during setup.
    ''' </summary>
    Private bSetup As Boolean

#Region "  Event Procedures "

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        'Help
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "17")
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        'Check for blank user and login

        With g_ErrorProvider
            ' Clear old error markers first so only the first failing check is flagged; each check
            ' exits on failure.
            .SetError(txtUserID, String.Empty)
            .SetError(txtUser, String.Empty)
            .SetError(txtInitals, String.Empty)

            If String.IsNullOrEmpty(txtUserID.Text) Then
                .SetError(txtUserID, My.Resources.EditUsersMissingID)
                Exit Sub
            End If

            ' ID rules: not empty, at least 5 characters, no spaces. For example "ab cd" passes
            ' the length test (5) but fails the space test.
            If txtUserID.Text.Length < 5 Then
                .SetError(txtUserID, My.Resources.EditUsersIDSize)
                Exit Sub
            End If

            If txtUserID.Text.IndexOf(" ") >= 0 Then
                .SetError(txtUserID, My.Resources.EditUsersIDSpaces)
                Exit Sub
            End If


            ' An empty name is also caught here, since 0 is less than 5.
            If txtUser.Text.Length < 5 Then
                .SetError(txtUser, My.Resources.EditUsersNameSize)
                Exit Sub
            End If


            If String.IsNullOrEmpty(txtInitals.Text) Then
                .SetError(txtInitals, My.Resources.EditUsersInitalsMissing)
                Exit Sub
            End If

            ' Initials must be at least 3 characters with no spaces.
            If txtInitals.Text.Length < 3 Then
                .SetError(txtInitals, My.Resources.EditUsersInitalsSize)
                Exit Sub
            End If

            If txtInitals.Text.IndexOf(" ") >= 0 Then
                .SetError(txtInitals, My.Resources.EditUsersInitalsSpaces)
                Exit Sub
            End If
        End With

        With mUserInfo
            .Name = txtUser.Text
            ' The new user gets a new salt and the default password hashed with it. Expiry is the
            ' date part of now plus objApp.PswdExpires days; for example, 90 gives midnight 90
            ' days ahead. Challenge questions are forced on first use.
            .Salt = Encryption.CreateSalt(5)
            .Password = Encryption.GenerateHashDigest(.Salt, My.Resources.DefaultUserPswd)
            .UserID = txtUserID.Text
            .Initials = txtInitals.Text
            .PasswordExpires = Now.AddDays(objApp.PswdExpires).Date
            .ForceSetChallengeQuestions = True
        End With

        ' On success, the hash is logged in password history, bounded by objApp.PasswordHistory,
        ' and the list refresh clears the fields. On failure only the fields are cleared.
        If objDBManager.AddUser(mUserInfo) = True Then
            With mUserInfo
                objDBManager.UpdateUserPasswordHistory(.UserID, .Password, objApp.PasswordHistory)
            End With
            SetUserList()
        Else
            txtInitals.Text = String.Empty
            txtUser.Text = String.Empty
            txtUserID.Text = String.Empty
        End If


        ' Once someone is logged in, switching user is allowed.
        If String.IsNullOrEmpty(txtCurrentUser.Text) = False Then
            btnChangeCurUser.Enabled = True
        End If

    End Sub

    Private Sub btnResetPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetPassword.Click
        'Change password
        If lstUsers.SelectedIndex = -1 Then
            MessageBox.Show(My.Resources.ResetUserSelect1st, My.Resources.EditUsersMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If MessageBox.Show(My.Resources.UserPswdResetQues, My.Resources.EditUsersMsgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' Keeps the Salt that LogInUser loaded on selection and hashes the default password
            ' with it.
            With mUserInfo
                .Name = txtUser.Text
                .Password = Encryption.GenerateHashDigest(.Salt, My.Resources.DefaultUserPswd)
                .UserID = txtUserID.Text
            End With

            objDBManager.UpdatePassword(mUserInfo)
            SetUserList()
        End If

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        'Delete a user
        With g_ErrorProvider
            .SetError(txtUserID, String.Empty)
            .SetError(txtUser, String.Empty)
            .SetError(txtInitals, String.Empty)
        End With

        ' Compares the logged-in ID with the ID box so the current account can't be removed; this
        ' runs before the selection check.
        If txtCurrentUser.Text = txtUserID.Text Then
            MessageBox.Show(My.Resources.DeleteCurUserErr, My.Resources.EditUsersMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        If lstUsers.SelectedIndex = -1 Then
            MessageBox.Show(My.Resources.ResetUserSelect1st, My.Resources.EditUsersMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If MessageBox.Show(My.Resources.DeleteUser & vbNewLine & txtUserID.Text, My.Resources.EditUsersMsgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            objDBManager.DeleteUser(txtUserID.Text)
            SetUserList()
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub lstUsers_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstUsers.SelectedIndexChanged
        If bSetup Then Exit Sub

        If lstUsers.SelectedIndex > -1 Then
            ' Value is "userid|Name|Initials" as built by SetUserList; for example "jsmith1|Jane
            ' Smith|JSM" splits into ID, name and initials. UBound > 0 requires at least two
            ' parts.
            Dim arrVar() = lstUsers.Items.Item(lstUsers.SelectedIndex).value.ToString.Split("|")

            If UBound(arrVar) > 0 Then
                txtUserID.Text = arrVar(0)
                txtUser.Text = arrVar(1)
                txtInitals.Text = arrVar(2)
                mUserInfo = objDBManager.LogInUser(txtUserID.Text)
            End If

        End If
    End Sub

    Private Sub btnChangeCurUser_Click(sender As Object, e As EventArgs) Handles btnChangeCurUser.Click
        ' Hide this form while the login dialog runs modally over the MDI parent, then show it
        ' again and show the new user in the box and in the MDI status label as "ID(Initials)".
        Me.Hide()

        LoginForm.ShowDialog(AbstractPlusMDI)
        LoginForm.Close()
        Me.Show(AbstractPlusMDI)
        txtCurrentUser.Text = g_UserInfo.UserID
        AbstractPlusMDI.tsUser.Text = String.Format("{0}({1})", g_UserInfo.UserID, g_UserInfo.Initials)
    End Sub

    Private Sub EditUsers_Activated(sender As System.Object, e As System.EventArgs) Handles Me.Activated
        DisableMDIMenu()
        DisableMDIToolbar()
    End Sub

    Private Sub EditUsers_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Dispose first, then return focus to the MDI parent.
        Me.Dispose()
        AbstractPlusMDI.Focus()
    End Sub

    Private Sub EditUsers_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        EnableMDIToolbar()
        EnableMDIMenu()
    End Sub
    Private Sub EditUsers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DisableMDIMenu()
        DisableMDIToolbar()

        bSetup = True

        ' With no one logged in, switching is disabled and the title shows the first instruction
        ' text.
        txtCurrentUser.Text = g_UserInfo.UserID

        If String.IsNullOrEmpty(txtCurrentUser.Text) = True Then
            btnChangeCurUser.Enabled = False
            Me.Text = My.Resources.EditUsersInstructionLabel1
        Else
            Me.Text = My.Resources.EditUsersInstructionLabel2
            btnChangeCurUser.Enabled = True
        End If

        SetUserList()

        bSetup = False
    End Sub

#End Region

#Region "  Screen Methods "

    Private Sub SetUserList()
        Dim dtUsers As DataTable = objDBManager.GetUsers

        lstUsers.Items.Clear()

        ' Each row gives display text "Name - userid  (Initials)" and the pipe-joined value the
        ' selection handler splits.
        For Each rowUsers As DataRow In dtUsers.Rows
            With lstUsers.Items
                .Add(New ListItem With {.Text = String.Format("{0} - {1}  ({2})", rowUsers.Item("Name"), rowUsers.Item("userid"), rowUsers.Item("Initials")), .Value = String.Format("{0}|{1}|{2}", rowUsers.Item("userid"), rowUsers.Item("Name"), rowUsers.Item("Initials"))})
            End With
        Next

        ' With no users, hide the actions that need an existing account and show the note instead.
        If dtUsers.Rows.Count = 0 Then
            btnChangeCurUser.Visible = False
            btnDelete.Visible = False
            btnResetPassword.Visible = False

            lblNote.Visible = True
            lblCurrUser.Visible = False
            txtCurrentUser.Visible = False

        Else
            btnChangeCurUser.Visible = True
            btnDelete.Visible = True
            btnResetPassword.Visible = True

            lblNote.Visible = False
            lblCurrUser.Visible = True
            txtCurrentUser.Visible = True
        End If

        btnAdd.Enabled = True

        ' Clearing the selection and inputs leaves the form ready for a fresh Add.
        lstUsers.SelectedIndex = -1

        txtInitals.Text = String.Empty
        txtUser.Text = String.Empty
        txtUserID.Text = String.Empty

        txtInitals.ReadOnly = False
        txtUser.ReadOnly = False
        txtUserID.ReadOnly = False


    End Sub

#End Region

End Class
