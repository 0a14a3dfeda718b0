' Reads and writes the completion status of a record in the Abstracts table or the Audit table,
' keyed by AbsRefID, through the class's shared connection _conAbsPlus. The two-argument save
' methods first call the matching GetDtCaseComp function to decide whether the case-completed date
' is stamped, cleared or kept. Each method builds its own command, logs any error under its method
' path, rethrows it, and disposes the command but not the shared connection.
Imports System.Data.SqlClient
Imports AbstractPlus.Entities
Imports AbstractPlus.InterOp
Imports AbstractPlus.Utility
Imports AbstractPlus.EDITS50Wrapper
Imports AbstractPlus.Logger

Partial Public Class DataManager

    ''' <summary>
    ''' Returns the Completed code for one abstract; if no row matches, ExecuteScalar gives Nothing
    ''' and CInt turns that into 0.
    ''' </summary>
    Public Function GetAbstractStatus(ByVal lAbsRefID As Long) As Integer
        Dim oCmd As New OleDbCommand("SELECT Completed FROM Abstracts WHERE AbsRefID = " & lAbsRefID,
                                                    _conAbsPlus)
        Try
            Return CInt(oCmd.ExecuteScalar())
        Catch ex As Exception
            Call Log.Write("AbstractPlus.DAL\DataManager.GetAbstractStatus", ex.Message, True)
            Throw ex
        Finally
            oCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sets Completed and, when allowed, also sets DtCaseComp to match the new status.
    ''' </summary>
    Public Sub SaveAbstractStatus(ByVal lAbsRefID As Long, ByVal iStatus As Integer)
        Dim cmd As New OleDbCommand
        Dim _sDtCaseComp As String = ""
        Dim _sdtCaseCompDB As String = ""

        cmd.Connection = _conAbsPlus
        Try
            ' Today as the current culture's short date, before conversion to the registry format.
            _sDtCaseComp = CStr(Date.Today)
            ' The stored date comes back as a single space when the column is null, so the Trim
            ' test below treats null and blank the same.
            _sdtCaseCompDB = GetDtCaseCompAbstract(lAbsRefID)

            ' The date is rewritten only if the app setting allows it or no date is stored yet.
            ' For example, with the setting off and a date already stored, only Completed changes.
            If (App.ChangeDtCaseCompleted) Or _sdtCaseCompDB.Trim = String.Empty Then
                _sDtCaseComp = ConvertDateFormatToNAACCRFormat(_sDtCaseComp)
                ' Both completed variants stamp today's date in the converted format.
                If (iStatus = AbstractCompleted.Yes) Or (iStatus = AbstractCompleted.YesEditOverride) Then
                    cmd.CommandText = String.Format("UPDATE Abstracts Set Completed = {0}, DtCaseComp = '{1}' WHERE AbsRefID = {2}", iStatus, _sDtCaseComp, lAbsRefID)
                Else
                    ' Any other status blanks the date, so an abstract that is no longer complete
                    ' carries no completion date.
                    cmd.CommandText = String.Format("UPDATE Abstracts Set Completed = {0}, DtCaseComp = '' WHERE AbsRefID = {1}", iStatus, lAbsRefID)
                End If
            Else
                ' Keeps the existing date untouched.
                cmd.CommandText = String.Format("UPDATE Abstracts Set Completed = {0} WHERE AbsRefID = {1}", iStatus, lAbsRefID)
            End If
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Call Log.Write("AbstractPlus.DAL\DataManager.SaveAbstractStatus", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Updates Completed only and never touches DtCaseComp, whatever the stored date is.
    ''' </summary>
    Public Sub SaveAbstractStatus(ByVal lAbsRefID As Long, ByVal iStatus As Integer, ByVal bHeld As Boolean)
        Dim cmd As New OleDbCommand

        cmd.Connection = _conAbsPlus
        Try
            cmd.CommandText = String.Format("UPDATE Abstracts Set Completed = {0} WHERE AbsRefID = {1}", iStatus, lAbsRefID)
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Call Log.Write("AbstractPlus.DAL\DataManager.SaveAbstractStatus", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Audit counterpart of the three-argument overload: it changes only the Completed column.
    ''' </summary>
    Public Sub SaveAuditAbstractStatus(ByVal lAbsRefID As Long, ByVal iStatus As Integer, ByVal bHeld As Boolean)
        Dim cmd As New OleDbCommand

        cmd.Connection = _conAbsPlus
        Try
            cmd.CommandText = String.Format("UPDATE Audit Set Completed = {0} WHERE AbsRefID = {1}", iStatus, lAbsRefID)
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Call Log.Write("AbstractPlus.DAL\DataManager.SaveAuditAbstractStatus", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Uses Access SQL IIF/ISNULL so that a null date returns a single space rather than DBNull,
    ''' which CStr could not convert.
    ''' </summary>
    Public Function GetDtCaseCompAbstract(ByVal lAbsRefID As Long) As String

        Dim oCmd As New OleDbCommand(String.Format("SELECT IIF(ISNULL(DtCaseComp), ' ', DtCaseComp) FROM Abstracts WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)

        Try

            Return CStr(oCmd.ExecuteScalar)
        Catch ex As Exception
            Call Log.Write("AbstractPlus.DAL\DataManager.GetDtCaseCompAbstract", ex.Message, True)
            Throw ex
        Finally
            oCmd.Dispose()
        End Try
    End Function

    Public Function GetDtCaseCompAudit(ByVal lAbsRefID As Long) As String

        Dim oCmd As New OleDbCommand(String.Format("SELECT IIF(ISNULL(DtCaseComp), ' ', DtCaseComp) FROM Audit WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)

        Try

            Return CStr(oCmd.ExecuteScalar)
        Catch ex As Exception
            Call Log.Write("AbstractPlus.DAL\DataManager.GetDtCaseCompAudit", ex.Message, True)
            Throw ex
        Finally
            oCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same as GetAbstractStatus, but reads from the Audit table.
    ''' </summary>
    Public Function GetAuditAbstractStatus(ByVal lAbsRefID As Long) As Integer
        Dim oCmd As New OleDbCommand("SELECT Completed FROM Audit WHERE AbsRefID = " & lAbsRefID,
                                             _conAbsPlus)
        Try
            Return CInt(oCmd.ExecuteScalar())
        Catch ex As Exception
            Call Log.Write("AbstractPlus.DAL\DataManager.GetAuditAbstractStatus", ex.Message, True)
            Throw ex
        Finally
            oCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Audit counterpart of the two-argument SaveAbstractStatus, with the same rules for the date.
    ''' </summary>
    Public Sub SaveAuditAbstractStatus(ByVal lAbsRefID As Long, ByVal iStatus As Integer)
        Dim cmd As New OleDbCommand
        Dim _sDtCaseComp As String = CStr(Date.Today)

        cmd.Connection = _conAbsPlus
        Try
            ' Falls back to an empty string when no Audit row matches and ExecuteScalar returns
            ' Nothing, so the Trim call below has a string to work on.
            Dim _sdtCaseCompDB As String = If(GetDtCaseCompAudit(lAbsRefID), String.Empty)

            ' An empty fallback counts as "no date stored", so a missing row gets the date-setting
            ' branch; the UPDATE then matches no rows.
            If (App.ChangeDtCaseCompleted) Or _sdtCaseCompDB.Trim = String.Empty Then
                _sDtCaseComp = ConvertDateFormatToNAACCRFormat(_sDtCaseComp)
                If (iStatus = AbstractCompleted.Yes) Or (iStatus = AbstractCompleted.YesEditOverride) Then
                    cmd.CommandText = String.Format("UPDATE Audit Set Completed = {0}, DtCaseComp = '{1}' WHERE AbsRefID = {2}", iStatus, _sDtCaseComp, lAbsRefID)
                Else
                    cmd.CommandText = String.Format("UPDATE Audit Set Completed = {0}, DtCaseComp = '' WHERE AbsRefID = {1}", iStatus, lAbsRefID)
                End If
            Else
                cmd.CommandText = String.Format("UPDATE Audit Set Completed = {0} WHERE AbsRefID = {1}", iStatus, lAbsRefID)
            End If

            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Call Log.Write("AbstractPlus.DAL\DataManager.SaveAuditAbstractStatus", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Sub


End Class
