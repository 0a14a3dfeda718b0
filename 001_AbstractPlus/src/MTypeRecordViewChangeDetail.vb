' Lists the field-level changes for one abstract ID, fetched from the shared data manager, with
' readable headers and the GroupID and ID columns hidden. The caller sets AbsRefID before showing
' the form. Load then fetches with the second argument False, and toggling the checkbox fetches
' again using the box's state, rebinding the grid and reapplying the same header and visibility
' settings.
Option Explicit On

Imports System.Data.SqlClient
Public Class MTypeRecordViewChangeDetail
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
    Private _AbsRefID As Int32
    ''' <summary>
    ''' Both fetches below read this value, and it stays 0 if the caller never sets it.
    ''' </summary>
    Public Property AbsRefID() As Int32
        Get
            Return _AbsRefID
        End Get
        Set(ByVal value As Int32)
            _AbsRefID = value
        End Set
    End Property

    Private Sub ViewRecordChangeDetail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim mDT As New DataTable

        Try
            mDT = GlobalVariables.objDatamanager.GetChangeLogDetail(AbsRefID, False)
            dgvRecordChangeDetailLog.DataSource = mDT
            dgvRecordChangeDetailLog.Columns("FieldName").HeaderText = "Field Name"
            dgvRecordChangeDetailLog.Columns("FieldOldValue").HeaderText = "Previous Value"
            dgvRecordChangeDetailLog.Columns("FieldNewValue").HeaderText = "New Value"
            dgvRecordChangeDetailLog.Columns("UserID").HeaderText = "Changed By"
            dgvRecordChangeDetailLog.Columns("DateRecorded").HeaderText = "Changed On"

            ' These column names must be present in the returned table, because each one is looked
            ' up by name after binding.
            dgvRecordChangeDetailLog.Columns("GroupID").Visible = False
            dgvRecordChangeDetailLog.Columns("ID").Visible = False
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    Private Sub cbShowAllChange_CheckedChanged(sender As Object, e As EventArgs) Handles cbShowAllChanges.CheckedChanged
        LoadChangeLog(cbShowAllChanges.Checked)
    End Sub
    Private Sub LoadChangeLog(ShowAllChanges As Boolean)
        Dim mDT As New DataTable
        Try
            ' Rebinding replaces the table, so the header text and hidden columns set at load have
            ' to be applied again.
            mDT = GlobalVariables.objDatamanager.GetChangeLogDetail(AbsRefID, ShowAllChanges)
            dgvRecordChangeDetailLog.DataSource = mDT
            dgvRecordChangeDetailLog.Columns("FieldName").HeaderText = "Field Name"
            dgvRecordChangeDetailLog.Columns("FieldOldValue").HeaderText = "Previous Value"
            dgvRecordChangeDetailLog.Columns("FieldNewValue").HeaderText = "New Value"
            dgvRecordChangeDetailLog.Columns("UserID").HeaderText = "Changed By"
            dgvRecordChangeDetailLog.Columns("DateRecorded").HeaderText = "Changed On"

            dgvRecordChangeDetailLog.Columns("GroupID").Visible = False
            dgvRecordChangeDetailLog.Columns("ID").Visible = False
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub
End Class
