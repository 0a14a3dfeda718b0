''' <summary>
''' Restores a database from a backup zip: the live file is renamed with a time stamp and the
''' archive's files are extracted into the database folder in its place.
''' </summary>
Public Class RestoreAbstracts
    Inherits Form

    ''' <summary>The database restored (its file name without .mdb).</summary>
    Public strDBName As String = "AbsPlus"

    Friend WithEvents lblFile As New Label
    Friend WithEvents txtRestoreFile As New TextBox
    Friend WithEvents btnBrowse As New Button
    Friend WithEvents btnRestore As New Button
    Friend WithEvents btnCancel As New Button
    Friend WithEvents OpenFileDialog As New OpenFileDialog

    Public Sub New()
        Text = "Restore Database"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(480, 110)
        lblFile.Text = "Backup file:"
        lblFile.SetBounds(12, 15, 100, 20)
        txtRestoreFile.SetBounds(112, 12, 275, 20)
        btnBrowse.Text = "Browse..."
        btnBrowse.SetBounds(393, 10, 75, 25)
        btnRestore.Text = "&Restore"
        btnRestore.SetBounds(312, 72, 75, 25)
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(393, 72, 75, 25)
        CancelButton = btnCancel
        Controls.AddRange(New Control() {lblFile, txtRestoreFile, btnBrowse, btnRestore, btnCancel})
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        With OpenFileDialog
            .Filter = "Backup (*.zip)|*.zip"
            If Directory.Exists(txtRestoreFile.Text) Then .InitialDirectory = txtRestoreFile.Text
            If .ShowDialog(Me) = DialogResult.OK Then txtRestoreFile.Text = .FileName
        End With
    End Sub

    Private Sub btnRestore_Click(sender As Object, e As EventArgs) Handles btnRestore.Click
        Dim sLive As String = Path.Combine(g_AccessDatabasePath, strDBName & ".mdb")
        Dim sRenamed As String = Path.Combine(g_AccessDatabasePath, String.Format("{0}_{1:yyyyMMdd_HHmmss}.mdb", strDBName, Date.Now))
        Try
            If Not File.Exists(txtRestoreFile.Text.Trim) Then
                MessageBox.Show("Please select a backup file", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If File.Exists(sLive) Then File.Move(sLive, sRenamed)
            Using zip As ZipArchive = ZipFile.OpenRead(txtRestoreFile.Text.Trim)
                For Each entry As ZipArchiveEntry In zip.Entries
                    entry.ExtractToFile(Path.Combine(g_AccessDatabasePath, entry.Name), True)
                Next
            End Using
            MessageBox.Show("Database restored successfully." & vbCrLf & vbCrLf & "Existing Database is named to " & Path.GetFileName(sRenamed), Text, MessageBoxButtons.OK)
            Close()
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\RestoreAbstracts.btnRestore_Click", ex.Message, True)
            If File.Exists(sRenamed) AndAlso Not File.Exists(sLive) Then File.Copy(sRenamed, sLive)
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
