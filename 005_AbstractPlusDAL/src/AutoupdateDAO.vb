' Reads the AutoupdateLog table over a caller-supplied OLE DB connection, either as the full
' update history or as the latest UpdatedOn value. Both methods open the connection only if it is
' closed and leave it open, so closing it is the caller's job. Any failure is logged and rethrown.
Imports System.Data.OleDb
Imports AbstractPlus.Logger

Public Class AutoupdateDAO

    Public Function GetAutoupdateHistory(objConn As OleDbConnection) As DataTable
        Dim history As DataTable
        Dim otbl As New DataTable
        Dim objCmd As New OleDbCommand
        Dim objAdapt As New OleDbDataAdapter
        Try
            If objConn.State = ConnectionState.Closed Then objConn.Open()
            objCmd.Connection = objConn
            ' Rows come back with the highest ID first, so row 0 is the highest ID and not
            ' necessarily the latest UpdatedOn.
            objCmd.CommandText = "SELECT UpdatedOn, PackageVersion, IsCustomPackage, PrereqPackageVersion, PackageDescription, " &
            "RequiredNAACCRVersion, PackageDownloadPath, ID FROM AutoupdateLog ORDER BY ID Desc"
            objAdapt.SelectCommand = objCmd
            objAdapt.Fill(otbl)
            history = otbl
        Catch ex As Exception
            Log.Write("Problem occurred in AutoupdateDAO.GetAutoupdateHistory" & vbCrLf & ex.Message, CStr(True), False)
            Throw ex
        Finally
            otbl.Dispose()
            objAdapt.Dispose()
            objCmd.Dispose()
        End Try
        Return history
    End Function

    Public Function GetLastUpdatedDate(objConn As OleDbConnection) As DateTime
        Dim updateDate As Date
        Dim objCmd As New OleDbCommand

        Try
            If objConn.State = ConnectionState.Closed Then objConn.Open()
            objCmd.Connection = objConn
            objCmd.CommandText = "SELECT top 1 UpdatedOn  FROM AutoupdateLog ORDER BY UpdatedOn Desc"
            ' On an empty table ExecuteScalar returns Nothing, so ToString throws and the catch
            ' logs and rethrows the error.
            updateDate = Convert.ToDateTime(objCmd.ExecuteScalar.ToString)
        Catch ex As Exception
            Log.Write("Problem occurred in AutoupdateDAO.GetLastUpdatedDate" & vbCrLf & ex.Message, CStr(True), False)
            Throw ex
        Finally
            objCmd.Dispose()
        End Try
        Return updateDate
    End Function

End Class
