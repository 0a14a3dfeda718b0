' Loads every row and column of CUSTOMIZATIONINFO into a DataTable, logging and rethrowing any
' failure.
Imports System.Data.OleDb
Imports AbstractPlus.Logger

Public Class CustomizationInfoDAO
    Public Function GetCustomInfo(conn As OleDbConnection) As DataTable

        Dim objAdapt As New OleDbDataAdapter
        Dim objCmd As New OleDbCommand
        Dim oTbl As New DataTable

        Try
            If conn.State <> ConnectionState.Open Then conn.Open()
            objCmd.Connection = conn
            objCmd.CommandText = "SELECT * FROM CUSTOMIZATIONINFO"
            objAdapt.SelectCommand = objCmd
            objAdapt.Fill(oTbl)
            Return oTbl
        Catch ex As Exception
            Log.Write("Problem occurred  in CustomInfoDAO.GetAppInfo" & Environment.NewLine & ex.Message, CStr(True), False)
            Throw ex
        Finally
            ' Closes the connection on every exit, even one passed in already open, so callers get
            ' it back closed. The other DAOs here leave it open.
            If conn.State <> ConnectionState.Closed Then conn.Close()
            objCmd.Dispose()
            objAdapt.Dispose()
            oTbl.Dispose()
        End Try
    End Function
End Class
