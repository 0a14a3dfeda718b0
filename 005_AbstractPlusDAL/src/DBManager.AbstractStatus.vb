' Reads and writes an abstract's completion status (the Completed column) and its case-completed
' date (DtCaseComp) in either the Abstracts or the Audit table, using the shared OleDb connection
' _conAbsPlus, which must already be open. The two-argument status setters first read the stored
' date through the matching getter. They write today's NAACCR-formatted date only when
' App.ChangeDtCaseCompleted is set or no date is stored yet. Each command is disposed in Finally
' and errors are rethrown unchanged. Keys and statuses are formatted straight into the SQL; only
' the date goes through a parameter.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports AbstractPlus.Entities
Imports AbstractPlus.Utility
Imports System.Windows.Forms
Imports AbstractPlus.InterOp
Imports XMLExchangePlus.Utilities
Imports XMLExchangePlus.Utilities.Enums

Partial Public Class DBManager

    ''' <summary>
    ''' ExecuteScalar returns Nothing when no row matches, and CInt(Nothing) is 0, so a missing
    ''' abstract reads as status 0.
    ''' </summary>
    Public Function GetAbstractStatus(ByVal lAbsRefID As Long) As Integer
        Dim iStatus As Integer
        Dim oleCmd As New OleDbCommand("SELECT Completed FROM Abstracts WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Try
            iStatus = CInt(oleCmd.ExecuteScalar())
        Catch ex As Exception
            Throw
        Finally
            oleCmd.Dispose()
        End Try

        Return iStatus
    End Function

    Public Sub SaveAbstractStatus(lAbsRefID As Long, iStatus As Integer)
        Dim oleCmd As New OleDbCommand
        oleCmd.Connection = _conAbsPlus
        ' Today as the current culture's short date text, before the NAACCR conversion.
        Dim sDtCaseComp As String = CStr(Date.Today)
        Try
            ' The getter turns a NULL date into a single space, so after Trim a NULL and an empty
            ' date both count as no date.
            Dim sDtCaseCompAbs As String = GetDtCaseCompAbstract(lAbsRefID)
            ' If a date is already stored and the setting is off, the Else branch updates only
            ' Completed and keeps the original completion date.
            If App.ChangeDtCaseCompleted = True Or sDtCaseCompAbs.Trim = String.Empty Then
                sDtCaseComp = ConvertDateFormatToNAACCRFormat(sDtCaseComp)
                ' Only Completed and CompletedButReadyToPrint stamp today's date. Any other status
                ' clears DtCaseComp to an empty string, so a reopened abstract loses its old date.
                If iStatus = AbstractStatus.Completed Or iStatus = AbstractStatus.CompletedButReadyToPrint Then
                    oleCmd.CommandText = String.Format("UPDATE Abstracts Set Completed = {0}, DtCaseComp = ? WHERE AbsRefID = {1}", iStatus, lAbsRefID)
                    ' OleDb binds parameters by position to each ?, not by name, so this single
                    ' parameter fills the single placeholder.
                    oleCmd.Parameters.AddWithValue("@DtCaseComp", sDtCaseComp)
                Else
                    oleCmd.CommandText = String.Format("UPDATE Abstracts Set Completed = {0}, DtCaseComp = '' WHERE AbsRefID = {1}", iStatus, lAbsRefID)
                End If
            Else
                oleCmd.CommandText = String.Format("UPDATE Abstracts Set Completed = {0} WHERE AbsRefID = {1}", iStatus, lAbsRefID)
            End If

            oleCmd.ExecuteNonQuery()
        Catch ex As System.Exception
            Throw
        Finally
            oleCmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' This overload ignores bHeld and never touches DtCaseComp, whatever the setting or the stored
    ''' date.
    ''' </summary>
    Public Sub SaveAbstractStatus(lAbsRefID As Long, iStatus As Integer, bHeld As Boolean)
        Dim oleCmd As New OleDbCommand
        oleCmd.Connection = _conAbsPlus
        Try
            oleCmd.CommandText = String.Format("UPDATE Abstracts Set Completed = {0} WHERE AbsRefID = {1}", iStatus, lAbsRefID)
            oleCmd.ExecuteNonQuery()
        Catch ex As System.Exception
            Throw
        Finally
            oleCmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' This is the Audit counterpart of the three-argument overload: bHeld is ignored and only
    ''' Completed changes.
    ''' </summary>
    Public Sub SaveAuditAbstractStatus(lAbsRefID As Long, iStatus As Integer, ByVal bHeld As Boolean)
        Dim oleCmd As New OleDbCommand
        oleCmd.Connection = _conAbsPlus
        Try
            oleCmd.CommandText = String.Format("UPDATE Audit Set Completed = {0} WHERE AbsRefID = {1}", iStatus, lAbsRefID)
            oleCmd.ExecuteNonQuery()
        Catch ex As System.Exception
            Throw
        Finally
            oleCmd.Dispose()
        End Try
    End Sub

    Public Function GetDtCaseCompAbstract(lAbsRefID As Long) As String
        Dim sGetDtCaseComp As String
        ' IIF(ISNULL(...)) in Access SQL returns one space for a NULL date, so CStr gets text
        ' instead of DBNull and does not throw.
        Dim oleCmd As New OleDbCommand(String.Format("SELECT IIF(ISNULL(DtCaseComp), ' ', DtCaseComp) FROM Abstracts WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Try
            sGetDtCaseComp = CStr(oleCmd.ExecuteScalar())
        Catch ex As Exception
            Throw
        Finally
            oleCmd.Dispose()
        End Try

        Return sGetDtCaseComp
    End Function

    ''' <summary>
    ''' This is the same query against Audit. It returns Nothing when no audit row exists for the
    ''' key.
    ''' </summary>
    Public Function GetDtCaseCompAudit(lAbsRefID As Long) As String
        Dim sGetDtCaseComp As String
        Dim oleCmd As New OleDbCommand(String.Format("SELECT IIF(ISNULL(DtCaseComp), ' ', DtCaseComp) FROM Audit WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Try
            sGetDtCaseComp = CStr(oleCmd.ExecuteScalar())
        Catch ex As Exception
            Throw
        Finally
            oleCmd.Dispose()
        End Try

        Return sGetDtCaseComp
    End Function

    ''' <summary>
    ''' This is the Audit counterpart of GetAbstractStatus; no matching row likewise gives 0.
    ''' </summary>
    Public Function GetAuditAbstractStatus(ByVal lAbsRefID As Long) As Integer
        Dim iStatus As Integer
        Dim oleCmd As New OleDbCommand("SELECT Completed FROM Audit WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Try
            iStatus = CInt(oleCmd.ExecuteScalar())
        Catch ex As Exception
            Throw
        Finally
            oleCmd.Dispose()
        End Try

        Return iStatus
    End Function

    ''' <summary>
    ''' This mirrors SaveAbstractStatus but reads and writes the Audit table.
    ''' </summary>
    Public Sub SaveAuditAbstractStatus(lAbsRefID As Long, iStatus As Integer)
        Dim oleCmd As New OleDbCommand
        oleCmd.Connection = _conAbsPlus
        Dim sDtCaseComp As String = CStr(Date.Today)
        Try
            ' The If operator maps a Nothing result from a missing audit row to an empty string,
            ' so Trim cannot fail and the row is treated as undated.
            Dim sDtCaseCompAudit As String = If(GetDtCaseCompAudit(lAbsRefID), String.Empty)
            If App.ChangeDtCaseCompleted = True Or sDtCaseCompAudit.Trim = String.Empty Then
                sDtCaseComp = ConvertDateFormatToNAACCRFormat(sDtCaseComp)
                If iStatus = AbstractStatus.Completed Or iStatus = AbstractStatus.CompletedButReadyToPrint Then
                    oleCmd.CommandText = String.Format("UPDATE Audit Set Completed = {0}, DtCaseComp = ? WHERE AbsRefID = {1}", iStatus, lAbsRefID)
                    oleCmd.Parameters.AddWithValue("@DtCaseComp", sDtCaseComp)
                Else
                    oleCmd.CommandText = String.Format("UPDATE Audit Set Completed = {0}, DtCaseComp = '' WHERE AbsRefID = {1}", iStatus, lAbsRefID)
                End If
            Else
                oleCmd.CommandText = String.Format("UPDATE Audit Set Completed = {0} WHERE AbsRefID = {1}", iStatus, lAbsRefID)
            End If

            oleCmd.ExecuteNonQuery()
        Catch ex As System.Exception
            Throw
        Finally
            oleCmd.Dispose()
        End Try
    End Sub

End Class
