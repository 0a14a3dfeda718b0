' Signs a user in. The OK handler checks the typed name and password against a salted hash in the
' user record. Depending on the form's state, it then does a normal login, a password change, or a
' one-time switch from a three-character name to a new user ID. btnChange_Click shows the
' new-password boxes and sets IsPwdChangeEvent, so the next OK takes the change branch; the forgot
' and change handlers also retitle the window, and btnHelp_Click reads that title to pick a help
' topic. Load checks the stored record versions, may start an external converter and queue this
' form's close, and opens the user editor when no users exist. The result is passed on through the
' shared g_bLogOnSuccessful and g_UserInfo.
Imports System.Text.RegularExpressions
Imports System.Data
Imports System
Imports System.Resources
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports AbstractPlus.Common
Imports AbstractPlus.Utility
Imports AbstractPlus.Entities
Imports AbstractPlus.Logger
Imports nconv21

Public Class LoginForm
    ''' <summary>
    ''' Set to True only by btnChange_Click and never cleared here. The strength check in the
    ''' normal-login branch only rejects a weak password once change mode has been entered.
    ''' </summary>
    Dim IsPwdChangeEvent As Boolean = False
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If txtUsername.Text.Length = 0 Then
                MessageBox.Show(My.Resources.MissingUserName, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtPassword.Text = String.Empty
                Exit Sub
            End If

            If txtPassword.Text.Length = 0 Then
                MessageBox.Show(My.Resources.MissingPassword, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            Dim HashPassword As String
            ' The branch is chosen by form state rather than by a flag. Once btnChange_Click has
            ' shown the new-password box, every OK is handled as a password change until the form
            ' closes.
            If txtNewPassword.Visible = True Then
                ' The comparison is case-sensitive. An empty new password, or one that differs
                ' from the confirmation, falls to the NewPswdNoMatch message at the bottom of this
                ' branch.
                If txtNewPassword.Text.Length > 0 AndAlso String.Compare(txtNewPassword.Text, txtConfirmPassword.Text, False) = 0 Then
                    If objApp.EnforceStgPswd Then
                        Dim RegularExpr As New Regex(objApp.RegExpression)
                        If RegularExpr.IsMatch(txtConfirmPassword.Text) = False Then
                            MessageBox.Show(My.Resources.PswdFormatError + vbNewLine + vbNewLine + objApp.PolicyDesc, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            txtNewPassword.Text = String.Empty
                            txtConfirmPassword.Text = String.Empty
                            txtNewPassword.Focus()
                            Exit Sub
                        End If
                    End If

                    ' The record is looked up by name only. The old password is verified below by
                    ' hashing the typed text with the record's own salt and comparing the result
                    ' with the stored hash.
                    g_UserInfo = objDBManager.LogInUser(txtUsername.Text)

                    If g_UserInfo Is Nothing Then
                        MessageBox.Show("Invalid user-id and/or password.", My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        txtPassword.Text = String.Empty
                        txtUsername.Focus()
                        Exit Sub
                    End If
                    With g_UserInfo
                        HashPassword = Encryption.GenerateHashDigest(.Salt, txtPassword.Text)
                        If (String.Compare(HashPassword, .Password, False) = 0) Then
                            ' The new hash reuses the existing salt and replaces the in-memory
                            ' password before the history check, so the check sees the candidate
                            ' hash.
                            .Password = Encryption.GenerateHashDigest(.Salt, txtConfirmPassword.Text)
                            ' The expiry keeps only the date part. With PswdExpires at 90, a
                            ' change made at any time of day expires at midnight 90 days later,
                            ' and the later check `PasswordExpires < Today` still accepts that
                            ' last day.
                            .PasswordExpires = Now.AddDays(objApp.PswdExpires).Date
                            ' A True result lets the change go ahead: the password is stored
                            ' first, then the history is updated with the new hash, passing
                            ' objApp.PasswordHistory. A False result is reported as reuse of a
                            ' previous password, and nothing is written.
                            If objDBManager.GetUsersPasswordHistory(g_UserInfo) Then
                                objDBManager.UpdatePassword(g_UserInfo)
                                objDBManager.UpdateUserPasswordHistory(.UserID, .Password, objApp.PasswordHistory)
                            Else
                                MessageBox.Show(My.Resources.PswdPreviousError, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                txtNewPassword.Text = String.Empty
                                txtConfirmPassword.Text = String.Empty
                                txtNewPassword.Focus()
                                Exit Sub
                            End If
                            ' Both conditions are always evaluated because `And` does not
                            ' short-circuit. The questions dialog opens only when the user is
                            ' flagged and the application needs at least one question.
                            If g_UserInfo.ForceSetChallengeQuestions And objApp.ChallengeQuestions > 0 Then
                                SecurityQuestions.bNewUser = True
                                LoadSecurityQuestions()
                            End If
                            g_bLogOnSuccessful = True
                            ' Closing fires FormClosed, which disposes this form. The lines after
                            ' it only touch the MDI form and g_UserInfo, not this form's controls.
                            Me.Close()
                            AbstractPlusMDI.tsUser.Text = String.Format("{0}({1})", .UserID, .Initials)
                            Log.Write("User: " + .Name + " with UserID: " + .UserID + " has successfully logged into Abstract Plus.", True, False)
                        Else
                            MessageBox.Show(My.Resources.OldPswdWrong, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            txtPassword.Text = String.Empty
                            txtPassword.Focus()
                        End If
                    End With
                    Exit Sub
                Else
                    MessageBox.Show(My.Resources.NewPswdNoMatch, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtNewPassword.Text = String.Empty
                    txtConfirmPassword.Text = String.Empty
                    txtNewPassword.Focus()
                    Exit Sub
                End If
            ElseIf txtUsername.Text.Length = 3 Then
                SecurityQuestions.bNewUser = True
                ' GetUserAccount is used here instead of LogInUser, which the other two branches
                ' use. The password is verified the same way, by salted hash.
                g_UserInfo = objDBManager.GetUserAccount(txtUsername.Text)
                If g_UserInfo Is Nothing Then
                    MessageBox.Show("Invalid user-name or password.", My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtPassword.Text = ""
                    txtUsername.Focus()
                    Exit Sub
                End If
                With g_UserInfo
                    HashPassword = Encryption.GenerateHashDigest(.Salt, txtPassword.Text)
                    If (String.Compare(HashPassword, .Password, False) <> 0) Then
                        MessageBox.Show(My.Resources.PswdWrong, My.Resources.InvalidPassword, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        txtPassword.Text = String.Empty
                        txtPassword.Focus()
                        Exit Sub
                    End If
                    ' InputBox returns an empty string on Cancel, which the IsNullOrEmpty test
                    ' below rejects. The box is placed 30 pixels below this form's lower edge.
                    .UserID = InputBox(My.Resources.LoginUpdateUserIDMsg, My.Resources.LoginUpdateUserIDMsgTitle, "", Me.Left, Me.Top + Me.Height + 30)
                    ' Input is cut to 10 characters before the length test, so a valid ID has 5 to
                    ' 10 characters, is upper-case and has no space. For example, "ab cdefghijkl"
                    ' becomes "AB CDEFGHI" and is rejected for the space.
                    .UserID = Strings.Left(.UserID, 10).ToUpper()
                    If String.IsNullOrEmpty(.UserID) Then
                        MessageBox.Show(My.Resources.MissingUserID, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    ElseIf .UserID.Length < 5 Then
                        MessageBox.Show(My.Resources.UserIDSizeError, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    ElseIf .UserID.IndexOf(" ") >= 0 Then
                        MessageBox.Show(My.Resources.UserIDFormatError, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    ' The new ID is saved before the password-strength check. A weak password then
                    ' leads to a change under the new ID rather than the three-character name.
                    objDBManager.UpdateUserAccount(g_UserInfo)

                    If objApp.EnforceStgPswd Then
                        Dim RegularExpr As New Regex(objApp.RegExpression)
                        If RegularExpr.IsMatch(txtPassword.Text) = False Then
                            MessageBox.Show(My.Resources.PswdFormatError, My.Resources.InvalidPassword, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ' Putting the new ID into the name box and entering change mode makes
                            ' the next OK take the first branch, which looks the user up by that
                            ' ID.
                            txtUsername.Text = .UserID
                            btnChange_Click(sender, e)
                            Exit Sub
                        End If
                    End If

                    If g_UserInfo.ForceSetChallengeQuestions And objApp.ChallengeQuestions > 0 Then
                        SecurityQuestions.bNewUser = True
                        LoadSecurityQuestions()
                    End If
                    g_bLogOnSuccessful = True
                    Me.Close()
                    AbstractPlusMDI.tsUser.Text = String.Format("{0}({1})", .UserID, .Initials)
                    Log.Write("User: " + .Name + " with UserID: " + .UserID + " has successfully logged into Abstract Plus.", True, False)
                End With
            Else
                ' The ordinary login path. A missing record and a record with no name both produce
                ' the same InvalidUserID message.
                g_UserInfo = objDBManager.LogInUser(txtUsername.Text)

                If g_UserInfo Is Nothing Then
                    MessageBox.Show(My.Resources.InvalidUserID, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtPassword.Text = String.Empty
                    txtUsername.Focus()
                    Exit Sub
                End If
                With g_UserInfo
                    If String.IsNullOrEmpty(.Name) Then
                        MessageBox.Show(My.Resources.InvalidUserID, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        txtPassword.Text = String.Empty
                        txtUsername.Text = String.Empty
                        txtUsername.Focus()
                        Exit Sub
                    End If
                    HashPassword = Encryption.GenerateHashDigest(.Salt, txtPassword.Text)
                    ' A typed password equal to the default-password resource gets special
                    ' handling: if its hash matches, the user is sent into change mode instead of
                    ' being logged in.
                    If (String.Compare(txtPassword.Text, My.Resources.DefaultUserPswd, False) = 0) Then
                        If (String.Compare(HashPassword, .Password, False) <> 0) Then
                            MessageBox.Show(My.Resources.PswdWrong, My.Resources.InvalidPassword, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            txtPassword.Text = String.Empty
                            Exit Sub
                        Else
                            MessageBox.Show(My.Resources.UpdatePswd + vbCrLf + objApp.PolicyDesc, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            btnChange_Click(sender, e)
                            ' The flag is set after switching to change mode, so the questions
                            ' dialog opened from a later successful change runs in its new-user
                            ' mode.
                            SecurityQuestions.bNewUser = True
                            Exit Sub
                        End If
                    Else
                        If objApp.EnforceStgPswd Then
                            Dim RegularExpr As New Regex(objApp.RegExpression)
                            ' Because of the IsPwdChangeEvent term, a weak password blocks login
                            ' here only after change mode has been entered. Otherwise the user
                            ' goes on to the expiry and hash checks.
                            If RegularExpr.IsMatch(txtPassword.Text) = False And IsPwdChangeEvent Then
                                MessageBox.Show(My.Resources.PswdFormatError + vbNewLine + vbNewLine + objApp.PolicyDesc, My.Resources.InvalidPassword, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                txtNewPassword.Text = String.Empty
                                txtConfirmPassword.Text = String.Empty
                                txtNewPassword.Focus()
                                Exit Sub
                            End If
                        End If
                            'Check for password expiation
                            If .PasswordExpires < Today Then
                                ' Expiry is checked before the password hash. An expired account
                                ' is always sent into change mode, and the change branch then
                                ' verifies the old password.
                                MessageBox.Show(My.Resources.PswdExpired + vbNewLine + objApp.PolicyDesc, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                btnChange_Click(sender, e)
                                Exit Sub
                            End If
                            If String.IsNullOrEmpty(.UserID) Then
                                MessageBox.Show(My.Resources.InvalidUserID, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Sub
                            Else
                                ' Only here does a correct hash lead to login. Unlike the other
                                ' branches, this path sets bUpdate on the questions dialog rather
                                ' than bNewUser, and it writes no login entry to the log.
                                If String.Compare(HashPassword, .Password, False) = 0 Then
                                    If g_UserInfo.ForceSetChallengeQuestions And objApp.ChallengeQuestions > 0 Then
                                        SecurityQuestions.bUpdate = True
                                        LoadSecurityQuestions()
                                    End If
                                    g_bLogOnSuccessful = True
                                    userPreference = objDBManager.GetUserPreference(g_UserInfo.UserID)
                                    ' The filter is a DataTable expression in which single quotes
                                    ' are doubled. An ID such as O'NEIL becomes 'O''NEIL' and
                                    ' cannot end the string literal early. A row with PreferenceID
                                    ' 1 for this user turns g_bShowFieldMsg on.
                                    If userPreference.Select("UserID='" + g_UserInfo.UserID.Replace("'", "''") + "' AND PreferenceID=1").Length > 0 Then
                                        g_bShowFieldMsg = True
                                    Else
                                        g_bShowFieldMsg = False
                                    End If
                                    Me.Close()
                                    AbstractPlusMDI.tsUser.Text = String.Format("{0}({1})", .UserID, .Initials)
                                Else
                                    MessageBox.Show(My.Resources.PswdWrong, My.Resources.InvalidPassword, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    txtPassword.Text = String.Empty
                                    Exit Sub
                                End If
                            End If
                    End If
                End With
            End If
        Catch ex As Exception
            ' Records which handler failed and passes the exception to the caller; the form stays
            ' open.
            Log.Write("Problem found in LoginForm.btnOK_Click", True, False)
            Throw ex
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closing without a successful login leaves g_bLogOnSuccessful False, as Load set it.
        Me.Close()
    End Sub
    Private Sub LoginForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' The form is disposed on every close, so each login session needs a new instance.
            ' Errors here are shown and logged but not rethrown.
            Me.Dispose()
            AbstractPlusMDI.Focus()
        Catch ex As Exception
            MessageBox.Show("Problem Found", "Form Close", MessageBoxButtons.OK)
            Log.Write("Error in LoginForm.LoginForm_FormClosed " + ex.Message, True, False)
        End Try
    End Sub

    Private Sub LoginForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ExitApp As Boolean = False
        Dim UpgradeData As Boolean = False

        Try
            ' Loads the field capitalization settings into shared state before anything else, so
            ' they are in place even when Load exits early for a conversion.
            fieldCapitalizationInfo = objDatamanager.GetFieldCapitalization()
            ' The name is compared after trimming and lower-casing. Any other value is shown as a
            ' customized edition, and the name is fetched a second time for the label.
            If objDatamanager.GetCancerRegistryName(dbConnection.Custom).Trim().ToLower = "standard edition" Then
                lblCancerRegistryName.Text = "Standard Edition"
            Else
                lblCancerRegistryName.Text = "Customized for " + objDatamanager.GetCancerRegistryName(dbConnection.Custom)
            End If
            lblVersion.Text = "Version: " & Application.ProductVersion
            Log.Write("Checking for Abstracts data version conversation", False, False)
            ' The called function sets ExitApp by reference when a record version can't be
            ' handled. Its return value says whether a conversion should run.
            UpgradeData = IsDataUpgradeRequired(ExitApp)
            '*** Check if Conversation is required...

            If ExitApp = True Then
                ' The close is queued, as after starting the converter (AutoConversion), and
                ' LoadLogin then ends the program; Exit Sub keeps the rest of Load from running.
                BeginInvoke(New MethodInvoker(AddressOf Close))
                Exit Sub
            ElseIf UpgradeData = True And ExitApp = False Then
                g_ConfirmExit = False
                g_ConfirmBackup = False
                If AutoConversion() Then Exit Sub
            End If

            txtUsername.Text = String.Empty
            txtPassword.Text = String.Empty
            txtNewPassword.Text = String.Empty
            txtConfirmPassword.Text = String.Empty
            g_bLogOnSuccessful = False

            ' With no accounts in the database, the login is hidden while the user editor runs
            ' modally in the taskbar. It is then shown again, owned by the MDI form, so the new
            ' account can sign in.
            If objDBManager.GetUserCount() = 0 Then
                Me.Hide()
                With EditUsers
                    .ShowInTaskbar = True
                    .ShowDialog()
                    .ShowInTaskbar = False
                    .Close()
                End With
                Me.Show(AbstractPlusMDI)

            End If
            ' Both buttons stay off until the name box loses focus with more than three
            ' characters.
            btnChange.Enabled = False
            btnForgot.Enabled = False

        Catch ex As Exception
            Log.Write("Error in LoginForm_Load " + ex.Message, True, False)
            MessageBox.Show("Problem found in LoginForm_Load", ex.Message)
            ' The close is queued for the same reason as in AutoConversion: closing directly
            ' inside Load would dispose a form that its ShowDialog is still loading.
            BeginInvoke(New MethodInvoker(AddressOf Close))
        End Try
    End Sub
    Private Function IsDataUpgradeRequired(ByRef ExitApp As Boolean) As Boolean
        Dim R_Convert As Boolean
        Dim NAACCRVersion As DataTable
        Dim sRecordVersion As StringBuilder = New StringBuilder
        Dim ClinicalRec As Integer
        Dim upgradeConv As Boolean = False

        ' Stored versions equal to this value are accepted without conversion.
        Dim VersionToUpgrade As String = "210"
        Try
            ClinicalRec = objDatamanager.GetNAACCRVerstionToUpgrade
            NAACCRVersion = objDBManager.GetNAACCRRECVersionInfo
            ' Scans the first column of each version row. The first row equal to "180" marks a
            ' conversion and ends the scan, so rows after it are not examined. Any other row that
            ' differs from VersionToUpgrade stops the app. For example, rows "210","180" give
            ' True, rows "210","210" give False, and a row "200" met first sets ExitApp.
            If NAACCRVersion.Rows.Count >= 1 Then
                For Each DRow As DataRow In NAACCRVersion.Rows
                    If DRow(0) = "180" Then
                        upgradeConv = True
                        Exit For
                    ElseIf Not DRow(0) = VersionToUpgrade Then
                        MessageBox.Show("Some Abstracts found with NAACCR Version " & _
                                        DRow(0) & " which is older than Version " & VersionToUpgrade & vbCrLf & "Application cannot continue " & vbCrLf & _
                                        sRecordVersion.ToString, "Abstract Record Version Checking", MessageBoxButtons.OK)
                        g_ConfirmExit = False
                        g_ConfirmBackup = False
                        ExitApp = True
                        R_Convert = False
                        Return R_Convert
                    End If

                Next
                R_Convert = upgradeConv

                Return R_Convert
            Else
                ' An empty version table is logged and means no conversion and no exit.
                Log.Write("AbstractPlus\LoginForm.LoginForm", "There is no data to upgrade", True)
                R_Convert = False
            End If

        Catch ex As Exception
            Log.Write("AbstractPlus\LoginForm.LoginForm", ex.Message, True)
            Throw ex
        End Try
        Return R_Convert
    End Function
    Public Function AutoConversion() As Boolean
        Dim objProcessStartInfo As New ProcessStartInfo
        Try
            Log.Write("AbstractPlus\LoginForm.LoginForm", "Starting AbstractPlus.Conversion.exe", False)
            ' The converter's path is built from the process's current working directory.
            objProcessStartInfo.FileName = IO.Path.Combine(Environment.CurrentDirectory, "AbstractPlus.Conversion.exe")
            objProcessStartInfo.WindowStyle = ProcessWindowStyle.Normal
            ' This waits until the converter's message loop is idle before the login closes. The
            ' close is queued: closing (and disposing) the form inside its own Load leaves the
            ' ShowDialog that loads it on a disposed form. LoadLogin then ends the program, as
            ' after a cancelled login.
            Process.Start(objProcessStartInfo).WaitForInputIdle()
            BeginInvoke(New MethodInvoker(AddressOf Close))
            Return True
        Catch ex As Exception
            ' On failure the error is shown. The function then returns without a value, which is
            ' False for a Boolean, and the login continues.
            Log.Write("Problem occurred in Auto-upgrade ", ex.Message, True)
            MessageBox.Show(ex.Message, "Applying Auto-upgrade", MessageBoxButtons.OK)
        End Try
    End Function

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' The window title, set by btnForgot_Click or btnChange_Click, selects the help topic.
        ' Every other title uses the last topic.
        If Me.Text = My.Resources.LoginForgotUserPswdTitle Then
            Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "141")
        ElseIf Me.Text = My.Resources.LoginChgUserPswdTitle Then
            Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "47")
        Else
            Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "143")
        End If

    End Sub

    Private Sub btnChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChange.Click
        Try
            IsPwdChangeEvent = True
            lblNewPassword.Visible = True
            txtNewPassword.Visible = True
            txtNewPassword.Visible = True
            lblConfirmPassword.Visible = True
            txtConfirmPassword.Visible = True
            lblPassword.Text = My.Resources.LoginOldPswdLabel
            ' Focus goes to the new-password box when an old password has already been typed, for
            ' example after OK forwarded here, and otherwise to the password box, now labelled as
            ' the old one.
            If txtPassword.Text.Length > 0 Then
                txtNewPassword.Focus()
            Else
                txtPassword.Focus()
            End If
            ' Both buttons are turned off so change mode can't be entered twice or mixed with the
            ' forgot flow. They come back only when the name box loses focus again.
            btnChange.Enabled = False
            btnForgot.Enabled = False
            Me.Text = My.Resources.LoginChgUserPswdTitle
        Catch ex As Exception
            Log.Write("Problem occurred in btnChange_Click ", ex.Message, True)
        End Try
    End Sub

    Private Sub txtUsername_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUsername.LostFocus
        ' More than three characters is required, so three-character names, which OK handles as ID
        ' replacement, never reach change or forgot.
        If txtUsername.Text.Length > 3 Then
            btnChange.Enabled = True
            btnForgot.Enabled = True
        Else
            btnChange.Enabled = False
            btnForgot.Enabled = False
        End If
    End Sub

    Private Sub btnForgot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnForgot.Click
        ' The title is set before validation, so Help shows the forgot topic even if the lookup
        ' below fails.
        Me.Text = My.Resources.LoginForgotUserPswdTitle
        If txtUsername.Text.Length = 0 Then
            MessageBox.Show(My.Resources.MissingUserName, My.Resources.LoginMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        g_UserInfo = objDBManager.LogInUser(txtUsername.Text)
        If g_UserInfo Is Nothing Then
            MessageBox.Show("User does not exists", "Retrive Password", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' The record found by name is left in g_UserInfo, which is shared state, before the
        ' questions dialog opens.
        LoadSecurityQuestions()
        btnChange.Enabled = False
        btnForgot.Enabled = False
    End Sub

    Private Sub LoadSecurityQuestions()
        ' The login is hidden while the questions dialog runs modally under the MDI form, then
        ' shown again. Callers in the OK handler close it right after this returns.
        Me.Hide()
        With SecurityQuestions
            .ShowDialog(AbstractPlusMDI)
            .Close()
        End With
        Me.Show()
    End Sub
    Private Sub LoginForm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged

    End Sub

End Class
