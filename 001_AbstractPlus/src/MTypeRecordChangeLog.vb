' Shows the record change log from the shared data manager in a grid and opens a detail form for
' the row the user double-clicks. The detail form gets the abstract ID from column 0 and loads its
' own data when shown, so the ID must be set before Show is called.
Option Explicit On

Imports System.Data.SqlClient
Public Class MTypeRecordChangeLog
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub ViewManageRecordChangeLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim mDT As New DataTable
        Try
            mDT = GlobalVariables.objDatamanager.GetChangeLog()
            dgvRecordChangeLog.DataSource = mDT
            dgvRecordChangeLog.Columns("AbsRefID").HeaderText = "Abstract ID"
            dgvRecordChangeLog.Columns("DateOffLoaded").HeaderText = "Date Exported"

        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    Private Sub dgvRecordChangeLog_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvRecordChangeLog.CellDoubleClick
        Dim objViewDetailLog As New MTypeRecordViewChangeDetail
        Dim SelRowNumber As Int32
        Dim SelRecordID As Int32
        Try
            ' Each pass reads SelectedCells(0), so the ID always comes from column 0 of the first
            ' selected cell's row. The ID is read as a 32-bit integer.
            For i As Integer = 0 To dgvRecordChangeLog.SelectedCells.Count - 1
                SelRowNumber = dgvRecordChangeLog.SelectedCells(0).RowIndex
                SelRecordID = Convert.ToInt32(dgvRecordChangeLog.Rows(SelRowNumber).Cells(0).Value)
            Next i
            ' Set before Show so that the detail form's Load handler, which queries by this ID,
            ' sees it.
            objViewDetailLog.AbsRefID = SelRecordID

            ' An ID of zero opens no form; this includes the case where no cell is selected and
            ' the loop never runs.
            If SelRecordID = 0 Then Return
            objViewDetailLog.Show()
        Catch ex As Exception
            Throw (ex)
        End Try

    End Sub
End Class
