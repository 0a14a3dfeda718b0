' Shows the stored software update history in a grid. On load, the form fetches a DataTable from
' AutoupdateDAO over the AbsPlus connection and binds it to the grid. It then hides the ID column
' and gives the other columns readable headers and widths. Any failure is logged and shown in a
' message box. The Close button closes the form, and the Help button opens a fixed help topic.
Imports System.Windows.Forms
Imports AbstractPlus.DAL
Imports AbstractPlus.Logger

Public Class AutoupdateHistory
    Private Sub AutoupdateHistory_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim dt As New DataTable
        Dim objAutoupdateDAO As New AutoupdateDAO()

        Try
            'Get Autoupdate history
            dt = objAutoupdateDAO.GetAutoupdateHistory(GlobalVariables.dbConnection.AbsPlus)

            ' Columns are formatted only after binding because the grid builds them from the
            ' table. If a name is missing from the result, Columns(...) returns Nothing, and the
            ' resulting NullReferenceException lands in the Catch below.
            Me.dgvUpdateHistory.DataSource = dt

            'Format datagrid columns
            dgvUpdateHistory.Columns("ID").Visible = False

            dgvUpdateHistory.Columns("PackageVersion").HeaderText = "Package Version"
            dgvUpdateHistory.Columns("PackageVersion").Width = 80

            dgvUpdateHistory.Columns("PrereqPackageVersion").HeaderText = "Prerequisite Package Version"
            dgvUpdateHistory.Columns("PrereqPackageVersion").Width = 80

            dgvUpdateHistory.Columns("PackageDescription").HeaderText = "Package Description"
            ' Description and download path widen to their longest cell, while the other visible
            ' columns stay at a fixed 80 pixels.
            dgvUpdateHistory.Columns("PackageDescription").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

            dgvUpdateHistory.Columns("IsCustomPackage").HeaderText = "Is Custom Package"
            dgvUpdateHistory.Columns("IsCustomPackage").Width = 80

            dgvUpdateHistory.Columns("UpdatedOn").HeaderText = "Updated On"
            dgvUpdateHistory.Columns("UpdatedOn").Width = 80

            dgvUpdateHistory.Columns("RequiredNAACCRVersion").HeaderText = "Required NAACCR Version"
            dgvUpdateHistory.Columns("RequiredNAACCRVersion").Width = 80

            dgvUpdateHistory.Columns("PackageDownloadPath").HeaderText = "Package Download Path"
            dgvUpdateHistory.Columns("PackageDownloadPath").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Catch ex As Exception
            Log.Write("Problem occurred in AutoupdateHistory.AutoupdateHistory_Load", ex.Message, True)
            MessageBox.Show(ex.Message, "Software Update History", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ' Opens topic 214 in the help file named by the shared help provider's HelpNamespace.
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "214")
    End Sub
End Class
