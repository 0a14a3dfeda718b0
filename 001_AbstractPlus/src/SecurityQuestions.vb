Imports System.Text.RegularExpressions
Imports AbstractPlus.Entities
Imports AbstractPlus.Logger.Log
Imports AbstractPlus.Utility

''' <summary>
''' Runs challenge questions in three modes set by the caller through bNewUser and bUpdate: a new
''' user picks and answers questions, an existing user edits them, or a user resetting a password
''' answers a random subset of the questions they saved. Load builds the rows at run time in
''' pnlQuestions, naming them "cbo", "txt" or "lbl" plus a number. The button handlers and
''' ListValueChanged find the paired controls by those names. Answers are upper-cased and hashed
''' with the user's salt before they are stored or compared. Load disables the MDI menu and toolbar,
''' FormClosing enables them again, and bCancelClose lets Cancel veto the close.
''' </summary>
Public Class SecurityQuestions
    ''' <summary>
    ''' Chooses new-user mode in Load. FormClosing and a successful submit reset it to False.
    ''' </summary>
    Public Property bNewUser() As Boolean
    ''' <summary>
    ''' Chooses update mode in Load when bNewUser is False. With both flags False the form runs in
    ''' reset mode.
    ''' </summary>
    Public Property bUpdate() As Boolean

    ''' <summary>
    ''' While True, FormClosing cancels every close. btnCancel sets it when a new user chooses to
    ''' stay, and btnSubmit_Click clears it.
    ''' </summary>
    Private bCancelClose As Boolean

    ''' <summary>
    ''' Used in reset mode. It walks the panel in order: a "lbl&lt;ID&gt;" label sets iQuestion, and
    ''' the "txt&lt;ID&gt;" box with the same ID supplies the answer. That answer is hashed and
    ''' compared with the stored row whose ChallengeID matches, and the walk stops at the first
    ''' wrong answer.
    ''' </summary>
    Private Sub btnValidate_Click(sender As Object, e As EventArgs) Handles btnValidate.Click
        Dim iQuestion As Integer
        Dim ctl As Control = Nothing
        Dim strAnswer As String = String.Empty
        Dim txtctl As TextBox = Nothing
        ' The user's stored question rows are read once per click and searched for each label.
        Dim dtQuestions As DataTable = objDatamanager.GetUsersChallengeQuestions(g_UserInfo.UserID)
        Dim rowQuestion As DataRow
        Dim bSucess As Boolean = False

        ' iQuestion carries over from one control to the next. A label sets it, and the reset
        ' after a correct answer makes the following text box iteration skip the comparison.
        For Each ctl In pnlQuestions.Controls
            If Not String.IsNullOrEmpty(ctl.Name) Then
                ' The digits after "lbl" are the ChallengeID that Load put into the name, not a
                ' row position.
                If ctl.Name.Substring(0, 3) = "lbl" Then
                    iQuestion = CInt(ctl.Name.Substring(3))
                End If

                If iQuestion > 0 Then
                    ' Find searches child controls as well, and the first match is taken.
                    If pnlQuestions.Controls.Find("txt" & iQuestion.ToString, True).Length > 0 Then
                        txtctl = CType(pnlQuestions.Controls.Find("txt" & iQuestion.ToString, True)(0), TextBox)
                    End If
                    strAnswer = txtctl.Text
                End If
            End If
            If iQuestion > 0 Then
                For Each rowQuestion In dtQuestions.Rows
                    If rowQuestion("ChallengeID") = iQuestion Then
                        ' Upper-casing before hashing matches how btnSubmit_Click stores answers,
                        ' so an answer matches whatever its letter case. The comparison that
                        ' follows is case-sensitive on the hash strings and ignores only trailing
                        ' spaces.
                        strAnswer = Encryption.GenerateHashDigest(g_UserInfo.Salt, strAnswer.ToUpper)
                        If String.Compare(strAnswer.TrimEnd, rowQuestion("Answer").trimend, False) = 0 Then
                            bSucess = True
                        Else
                            ErrorProvider.SetError(txtctl, My.Resources.SecurityQuesAnswerWrong)
                            bSucess = False
                        End If
                        Exit For
                    End If
                Next
                ' On a wrong answer the loop ends and iQuestion keeps that question's ID, so the
                ' failure branch below can clear and focus the right box.
                If Not bSucess Then Exit For
            End If
            ' Clearing both values lets the next label start fresh and makes the text box of the
            ' question just passed skip the check.
            If bSucess Then
                iQuestion = 0
                strAnswer = String.Empty
            End If
        Next

        ' A Static local keeps its count across clicks for this form instance. The third failed
        ' click shows the lock-out message and closes the form. With no question rows on the panel
        ' bSucess stays False, so the click counts as a failure.
        Static z As Integer
        If Not bSucess Then z += 1
        If z = 3 Then
            MessageBox.Show(My.Resources.SecurityQuesAnswersFailed3X, My.Resources.SecurityQuesAnswersFailed3XTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Close()
        End If

        ' After every shown answer matches, the question panel is swapped for the password group.
        ' Reset becomes the Enter key target, and the instruction label shows the password policy
        ' text.
        If bSucess Then
            lblInstruction.Text = String.Empty
            pnlQuestions.Visible = False
            pnlQuestions.SendToBack()
            grpPassword.Visible = True
            grpPassword.BringToFront()
            btnReset.Visible = True
            AcceptButton = btnReset
            btnValidate.Visible = False
            btnSubmit.Visible = False
            txtNewPassword.Visible = True
            txtNewPassword.Focus()
            txtNewPassword.BringToFront()
            lblNewPassword.Visible = True
            lblNewPassword.BringToFront()
            lblConfirmPassword.Visible = True
            lblConfirmPassword.BringToFront()
            txtConfirmPassword.Visible = True
            txtConfirmPassword.BringToFront()
            lblInstruction.Text = objApp.PolicyDesc
        Else
            MessageBox.Show(My.Resources.SecurityQuesAnswersFailed, My.Resources.SecurityQuesAnswersFailedTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' iQuestion still holds the ID of the question that failed, so only that box is
            ' emptied and focused.
            If pnlQuestions.Controls.Find("txt" & iQuestion.ToString, True).Length > 0 Then
                txtctl = CType(pnlQuestions.Controls.Find("txt" & iQuestion.ToString, True)(0), TextBox)
                txtctl.Focus()
                txtctl.Text = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' A new user is warned first. Answering No closes this form and the login form and marks
    ''' log-on as failed, while any other answer sets bCancelClose so the form stays open. In update
    ''' mode both forms close. In reset mode the login form is shown again, owned by the MDI window.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        If bNewUser Then
            If MessageBox.Show(My.Resources.SecurityQuesWarning, My.Resources.SecurityQuesWarningTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                Close()
                LoginForm.Close()
                bCancelClose = False
                g_bLogOnSuccessful = False
            Else
                bCancelClose = True
            End If
        Else
            If bUpdate Then
                Close()
                LoginForm.Close()
            Else
                Close()
                LoginForm.Show(AbstractPlusMDI)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The checks run in order: user ID present, confirmation not empty, new and confirmation
    ''' equal, then the optional pattern. Any failure returns before anything is saved.
    ''' </summary>
    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        If txtUserID.Text = String.Empty Then
            MessageBox.Show(My.Resources.MissingPswdResetUserID, My.Resources.MissingPswdResetUserIDTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        If txtConfirmPassword.Text.Length = 0 Then
            MessageBox.Show(My.Resources.MissingPassword, My.Resources.MissingPasswordTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        ' The comparison is ordinal and case-sensitive. On a mismatch both boxes are emptied so
        ' the user must type both again.
        If String.Compare(txtNewPassword.Text, txtConfirmPassword.Text) <> 0 Then
            MessageBox.Show(My.Resources.NewPswdNoMatch, My.Resources.PasswordChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtNewPassword.Text = String.Empty
            txtConfirmPassword.Text = String.Empty
            txtNewPassword.Focus()
            Exit Sub
        End If

        ' The pattern comes from application settings. IsMatch succeeds on a match anywhere in the
        ' text unless the pattern itself is anchored.
        If objApp.EnforceStgPswd Then
            Dim RegEX = New Regex(objApp.RegExpression)
            If Not RegEX.IsMatch(txtConfirmPassword.Text) Then
                MessageBox.Show(My.Resources.PswdFormatError, My.Resources.PasswordChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtNewPassword.Text = String.Empty
                txtConfirmPassword.Text = String.Empty
                txtNewPassword.Focus()
                Exit Sub
            End If
        End If
        'let's save the password
        g_UserInfo = objDBManager.LogInUser(g_UserInfo.UserID)

        ' The user record is reloaded just before this, so the expiry and hash are set on current
        ' stored data, with the existing Salt reused.
        With g_UserInfo
            ' Example: PswdExpires of 90 gives today plus 90 days, and .Date drops the time of
            ' day.
            .PasswordExpires = Now.AddDays(objApp.PswdExpires).Date
            ' The new password is hashed as typed, without the upper-casing used for answers, so
            ' passwords stay case-sensitive.
            .Password = Encryption.GenerateHashDigest(.Salt, txtConfirmPassword.Text)

            'password history
            If objDBManager.GetUsersPasswordHistory(g_UserInfo) Then
                'save current password
                objDBManager.UpdatePassword(g_UserInfo)
                objDBManager.UpdateUserPasswordHistory(.UserID, .Password, objApp.PasswordHistory)
            Else
                ' Reached when GetUsersPasswordHistory returns False. Nothing is saved and both
                ' boxes are cleared for another try.
                MessageBox.Show(My.Resources.PswdPreviousError, My.Resources.PasswordChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtNewPassword.Text = String.Empty
                txtConfirmPassword.Text = String.Empty
                txtNewPassword.Focus()
                Exit Sub
            End If
        End With
        ' The log-on flag is set before Close. The MDI status text then shows the user as ID
        ' followed by initials in brackets, for example "abc(AB)".
        g_bLogOnSuccessful = True 'door is open
        Close()
        AbstractPlusMDI.tsUser.Text = String.Format("{0}({1})", g_UserInfo.UserID, g_UserInfo.Initials)
    End Sub

    ''' <summary>
    ''' The form disposes itself once closed, so every use needs a new instance and the Static
    ''' attempt counter starts again.
    ''' </summary>
    Private Sub SecurityQuestions_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
        AbstractPlusMDI.Focus()
    End Sub

    ''' <summary>
    ''' When the close is allowed, both mode flags go back to False and the MDI menu and toolbar
    ''' that Load disabled are enabled again.
    ''' </summary>
    Private Sub SecurityQuestions_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If bCancelClose Then
            e.Cancel = True
        Else
            bNewUser = False
            bUpdate = False
            EnableMDIToolbar()
            EnableMDIMenu()
        End If
    End Sub

    ''' <summary>
    ''' iQuestions is how many questions a user must set, and iChallengeQuestions is how many are
    ''' asked on a reset. Rows start at iTop 5 and each control moves iTop down 28.
    ''' </summary>
    Private Sub SecurityQuestions_Load(sender As Object, e As EventArgs) Handles Me.Load
        DisableMDIMenu()
        DisableMDIToolbar()

        Dim iQuestions As Short
        Dim iChallengeQuestions As Integer
        Dim iRow As Integer
        Dim cb As New ComboBox
        Dim sl As ListItem
        Dim dr As DataRow
        Dim tb As New TextBox
        Dim iTop As Integer = 5
        Dim iIndex As Integer
        Dim dtChallengeQuestions As DataTable
        Try
            iQuestions = objApp.TotalChallengeQuestions
            iChallengeQuestions = objApp.ChallengeQuestions
            dtChallengeQuestions = objDatamanager.GetChallengeQuestions
            txtUserID.Text = g_UserInfo.UserID
            ' With no questions configured, a new user is logged on at once. Update and reset
            ' modes show an error and close, and reset also reopens the login form.
            If iQuestions = 0 And bNewUser Then
                g_bLogOnSuccessful = True
                Close()
                Exit Sub
            ElseIf iQuestions = 0 And bUpdate Then
                MessageBox.Show(My.Resources.NoSecurityQues, My.Resources.NoSecurityQuesTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Close()
            ElseIf iQuestions = 0 Then
                MessageBox.Show(My.Resources.NoSecurityQuesDefined, My.Resources.PasswordChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Close()
                LoginForm.Show(AbstractPlusMDI)
            Else
                ' New-user mode builds one row per required question. Example with 3: the combo
                ' and text box tops are 5 and 33 for row 1, 61 and 89 for row 2, and 117 and 145
                ' for row 3.
                If bNewUser Then
                    Me.Text = My.Resources.SecurityQuesLabel
                    btnReset.Visible = False
                    grpPassword.Visible = False
                    btnValidate.Visible = False
                    btnSubmit.Visible = True
                    btnCancel.Visible = False
                    AcceptButton = btnSubmit
                    If iQuestions > 0 Then
                        lblInstruction.Text = My.Resources.SecurityQuesInstructions1 & CStr(iQuestions) & My.Resources.SecurityQuesInstructions2 & CStr(iChallengeQuestions) & My.Resources.SecurityQuesInstructions3
                    End If
                    For iRow = 1 To iQuestions
                        cb = New ComboBox
                        With cb
                            .DropDownStyle = ComboBoxStyle.DropDownList
                            .Name = "cbo" & iRow.ToString
                            .Sorted = True
                            .Width = pnlQuestions.Width - 25
                            .Top = iTop
                            .Left = 5
                            ' The placeholder item has Value 0. btnSubmit_Click and
                            ' AnswersComplete treat "0" as no question chosen.
                            sl = New ListItem
                            sl.Value = 0
                            sl.Text = My.Resources.SecurityQuesListItem
                            .Items.Add(sl)
                            For Each dr In dtChallengeQuestions.Rows
                                sl = New ListItem
                                sl.Value = CStr(dr("ID"))
                                sl.Text = CStr(dr("Question"))
                                .Items.Add(sl)
                            Next
                            ' The index is set before AddHandler, so ListValueChanged does not run
                            ' while the row is built.
                            .SelectedIndex = 0
                            .AccessibleRole = AccessibleRole.ComboBox
                            AddHandler cb.SelectedValueChanged, AddressOf ListValueChanged
                            iTop += 28
                            .TabIndex = iRow
                            cb.TabStop = True
                        End With
                        pnlQuestions.Controls.Add(cb)

                        tb = New TextBox
                        With tb
                            .Name = "txt" & iRow.ToString
                            .Top = iTop
                            .Left = 5
                            .MaxLength = 30
                            ' Upper-case entry matches the upper-casing applied before hashing.
                            .CharacterCasing = CharacterCasing.Upper
                            iTop += 28
                            .TabIndex = iRow + 1
                            tb.TabStop = True
                        End With
                        pnlQuestions.Controls.Add(tb)
                    Next
                ElseIf bUpdate Then
                    Me.Text = My.Resources.SecurityQuesUpdateLabel
                    btnReset.Visible = False
                    grpPassword.Visible = False
                    btnValidate.Visible = False
                    btnSubmit.Visible = True
                    AcceptButton = btnSubmit
                    lblInstruction.Text = My.Resources.SecurityQuesInstructionsLabel
                    Dim dtUsersChallengeQuestions As DataTable = objDatamanager.GetUsersChallengeQuestions(g_UserInfo.UserID)
                    If dtUsersChallengeQuestions.Rows.Count < iQuestions Then
                        If iQuestions > 0 Then
                            lblInstruction.Text = My.Resources.SecurityQuesInstructions1 & CStr(iQuestions) & My.Resources.SecurityQuesInstructions2 & CStr(iChallengeQuestions) & My.Resources.SecurityQuesInstructions3
                        End If
                        For iRow = 1 To iQuestions
                            cb = New ComboBox
                            With cb
                                .DropDownStyle = ComboBoxStyle.DropDownList
                                .Name = "cbo" & iRow.ToString
                                .Sorted = True
                                .Width = pnlQuestions.Width - 25
                                .Top = iTop
                                .Left = 5
                                sl = New ListItem
                                sl.Value = 0
                                sl.Text = My.Resources.SecurityQuesListItem
                                .Items.Add(sl)
                                For Each dr In dtChallengeQuestions.Rows
                                    sl = New ListItem
                                    sl.Value = CStr(dr("ID"))
                                    sl.Text = CStr(dr("Question"))
                                    .Items.Add(sl)
                                Next
                                .AccessibleRole = AccessibleRole.ComboBox
                                AddHandler cb.SelectedValueChanged, AddressOf ListValueChanged
                                iTop += 28
                                .TabIndex = iRow
                                cb.TabStop = True
                            End With
                            pnlQuestions.Controls.Add(cb)
                            ' Rows beyond the saved count are left on the placeholder.
                            If iRow <= dtUsersChallengeQuestions.Rows.Count Then
                                'process users questions
                                dr = dtUsersChallengeQuestions.Rows.Item(iRow - 1)
                                For iIndex = 0 To cb.Items.Count - 1
                                    If cb.Items(iIndex).value = dr("ChallengeID") Then
                                        ' This selection runs after the handler is attached,
                                        ' before the row's text box exists, so ListValueChanged
                                        ' works on a detached box.
                                        cb.SelectedIndex = iIndex
                                        Exit For
                                    End If
                                Next
                            Else
                                cb.SelectedIndex = 0
                            End If
                            tb = New TextBox
                            With tb
                                .Name = "txt" & iRow.ToString
                                .Top = iTop
                                .Left = 5
                                .MaxLength = 30
                                .CharacterCasing = CharacterCasing.Normal
                                If iRow <= dtUsersChallengeQuestions.Rows.Count Then
                                    'process users questions
                                    dr = dtUsersChallengeQuestions.Rows.Item(iRow - 1)
                                    ' The box holds the stored hash behind the mask.
                                    ' btnSubmit_Click saves it unchanged unless the user edits it,
                                    ' so it is not hashed twice.
                                    .PasswordChar = "*"
                                    .Text = dr("Answer")
                                End If
                                iTop += 28
                                .TabIndex = iRow + 1
                                tb.TabStop = True
                            End With
                            pnlQuestions.Controls.Add(tb)
                        Next
                    Else
                        'user has all the challengequestions filled in; Current Challenge Questions MUST be set!
                        lblWarning.Visible = False
                        ' In this branch the saved rows number at least iQuestions, so
                        ' Rows.Item(iRow - 1) stays in range.
                        For iRow = 1 To iQuestions
                            dr = dtUsersChallengeQuestions.Rows.Item(iRow - 1)
                            cb = New ComboBox
                            With cb
                                .DropDownStyle = ComboBoxStyle.DropDownList
                                .Name = "cbo" & iRow.ToString
                                .Sorted = True
                                .Width = pnlQuestions.Width - 25
                                .Top = iTop
                                .Left = 5
                                ' No placeholder is added here, so every combo always selects a
                                ' real question.
                                For Each r As DataRow In dtChallengeQuestions.Rows
                                    sl = New ListItem
                                    sl.Value = CStr(r("ID"))
                                    sl.Text = CStr(r("Question"))
                                    .Items.Add(sl)
                                Next
                                .AccessibleRole = AccessibleRole.ComboBox
                                AddHandler cb.SelectedValueChanged, AddressOf ListValueChanged
                                iTop += 28
                                .TabIndex = iRow
                                cb.TabStop = True
                            End With
                            pnlQuestions.Controls.Add(cb)
                            '
                            'process users questions
                            For iIndex = 0 To cb.Items.Count - 1
                                If cb.Items(iIndex).value = dr("ChallengeID") Then
                                    cb.SelectedIndex = iIndex
                                    Exit For
                                End If
                            Next
                            tb = New TextBox
                            With tb
                                .Name = "txt" & iRow.ToString
                                .Top = iTop
                                .Left = 5
                                .MaxLength = 30
                                .PasswordChar = "*"
                                .CharacterCasing = CharacterCasing.Normal
                                .Text = dr("Answer")
                                iTop += 28
                                .TabIndex = iRow + 1
                                tb.TabStop = True
                            End With
                            pnlQuestions.Controls.Add(tb)
                        Next
                    End If
                Else
                    ' Reset mode needs at least one saved question and no fewer than the number to
                    ' be asked, or it closes with an error.
                    Me.Text = My.Resources.SecurityQuesResetLabel
                    Dim dtUserChallengeQuestions As DataTable = objDatamanager.GetUsersChallengeQuestions(g_UserInfo.UserID)
                    Dim iUserTotal As Integer = dtUserChallengeQuestions.Rows.Count
                    If dtUserChallengeQuestions.Rows.Count < 1 OrElse iUserTotal < iChallengeQuestions Then
                        MessageBox.Show(My.Resources.NoSecurityQuesDefined, My.Resources.PasswordChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Close()
                        Exit Sub
                    End If

                    lblInstruction.Text = My.Resources.PasswordResetInstructions
                    ' Asks for iChallengeQuestions row indexes from 0 to iUserTotal - 1, with
                    ' Unique left True. Example: 5 saved and 2 asked gives two indexes out of 0 to
                    ' 4.
                    Dim iRandomList = RandomNumbers(iUserTotal - 1, 0, iChallengeQuestions)
                    Dim lblQuestion As Label
                    Dim iRandom As Integer

                    lblWarning.Visible = False
                    For iRow = 0 To iChallengeQuestions - 1
                        iRandom = iRandomList(iRow)
                        dr = dtUserChallengeQuestions.Rows(iRandom)
                        lblQuestion = New Label
                        With lblQuestion
                            ' Labels and boxes are named by ChallengeID rather than row position,
                            ' so btnValidate_Click can match each answer to its stored row.
                            .Name = "lbl" & dr("challengeid")
                            .Width = pnlQuestions.Width - 25
                            .Top = iTop
                            iTop += 28
                            ' The question text is looked up in the full question list by ID,
                            ' since the user's rows hold only the ID and the answer.
                            For Each r As DataRow In dtChallengeQuestions.Rows
                                If r("ID") = dr("ChallengeID") Then
                                    .Text = r("Question")
                                    Exit For
                                End If
                            Next
                        End With
                        pnlQuestions.Controls.Add(lblQuestion)
                        tb = New TextBox
                        With tb
                            .Name = "txt" & dr("challengeid")
                            .CharacterCasing = CharacterCasing.Normal
                            .Top = iTop
                            .MaxLength = 30
                            iTop += 28
                            .PasswordChar = "*"
                            .TabIndex = iRow
                            tb.TabStop = True
                        End With
                        pnlQuestions.Controls.Add(tb)
                    Next
                    ' Only Validate is shown and set as the Enter target. The password group stays
                    ' hidden until btnValidate_Click succeeds.
                    btnReset.Visible = False
                    grpPassword.Visible = False
                    btnSubmit.Visible = False
                    btnValidate.Visible = True
                    AcceptButton = btnValidate
                    btnValidate.Focus()
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Used in new-user and update modes. In update mode completeness is checked first and then all
    ''' stored answers are removed, so the loop rewrites the whole set. The database count
    ''' afterwards decides whether the form may close.
    ''' </summary>
    Private Sub btnSubmit_Click(sender As Object, e As EventArgs) Handles btnSubmit.Click
        Dim txt As TextBox = Nothing
        Dim ctl As Control = Nothing
        Dim cmb As ComboBox = Nothing
        Dim strAnswer As String
        Dim strQuestion As String
        Dim bFound As Boolean
        Dim iCount As Integer

        Try
            If bUpdate Then
                If Not AnswersComplete() Then
                    MessageBox.Show(String.Format("{0} {1}", objApp.TotalChallengeQuestions, My.Resources.ReqNumQues), My.Resources.SecurityQuesTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                objDatamanager.RemoveAllUsersChallengeAnswers(g_UserInfo.UserID)
            End If

            ' Each combo is paired with the text box that has the same numeric suffix.
            For Each ctl In pnlQuestions.Controls
                If ctl.GetType.Name = "ComboBox" Then
                    If pnlQuestions.Controls.Find("txt" & ctl.Name.Substring(3), True).Length > 0 Then
                        txt = CType(pnlQuestions.Controls.Find("txt" & ctl.Name.Substring(3), True)(0), TextBox)
                    End If
                    cmb = CType(ctl, ComboBox)
                    If txt IsNot Nothing Then
                        strQuestion = cmb.Items(cmb.SelectedIndex).value
                        strAnswer = txt.Text
                        If strAnswer.Trim <> String.Empty Then
                            ' Only answers typed by the user are hashed. An untouched masked box
                            ' already holds a stored hash and is saved as it is.
                            If CStr(txt.PasswordChar()) <> "*" OrElse txt.Modified Then
                                'create challenge answer hash
                                strAnswer = Encryption.GenerateHashDigest(g_UserInfo.Salt, strAnswer.ToUpper)
                            End If
                            ' A non-blank answer under the "0" placeholder stops the loop. Answers
                            ' saved earlier in the loop stay saved.
                            If strAnswer.Trim <> String.Empty And strQuestion.Trim <> "0" Then
                                objDatamanager.SaveChallengeAnswers(g_UserInfo.UserID, CInt(strQuestion), strAnswer)
                            Else
                                'only partal questions filled in
                                bFound = True
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next

            If bFound Then
                MessageBox.Show(String.Format("{0} {1}", objApp.TotalChallengeQuestions, My.Resources.ReqNumQues), My.Resources.SecurityQuesTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' The stored count is re-read because blank answers are skipped without error. Fewer
            ' rows than TotalChallengeQuestions keep the form open.
            iCount = objDatamanager.GetUsersChallengeQuestions(g_UserInfo.UserID).Rows.Count
            Dim msg As String = "Checking for Security questions:" & Environment.NewLine & "Total Challenge Questions: " & CStr(objApp.TotalChallengeQuestions) & Environment.NewLine & "Users Challenge Questions: " & CStr(iCount)
            Logger.Log.Write("AbstractPlus\SecurityQuestions.btnSubmit_Click", msg, True)
            If objApp.TotalChallengeQuestions > iCount Then
                Dim sError As String
                sError = String.Format("{0} {1}", objApp.TotalChallengeQuestions, My.Resources.MissingReqNumQues)
                Logger.Log.Write("AbstractPlus\SecurityQuestions.btnSubmit_Click", sError, True)
                MessageBox.Show(sError, My.Resources.SecurityQuesTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' The user is no longer forced to set questions. Clearing bCancelClose and the mode
            ' flags lets FormClosing allow the close.
            g_UserInfo.ForceSetChallengeQuestions = False
            objDBManager.UpdateUser(g_UserInfo)
            bCancelClose = False 'loose locks
            bNewUser = False
            bUpdate = False
            Close()
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\SecurityQuestions.btnSubmit_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Counts combos whose paired box has non-blank text and fails at once if any such combo is
    ''' still on "0". Example: 3 required and only 2 answered gives False.
    ''' </summary>
    Private Function AnswersComplete() As Boolean
        Dim iValid As Integer
        For Each ctl As Control In pnlQuestions.Controls
            If ctl.GetType.Name = "ComboBox" Then
                Dim found() As Control = pnlQuestions.Controls.Find("txt" & ctl.Name.Substring(3), True)
                If found.Length > 0 AndAlso found(0).Text.Trim <> String.Empty Then
                    Dim cmb As ComboBox = CType(ctl, ComboBox)
                    If CStr(cmb.Items(cmb.SelectedIndex).value).Trim = "0" Then Return False
                    iValid += 1
                End If
            End If
        Next
        Return iValid >= objApp.TotalChallengeQuestions
    End Function

    ''' <summary>
    ''' Rnd returns a value of at least 0 and below 1, so Int((Upper - Lower + 1) * Rnd() + Lower)
    ''' falls from Lower to Upper. Example: Upper 4 and Lower 0 give Int(5 * r), which is 0 to 4.
    ''' Any exception yields 1.
    ''' </summary>
    Function RandomNumber(ByVal Upper As Integer, ByVal Lower As Integer) As Integer
        Try
            Randomize() ' Initialize the random-number generator.
            RandomNumber = Int((Upper - Lower + 1) * Rnd() + Lower)
        Catch ex As Exception
            RandomNumber = 1
        End Try
    End Function

    ' Upper=Highest Number, Lower=Lowest Number, HowMany=How many numbers,
    ' Unique= Do you allow duplicates numbers?
    Public Function RandomNumbers(ByVal Upper As Integer, Optional ByVal Lower As Integer = 1, Optional ByVal HowMany As Integer = 1, Optional ByVal Unique As Boolean = True) As Object
        Dim I As Integer
        Dim RanNum As Integer
        Dim NumOfRans As Integer

        Try
            ' Make sure that the amount of numbers requested is not larger
            ' than the possible amount of unique random numbers
            If HowMany > (Upper - Lower + 1) Then Return 0
            ' Y is a Visual Basic Collection, whose items are numbered from 1.
            Dim Y As New Collection
            Dim z(0 To (HowMany - 1)) As Object
            ' Inserts all the possible results to collection Y
            For I = Lower To Upper
                Y.Add(I)
            Next
            ' The loop runs HowMany times. With Unique set, each drawn item is removed from Y so
            ' it cannot be drawn again.
            NumOfRans = (HowMany - 1)
            For I = 0 To NumOfRans
                ' gets a random number from the collection
                RanNum = Me.RandomNumber(0, Y.Count + 1)
                ' Puts the result in an new array spot
                z(I) = Y.Item(RanNum)
                ' If the random number is Unique.
                If Unique Then
                    ' Remove the number from the available choices
                    Y.Remove(RanNum)
                End If
            Next
            'Return the array back with the random numbers
            Return z
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Changing a question invalidates the answer paired with it. The box is emptied, unmasked and
    ''' set to upper case, so btnSubmit_Click hashes whatever is typed next. When no paired box
    ''' exists yet, as during Load, a detached box absorbs the change.
    ''' </summary>
    Private Sub ListValueChanged(sender As Object, e As EventArgs)
        Dim txt As TextBox

        Try
            If pnlQuestions.Controls.Find("txt" & sender.name.ToString.Substring(3), True).Length > 0 Then
                txt = CType(pnlQuestions.Controls.Find("txt" & sender.name.ToString.Substring(3), True)(0), TextBox)
            Else
                txt = New TextBox
            End If
            txt.Text = String.Empty
            txt.PasswordChar = String.Empty
            txt.MaxLength = 30
            txt.CharacterCasing = CharacterCasing.Upper
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Opens a fixed topic ID in the application's context help file.
    ''' </summary>
    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "202")
    End Sub
End Class
