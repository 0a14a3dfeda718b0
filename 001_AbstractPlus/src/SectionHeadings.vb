' Maintains the list of section headings through objDisplayHandler. The load handler fills the
' list box from the handler's sections, then clears the text box and disables delete; add, change
' and delete each call the handler and then rerun that load handler to refresh the form. Delete is
' enabled only by clicking a list item. Closing refreshes the headings on the audit or the plain
' display types form, chosen by g_bAudit, and the FormClosed handler returns focus to that same
' form.
Imports AbstractPlus.Logger

Public Class SectionHeadings

#Region "Controls Events"

    Private Sub SectionHeadings_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        MyBase.Dispose()

        ' The same g_bAudit flag picks which form btnClose_Click refreshes, so focus returns to
        ' the form whose headings were reloaded.
        If g_bAudit = True Then
            ManageAuditDisplayTypes.Focus()
        Else
            ManageDisplayTypes.Focus()
        End If

    End Sub

   Private Sub SectionHeadings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

      Dim drResult As DataRow
      Dim dsSections As DataSet = Nothing
      Dim lsLstItem As ListItem
      Dim dtSections As DataTable = Nothing

      Try

         With lstSections
            .Items.Clear()
            ' Only the first table is read; each row gives sectionname as the shown text and
            ' SectionID as the item value.
            dsSections = objDisplayHandler.GetSections()
            dtSections = dsSections.Tables(0)

            For Each drResult In dtSections.Rows
                lsLstItem = New ListItem
                lsLstItem.Text = drResult("sectionname")
                lsLstItem.Value = drResult("SectionID")
                .Items.Add(lsLstItem)
            Next

            ' Leaving nothing selected means delete stays disabled until lstSections_Click enables
            ' it again.
            .SelectedIndex = -1
            .Refresh()

         End With

         ' Clear the section name text box and disable the delete button
         txtSection.Text = String.Empty
         btnDelete.Enabled = False

      Catch ex As Exception

         ' The list was cleared first, so after a failure it keeps only the items added before the
         ' error.
         MessageBox.Show(My.Resources.AppSectionsErrorLoad, My.Resources.SectionsMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
         Log.Write("Error in SectionHeadings.SectionHeadings_Load " & My.Resources.AppSectionsErrorLoad & ex.Message, True, False)

      End Try

   End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click

        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "105")

    End Sub

   Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

      Try

         ' The in-use check goes by the shown name, while the delete itself passes the item value
         ' (SectionID).
         If objDisplayHandler.CheckIfSectionUsed(lstSections.SelectedItem.Text) Then
            MessageBox.Show(String.Format("{0} - {1}", My.Resources.DeleteSectionError, lstSections.Text), My.Resources.SectionsMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
         End If

         ' The reload below runs whether the answer is Yes or No, so either answer clears the text
         ' box and the selection.
         If MessageBox.Show(My.Resources.DeleteSectionQues & lstSections.Text, My.Resources.SectionsMsgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            objDisplayHandler.DeleteSection(lstSections.SelectedItem.Value)
         End If

         ' Reload form with updated data
         SectionHeadings_Load(sender, e)

      Catch ex As Exception
         MessageBox.Show(ex.Message)
      End Try

   End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click

      Try

         ' An empty box, or text made only of spaces, is rejected.
         If txtSection.Text.Trim.Length <= 0 Then
            MessageBox.Show(My.Resources.SectionNameReq, My.Resources.SectionsMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
         End If

         ' The trimmed text is used for the uniqueness check, the message and AddSection, so "
         ' Intro " is checked and stored as "Intro".
         If Not objDisplayHandler.UniqueSectionName(txtSection.Text.Trim) Then
            MessageBox.Show(My.Resources.UniqueSectionName & " " & txtSection.Text.Trim, My.Resources.SectionsMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
         End If

         objDisplayHandler.AddSection(txtSection.Text.Trim)

         ' Reload form with updated data
         SectionHeadings_Load(sender, e)

      Catch ex As Exception
         MessageBox.Show(ex.Message)
      End Try

   End Sub

    Private Sub btnChange_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnChange.Click

      Try

         If txtSection.Text.Length <= 0 Then
            MessageBox.Show(My.Resources.MissingNewSectionName, My.Resources.SectionsMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
         End If

         If lstSections.SelectedIndex < 0 OrElse lstSections.SelectedItem Is Nothing Then
            MessageBox.Show("Please select a section heading to change.", My.Resources.SectionsMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
         End If

         ' UpdateSection receives the selected ID, its current name and the new name in upper
         ' case; for example, typing "intro" sends "INTRO". The new name is not trimmed here.
         objDisplayHandler.UpdateSection(lstSections.SelectedItem.Value, lstSections.SelectedItem.Text, txtSection.Text.ToUpper)

         ' Reload form with updated data
         SectionHeadings_Load(sender, e)

      Catch ex As Exception
         MessageBox.Show(ex.Message)
      End Try

   End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click

        Try
            ' Reload Manage Display Types window
            If g_bAudit = True Then
                ' The owning form reloads its headings before this one closes, so it shows the
                ' adds, changes and deletes made here.
                ManageAuditDisplayTypes.LoadSectionHeadings()
            Else
                ManageDisplayTypes.LoadSectionHeadings()
            End If

            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub lstSections_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSections.Click

        Try

            ' Disable the delete button if only one section is available  
            If lstSections.Items.Count > 1 AndAlso lstSections.SelectedIndex >= 0 AndAlso lstSections.SelectedItem IsNot Nothing Then
                btnDelete.Enabled = True
            Else
                btnDelete.Enabled = False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

#End Region


End Class
