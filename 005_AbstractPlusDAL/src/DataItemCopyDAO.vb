' Loads the whole DataItemCopyMap table into a DataTable over a caller-supplied OLE DB connection,
' logging and rethrowing any failure.
Imports System.Data.OleDb
Imports AbstractPlus.Logger

Public Class DataItemCopyDAO

    Public Function GetDataItemCopyMap(objConn As OleDbConnection) As DataTable
        Dim copyMap As DataTable
        Dim otbl As New DataTable
        Dim objCmd As New OleDbCommand
        Dim objAdapt As New OleDbDataAdapter
        Try
            ' Opens the connection only when it is closed and never closes it, so the caller keeps
            ' ownership of it.
            If objConn.State = ConnectionState.Closed Then objConn.Open()
            objCmd.Connection = objConn
            objCmd.CommandText = "SELECT * FROM DataItemCopyMap"
            objAdapt.SelectCommand = objCmd
            objAdapt.Fill(otbl)
            ' Assigned only after Fill succeeds; a failure rethrows before Return is reached.
            copyMap = otbl
        Catch ex As Exception
            Log.Write("Problem occurred in DataItemCopyDAO.GetDataItemCopyMap" & vbCrLf & ex.Message, CStr(True), False)
            Throw ex
        Finally
            otbl.Dispose()
            objAdapt.Dispose()
            objCmd.Dispose()
        End Try
        Return copyMap
    End Function

End Class
