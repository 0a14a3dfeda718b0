''' <summary>
''' File > Backup: AbsPlus.mdb into a zip named AbsPlus_yyyyMMdd_HHmmss.zip in the chosen folder
''' (the backup path of the preferences), the archive File > Restore reads back.
''' </summary>
Public Class BackupDB
    Inherits Form

    Friend WithEvents lblFolder As New Label
    Friend WithEvents txtBackupFolder As New TextBox
    Friend WithEvents btnBrowse As New Button
    Friend WithEvents btnBackup As New Button
    Friend WithEvents btnCancel As New Button
    Friend WithEvents FolderBrowserDialog As New FolderBrowserDialog

    Public Sub New()
        Text = "Backup Database"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(480, 110)
        lblFolder.Text = "Backup folder:"
        lblFolder.SetBounds(12, 15, 100, 20)
        txtBackupFolder.SetBounds(112, 12, 275, 20)
        btnBrowse.Text = "Browse..."
        btnBrowse.SetBounds(393, 10, 75, 25)
        btnBackup.Text = "&Backup"
        btnBackup.SetBounds(312, 72, 75, 25)
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(393, 72, 75, 25)
        AcceptButton = btnBackup
        CancelButton = btnCancel
        Controls.AddRange(New Control() {lblFolder, txtBackupFolder, btnBrowse, btnBackup, btnCancel})
    End Sub

    Private Sub BackupDB_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtBackupFolder.Text = objAppConfig.DataBaseBackupPath
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        FolderBrowserDialog.SelectedPath = txtBackupFolder.Text
        If FolderBrowserDialog.ShowDialog(Me) = DialogResult.OK Then txtBackupFolder.Text = FolderBrowserDialog.SelectedPath
    End Sub

    Private Sub btnBackup_Click(sender As Object, e As EventArgs) Handles btnBackup.Click
        Try
            Cursor = Cursors.WaitCursor
            Dim sZip As String = Backup(g_AccessDatabasePath, txtBackupFolder.Text.Trim, "AbsPlus")
            Cursor = Cursors.Default
            MessageBox.Show("Database backed up to " & sZip, My.Resources.BackupDatabaseTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            DialogResult = DialogResult.OK
            Close()
        Catch ex As Exception
            Cursor = Cursors.Default
            Logger.Log.Write("AbstractPlus\BackupDB.btnBackup_Click", ex.Message, True)
            MessageBox.Show(ex.Message, My.Resources.BackupDatabaseTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Zips databaseFolder\dbName.mdb into backupFolder\dbName_yyyyMMdd_HHmmss.zip (the folder is
    ''' made when missing) and returns the archive's path.
    ''' </summary>
    Public Shared Function Backup(ByVal databaseFolder As String, ByVal backupFolder As String, ByVal dbName As String) As String
        Dim sSource As String = Path.Combine(databaseFolder, dbName & ".mdb")
        If Not File.Exists(sSource) Then Throw New FileNotFoundException(sSource & " not found", sSource)
        Directory.CreateDirectory(backupFolder)
        Dim sZip As String = Path.Combine(backupFolder, String.Format("{0}_{1:yyyyMMdd_HHmmss}.zip", dbName, Date.Now))
        Using zip As ZipArchive = ZipFile.Open(sZip, ZipArchiveMode.Create)
            Using source As New FileStream(sSource, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using target As Stream = zip.CreateEntry(dbName & ".mdb").Open()
                    source.CopyTo(target)
                End Using
            End Using
        End Using
        Return sZip
    End Function
End Class
