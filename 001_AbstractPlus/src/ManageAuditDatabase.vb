''' <summary>
''' Admin > Manage audit database: the audit databases in the audit folder (case finding,
''' reabstract, recode), which can be deleted when not open.
''' </summary>
Public Class ManageAuditDatabase
    Inherits Form

    Friend WithEvents lblFolder As New Label
    Friend WithEvents lstDatabases As New ListBox
    Friend WithEvents btnDelete As New Button
    Friend WithEvents btnClose As New Button

    Public Sub New()
        Text = "Manage Audit Databases"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(460, 320)
        lblFolder.SetBounds(8, 8, 444, 20)
        lstDatabases.SetBounds(8, 32, 444, 246)
        lstDatabases.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        btnDelete.Text = "&Delete"
        btnDelete.SetBounds(296, 286, 75, 25)
        btnDelete.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnClose.Text = "Close"
        btnClose.SetBounds(377, 286, 75, 25)
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        CancelButton = btnClose
        Controls.AddRange(New Control() {lblFolder, lstDatabases, btnDelete, btnClose})
    End Sub

    Private Sub ManageAuditDatabase_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadDatabases()
    End Sub

    Private Sub LoadDatabases()
        lstDatabases.Items.Clear()
        lblFolder.Text = objAppConfig.AuditDatabasePath
        If Not Directory.Exists(objAppConfig.AuditDatabasePath) Then Exit Sub
        For Each sPattern As String In {"*_CASEFIND.mdb", "*_REABSTRACT*.mdb", "*_RECODE*.mdb"}
            For Each sFile As String In Directory.GetFiles(objAppConfig.AuditDatabasePath, sPattern)
                lstDatabases.Items.Add(Path.GetFileNameWithoutExtension(sFile))
            Next
        Next
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If lstDatabases.SelectedItem Is Nothing Then Exit Sub
        Dim sName As String = CStr(lstDatabases.SelectedItem)
        If sName = g_strAuditDBName AndAlso dbConnection.Audit.State = ConnectionState.Open Then
            MessageBox.Show("This audit database is open. Close it first.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        If MessageBox.Show(String.Format("Delete the audit database {0}?", sName), Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        Try
            File.Delete(Path.Combine(objAppConfig.AuditDatabasePath, sName & ".mdb"))
            LoadDatabases()
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ManageAuditDatabase.btnDelete_Click", ex.Message, True)
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
