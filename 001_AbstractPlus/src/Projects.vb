''' <summary>
''' A form for listing, adding, renaming and deleting projects, with all data work delegated to
''' GlobalVariables.objDisplayHandler. Projects_Load fills lstProjects with one item per project
''' row, whose text is "name - id" and whose value is the id. It also clears the text box and
''' disables Delete. The add, change and delete handlers each call Projects_Load afterwards, so the
''' list is rebuilt from stored data and the selection is reset. btnChange_Click recovers the old
''' name by parsing the item text that Projects_Load built.
''' </summary>
Public Class Projects
    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        ' A project still used by at least one note cannot be deleted; otherwise the user must
        ' confirm before DeleteProject runs.
        If (GlobalVariables.objDisplayHandler.CheckIfProjectUsed(CInt(lstProjects.SelectedItem.Value()))) Then
            ' can't delete, there is at least one notes associated to the project
            MessageBox.Show(My.Resources.DeleteProjectError + " - " + lstProjects.Text, My.Resources.ProjectsMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Else
            If (MessageBox.Show(My.Resources.DeleteProjectQues + " - " + lstProjects.Text, My.Resources.ProjectsMsgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                GlobalVariables.objDisplayHandler.DeleteProject(CInt(lstProjects.SelectedItem.Value()))
            End If
        End If
        ' The reload runs whether or not anything was deleted, so the selection is cleared and
        ' Delete is disabled again either way.
        Projects_Load(sender, e)
    End Sub

    Private Sub btnAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnAdd.Click
        ' An empty name is rejected before the uniqueness check and the add are attempted.
        If (txtProject.Text.Length <= 0) Then
            MessageBox.Show(My.Resources.ProjectNameReqNew, My.Resources.ProjectsMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If (GlobalVariables.objDisplayHandler.UniqueProjectName(txtProject.Text) = False) Then
            MessageBox.Show(My.Resources.UniqueProjectName + " " + txtProject.Text.Trim(), My.Resources.ProjectsMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        GlobalVariables.objDisplayHandler.AddProject(txtProject.Text)
        Projects_Load(sender, e)
    End Sub

    Private Sub btnChange_Click(sender As System.Object, e As System.EventArgs) Handles btnChange.Click
        If (txtProject.Text.Length <= 0) Then
            MessageBox.Show(My.Resources.ProjectNameReqEdit, My.Resources.ProjectsMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Dim strProjectName As String
        Dim intIndex As Integer
        With Me.lstProjects
            If .SelectedItem Is Nothing Then Exit Sub
            ' Item text has the form "name - id", so the old name is everything before the first
            ' hyphen; for "Alpha - 12" the index is 6, the substring is "Alpha ", and Trim gives
            ' "Alpha".
            intIndex = .SelectedItem.Text.IndexOf("-")
            strProjectName = .SelectedItem.Text.Substring(0, intIndex)
            ' UpdateProject receives the new name, the old name and the project id.
            GlobalVariables.objDisplayHandler.UpdateProject(txtProject.Text, strProjectName.Trim, CInt(.SelectedItem.Value()))
        End With
        Projects_Load(sender, e)
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(sender As System.Object, e As System.EventArgs) Handles btnHelp.Click
        ' Opens topic id "100" from the help file named by the shared help provider.
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "100")
    End Sub

    Private Sub Projects_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        MyBase.Dispose()
        ' After the form closes, focus goes back to the audit or the regular display-types window,
        ' depending on g_bAudit.
        If (GlobalVariables.g_bAudit) Then
            ManageAuditDisplayTypes.Focus()
        Else
            ManageDisplayTypes.Focus()
        End If
    End Sub

    Private Sub Projects_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Dim objListItem As ListItem
        Dim dttProjects As DataTable
        With Me.lstProjects
            .Items.Clear()
            dttProjects = Nothing
            Try
                ' If GetProjects throws, the error is shown and logged and dttProjects stays
                ' Nothing, so the list is left empty instead of the load failing.
                dttProjects = GlobalVariables.objDisplayHandler.GetProjects.Tables(0)
            Catch objException As Exception
                MessageBox.Show(My.Resources.AppProjectsErrorLoad, My.Resources.ProjectsMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Logger.Log.Write("Error in Projects.Projects_Load " + vbNewLine + My.Resources.AppProjectsErrorLoad + objException.Message, True, False)
            End Try

            If dttProjects IsNot Nothing Then
                For Each dtrProjects As DataRow In dttProjects.Rows

                    objListItem = New ListItem()
                    objListItem.Text = dtrProjects("projectname") & " - " & dtrProjects("projectID")
                    objListItem.Value = CStr(dtrProjects("projectID"))
                    .Items.Add(objListItem)
                Next
            End If
            ' No item stays selected after a reload, so Delete remains disabled until the user
            ' clicks an item.
            .SelectedIndex = -1
            .Refresh()
            Me.txtProject.Text = String.Empty
            Me.btnDelete.Enabled = False
        End With
    End Sub

    Private Sub lstProjects_Click(sender As System.Object, e As System.EventArgs) Handles lstProjects.Click
        ' Delete is enabled only when more than one project is listed, so the last remaining
        ' project cannot be deleted from this form.
        If (Me.lstProjects.Items.Count > 1 AndAlso Me.lstProjects.SelectedItem IsNot Nothing) Then
            Me.btnDelete.Enabled = True
        Else
            Me.btnDelete.Enabled = False
        End If
    End Sub

End Class
