''' <summary>
''' Lets the user choose the folder holding the hematopoietic database and saves it to the in-memory
''' application configuration and, through the data manager, as the "HematopoieticDataBasePath"
''' string setting. The bChange flag is set when the folder browser opens and cleared after a save.
''' When the form is closed, that flag decides whether the user is asked to save first. On load,
''' every label and the folder dialog description are filled from resources.
''' </summary>
Public Class LocateHemeDB
   'form data
   Private bChange As Boolean


   Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
      Try
         If txtAppPath.Text.Length > 0 Then
            objAppConfig.HematopoieticDataBasePath = txtAppPath.Text
         End If
         objAppConfig.HematopoieticDataBasePath = txtAppPath.Text.Trim
         ' The trimmed text is what gets stored, so an empty box saves an empty path; if this
         ' throws, the error is logged and Close below is never reached, leaving the form open.
         objDatamanager.SaveAppConfiguration(dbConnection.AbsPlus, "HematopoieticDataBasePath", txtAppPath.Text.Trim, "string")
         bChange = False
         Me.Close()
      Catch ex As Exception
         Logger.Log.Write("Problem occurred in LocateHemeDB.btnOK_Click", ex.Message, True)
      End Try
   End Sub

   Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
      If bChange = True Then
         If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' Yes saves and closes through the OK handler; No closes without saving.
            btnOK_Click(sender, e)
         End If
      End If
      Me.Close()
   End Sub

   Private Sub btnFileSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileSearch.Click
         ' The flag is set as soon as the browser opens, even if the user then cancels.
         bChange = True
         With FolderDialog
            Select Case .ShowDialog
               Case DialogResult.OK
                  txtAppPath.Text = .SelectedPath
               Case DialogResult.Cancel
                  ' Cancelling keeps the path shown, so a later OK stores it unchanged.
               Case Else
                  txtAppPath.Text = String.Empty
            End Select
         End With
   End Sub

   Private Sub lnkHemeDB_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkHemeDB.LinkClicked
      lnkHemeDB.LinkVisited = True
      ' Opens the resource link with the system's default handler, then closes without saving or
      ' prompting.
      Process.Start(My.Resources.SEERHemeDBLink)
      Me.Close()
   End Sub

   Private Sub LocateHemeDB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      lblMain.Text = My.Resources.LocateHemeDBMainMsg
      lblLinkMsg.Text = My.Resources.LocateHemeDBLinkMsg
      lnkHemeDB.Text = My.Resources.LocateHemeDBLink
      grpDir.Text = My.Resources.LocateHemeDBGrp
      FolderDialog.Description = My.Resources.LocateHemeDBFolderBrowse
   End Sub
End Class
