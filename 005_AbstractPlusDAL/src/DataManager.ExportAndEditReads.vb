Imports System.Data.OleDb
Imports AbstractPlus.Logger
Imports AbstractPlus.Entities
Imports AbstractPlus.Utility

Partial Public Class DataManager

    Public Sub GetAbstractForEdits(ByVal lAbsRefID As Long, ByRef objAbstract As DataTable)
        Dim cmdTSR As New OleDbCommand(String.Format("SELECT * FROM Abstracts WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdTestsAndTherapy As New OleDbCommand(String.Format("SELECT * FROM Abstracts_2 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAdminInfo As New OleDbCommand(String.Format("SELECT * FROM Abstracts_3 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdEOR As New OleDbCommand(String.Format("SELECT * FROM Abstracts_4 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdFirstCourse As New OleDbCommand(String.Format("SELECT * FROM Abstracts_5 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdSFE As New OleDbCommand(String.Format("SELECT * FROM Abstracts_6 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim rdrTSR As OleDbDataReader
        Dim rdrTestsAndTherapy As OleDbDataReader
        Dim rdrAdminInfo As OleDbDataReader
        Dim rdrEOR As OleDbDataReader
        Dim rdrFirstCourse As OleDbDataReader
        Dim rdrSFE As OleDbDataReader
        Dim idx As Integer
        Dim strValue As String = String.Empty
        Dim strFieldName As String
        Dim intAbstractTable As Integer

        Try
            rdrTSR = cmdTSR.ExecuteReader
            rdrTestsAndTherapy = cmdTestsAndTherapy.ExecuteReader
            rdrAdminInfo = cmdAdminInfo.ExecuteReader
            rdrEOR = cmdEOR.ExecuteReader
            rdrFirstCourse = cmdFirstCourse.ExecuteReader
            rdrSFE = cmdSFE.ExecuteReader
            If rdrTSR.Read AndAlso rdrTestsAndTherapy.Read AndAlso rdrAdminInfo.Read AndAlso rdrEOR.Read AndAlso rdrFirstCourse.Read AndAlso rdrSFE.Read Then
                For idx = 0 To objAbstract.Rows.Count - 1
                    strFieldName = CType(objAbstract.Rows(idx)("FieldName"), String)
                    intAbstractTable = CType(objAbstract.Rows(idx)("FieldAbstractTable"), Integer)

                    Select Case intAbstractTable
                        Case 1
                            strValue = IIf(IsDBNull(rdrTSR.Item(strFieldName)), String.Empty, rdrTSR.Item(strFieldName))
                        Case 2
                            strValue = IIf(IsDBNull(rdrTestsAndTherapy.Item(strFieldName)), String.Empty, rdrTestsAndTherapy.Item(strFieldName))
                        Case 4
                            strValue = IIf(IsDBNull(rdrAdminInfo.Item(strFieldName)), String.Empty, rdrAdminInfo.Item(strFieldName))
                        Case 8
                            strValue = IIf(IsDBNull(rdrEOR.Item(strFieldName)), String.Empty, rdrEOR.Item(strFieldName))
                        Case 16
                            strValue = IIf(IsDBNull(rdrFirstCourse.Item(strFieldName)), String.Empty, rdrFirstCourse.Item(strFieldName))
                        Case 32
                            strValue = IIf(IsDBNull(rdrSFE.Item(strFieldName)), String.Empty, rdrSFE.Item(strFieldName))
                        Case 31
                            strValue = IIf(IsDBNull(rdrTSR.Item(strFieldName)), String.Empty, rdrTSR.Item(strFieldName))
                            strValue = IIf(IsDBNull(rdrTestsAndTherapy.Item(strFieldName)), String.Empty, rdrTestsAndTherapy.Item(strFieldName))
                            strValue = IIf(IsDBNull(rdrAdminInfo.Item(strFieldName)), String.Empty, rdrAdminInfo.Item(strFieldName))
                            strValue = IIf(IsDBNull(rdrEOR.Item(strFieldName)), String.Empty, rdrEOR.Item(strFieldName))
                            strValue = IIf(IsDBNull(rdrFirstCourse.Item(strFieldName)), String.Empty, rdrFirstCourse.Item(strFieldName))
                    End Select

                    Select Case strFieldName.ToUpper
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If strValue <> String.Empty Then
                                strValue = ConvertDateFormatToNAACCRFormat(strValue)
                            End If
                    End Select
                    objAbstract.Rows(idx)("FieldValue") = strValue
                Next
            End If
        Catch exAbstract As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetAbstractForEdits", exAbstract.Message, True)
            Throw exAbstract
        Finally
            If rdrTSR IsNot Nothing Then rdrTSR.Close()
            If rdrTestsAndTherapy IsNot Nothing Then rdrTestsAndTherapy.Close()
            If rdrAdminInfo IsNot Nothing Then rdrAdminInfo.Close()
            If rdrEOR IsNot Nothing Then rdrEOR.Close()
            If rdrFirstCourse IsNot Nothing Then rdrFirstCourse.Close()
            If rdrSFE IsNot Nothing Then rdrSFE.Close()
            'clean up
            cmdTSR.Dispose()
            cmdTestsAndTherapy.Dispose()
            cmdAdminInfo.Dispose()
            cmdEOR.Dispose()
            cmdFirstCourse.Dispose()
            cmdSFE.Dispose()
        End Try
    End Sub


    Public Function ReadAuditsForExport(ByVal sWhere As String, Optional ByVal sOrderBy As String = "") As DataTable
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter
        Dim dbCommand As New OleDbCommand

        dbCommand.Connection = _conAbsPlus

        Try
            If sOrderBy <> String.Empty And sWhere <> String.Empty Then
                dbCommand.CommandText = String.Format("SELECT Audit.AbsRefID FROM Audit, Audit_2, Audit_3, Audit_4, Audit_5 WHERE Audit.AbsRefID = Audit_2.AbsRefID AND Audit.AbsRefID = Audit_3.AbsRefID AND Audit.AbsRefID = Audit_4.AbsRefID AND Audit.AbsRefID = Audit_5.AbsRefID AND {0} ORDER BY {1}", sWhere, sOrderBy)
            ElseIf sOrderBy <> String.Empty And sWhere = String.Empty Then
                dbCommand.CommandText = String.Format("SELECT Audit.AbsRefID FROM Audit, Audit_2, Audit_3, Audit_4, Audit_5 WHERE Audit.AbsRefID = Audit_2.AbsRefID AND Audit.AbsRefID = Audit_3.AbsRefID AND Audit.AbsRefID = Audit_4.AbsRefID AND Audit.AbsRefID = Audit_5.AbsRefID ORDER BY {0}", sOrderBy)
            ElseIf sWhere <> String.Empty And sOrderBy = String.Empty Then
                dbCommand.CommandText = String.Format("SELECT Audit.AbsRefID FROM Audit, Audit_2, Audit_3, Audit_4, Audit_5 WHERE Audit.AbsRefID = Audit_2.AbsRefID AND Audit.AbsRefID = Audit_3.AbsRefID AND Audit.AbsRefID = Audit_4.AbsRefID AND Audit.AbsRefID = Audit_5.AbsRefID AND {0}", sWhere)
            Else
                dbCommand.CommandText = "SELECT Audit.AbsRefID FROM Audit"
            End If
            da.SelectCommand = dbCommand
            da.Fill(dt)
            Return dt
        Catch exAbstract As Exception
            Log.Write("AbstractPlus.DAL\DataManager.ReadAuditsForExport", exAbstract.Message, True)
            Throw exAbstract
        Finally
            dt.Dispose()
            da.Dispose()
            dbCommand.Dispose()
        End Try
    End Function


    Public Function ReadAuditsForPrint(ByVal sWhere As String) As DataTable
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter
        Dim dbCommand As New OleDbCommand

        dbCommand.Connection = _conAbsPlus

        Try
            dbCommand.CommandText = String.Format("SELECT AbsRefID FROM Audit {0}", sWhere)
            da.SelectCommand = dbCommand
            da.Fill(dt)
            Return dt
        Catch exAbstract As Exception
            Log.Write("AbstractPlus.DAL\DataManager.ReadAuditsForPrint", exAbstract.Message, True)
            Throw exAbstract
        Finally
            dt.Dispose()
            da.Dispose()
            dbCommand.Dispose()
        End Try
    End Function


    Public Function ReadTumorsForPrint(ByVal sWhere As String) As DataTable
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter
        Dim dbCommand As New OleDbCommand

        dbCommand.Connection = _conAbsPlus

        Try
            dbCommand.CommandText = String.Format("SELECT AbsRefID FROM Abstracts {0}", sWhere)
            da.SelectCommand = dbCommand
            da.Fill(dt)
            Return dt
        Catch exAbstract As Exception
            Log.Write("AbstractPlus.DAL\DataManager.ReadTumorsForPrint", exAbstract.Message, True)
            Throw exAbstract
        Finally
            dt.Dispose()
            da.Dispose()
            dbCommand.Dispose()
        End Try
    End Function


    Public Sub GetAuditForExport(ByVal lAbsRefID As Long, ByRef objAbstract As DataTable)
        Dim cmdTSR As New OleDbCommand(String.Format("SELECT *  FROM Audit WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdTestsAndTherapy As New OleDbCommand(String.Format("SELECT *  FROM Audit_2 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAdminInfo As New OleDbCommand(String.Format("SELECT *  FROM Audit_3 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdEOR As New OleDbCommand(String.Format("SELECT *  FROM Audit_4 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdFirstCourse As New OleDbCommand(String.Format("SELECT *  FROM Audit_5 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim rdrTSR As OleDbDataReader
        Dim rdrTestsAndTherapy As OleDbDataReader
        Dim rdrAdminInfo As OleDbDataReader
        Dim rdrEOR As OleDbDataReader
        Dim rdrFirstCourse As OleDbDataReader
        Dim idx As Integer
        Dim strValue As String = String.Empty
        Dim strFieldName As String
        Dim intAbstractTable As Integer

        Try
            rdrTSR = cmdTSR.ExecuteReader
            rdrTestsAndTherapy = cmdTestsAndTherapy.ExecuteReader
            rdrAdminInfo = cmdAdminInfo.ExecuteReader
            rdrEOR = cmdEOR.ExecuteReader
            rdrFirstCourse = cmdFirstCourse.ExecuteReader
            If rdrTSR.Read AndAlso rdrTestsAndTherapy.Read AndAlso rdrAdminInfo.Read AndAlso rdrEOR.Read AndAlso rdrFirstCourse.Read Then
                For idx = 0 To objAbstract.Rows.Count - 1
                    strFieldName = CType(objAbstract.Rows(idx)("FieldName"), String)
                    intAbstractTable = CType(objAbstract.Rows(idx)("FieldAbstractTable"), Integer)

                    Select Case intAbstractTable
                        Case 1
                            strValue = IIf(IsDBNull(rdrTSR.Item(strFieldName)), String.Empty, rdrTSR.Item(strFieldName))
                        Case 2
                            strValue = IIf(IsDBNull(rdrTestsAndTherapy.Item(strFieldName)), String.Empty, rdrTestsAndTherapy.Item(strFieldName))
                        Case 4
                            strValue = IIf(IsDBNull(rdrAdminInfo.Item(strFieldName)), String.Empty, rdrAdminInfo.Item(strFieldName))
                        Case 8
                            strValue = IIf(IsDBNull(rdrEOR.Item(strFieldName)), String.Empty, rdrEOR.Item(strFieldName))
                        Case 16
                            strValue = IIf(IsDBNull(rdrFirstCourse.Item(strFieldName)), String.Empty, rdrFirstCourse.Item(strFieldName))
                        Case 31
                            strValue = IIf(IsDBNull(rdrTSR.Item(strFieldName)), String.Empty, rdrTSR.Item(strFieldName))
                            strValue = IIf(IsDBNull(rdrTestsAndTherapy.Item(strFieldName)), String.Empty, rdrTestsAndTherapy.Item(strFieldName))
                            strValue = IIf(IsDBNull(rdrAdminInfo.Item(strFieldName)), String.Empty, rdrAdminInfo.Item(strFieldName))
                            strValue = IIf(IsDBNull(rdrEOR.Item(strFieldName)), String.Empty, rdrEOR.Item(strFieldName))
                            strValue = IIf(IsDBNull(rdrFirstCourse.Item(strFieldName)), String.Empty, rdrFirstCourse.Item(strFieldName))
                    End Select

                    Select Case strFieldName.ToUpper
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If strValue <> String.Empty Then
                                strValue = ConvertDateFormatToNAACCRFormat(strValue)
                            End If
                    End Select
                    objAbstract.Rows(idx)("FieldValue") = strValue
                Next
            End If
        Catch exAbstract As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetAuditForExport", exAbstract.Message, True)
            Throw exAbstract
        Finally
            If rdrTSR IsNot Nothing Then rdrTSR.Close()
            If rdrTestsAndTherapy IsNot Nothing Then rdrTestsAndTherapy.Close()
            If rdrAdminInfo IsNot Nothing Then rdrAdminInfo.Close()
            If rdrEOR IsNot Nothing Then rdrEOR.Close()
            If rdrFirstCourse IsNot Nothing Then rdrFirstCourse.Close()
            'clean up
            cmdTSR.Dispose()
            cmdTestsAndTherapy.Dispose()
            cmdAdminInfo.Dispose()
            cmdEOR.Dispose()
            cmdFirstCourse.Dispose()
        End Try
    End Sub

    Public Sub GetAuditForEdits(ByVal lAbsRefID As Long, ByRef objAbstract As DataTable)
        Dim cmdTSR As New OleDbCommand(String.Format("SELECT * FROM Audit WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdTestsAndTherapy As New OleDbCommand(String.Format("SELECT * FROM Audit_2 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAdminInfo As New OleDbCommand(String.Format("SELECT * FROM Audit_3 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdEOR As New OleDbCommand(String.Format("SELECT * FROM Audit_4 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdFirstCourse As New OleDbCommand(String.Format("SELECT * FROM Audit_5 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim rdrTSR As OleDbDataReader
        Dim rdrTestsAndTherapy As OleDbDataReader
        Dim rdrAdminInfo As OleDbDataReader
        Dim rdrEOR As OleDbDataReader
        Dim rdrFirstCourse As OleDbDataReader
        Dim idx As Integer
        Dim strValue As String = String.Empty
        Dim strFieldName As String
        Dim intAbstractTable As Integer

        Try
            rdrTSR = cmdTSR.ExecuteReader
            rdrTestsAndTherapy = cmdTestsAndTherapy.ExecuteReader
            rdrAdminInfo = cmdAdminInfo.ExecuteReader
            rdrEOR = cmdEOR.ExecuteReader
            rdrFirstCourse = cmdFirstCourse.ExecuteReader
            If rdrTSR.Read AndAlso rdrTestsAndTherapy.Read AndAlso rdrAdminInfo.Read AndAlso rdrEOR.Read AndAlso rdrFirstCourse.Read Then
                For idx = 0 To objAbstract.Rows.Count - 1
                    strFieldName = CType(objAbstract.Rows(idx)("FieldName"), String)
                    intAbstractTable = CType(objAbstract.Rows(idx)("FieldAbstractTable"), Integer)

                    Select Case intAbstractTable
                        Case 1
                            strValue = IIf(IsDBNull(rdrTSR.Item(strFieldName)), String.Empty, rdrTSR.Item(strFieldName))
                        Case 2
                            strValue = IIf(IsDBNull(rdrTestsAndTherapy.Item(strFieldName)), String.Empty, rdrTestsAndTherapy.Item(strFieldName))
                        Case 4
                            strValue = IIf(IsDBNull(rdrAdminInfo.Item(strFieldName)), String.Empty, rdrAdminInfo.Item(strFieldName))
                        Case 8
                            strValue = IIf(IsDBNull(rdrEOR.Item(strFieldName)), String.Empty, rdrEOR.Item(strFieldName))
                        Case 16
                            strValue = IIf(IsDBNull(rdrFirstCourse.Item(strFieldName)), String.Empty, rdrFirstCourse.Item(strFieldName))
                        Case 31
                            strValue = IIf(IsDBNull(rdrTSR.Item(strFieldName)), String.Empty, rdrTSR.Item(strFieldName))
                            strValue = IIf(IsDBNull(rdrTestsAndTherapy.Item(strFieldName)), String.Empty, rdrTestsAndTherapy.Item(strFieldName))
                            strValue = IIf(IsDBNull(rdrAdminInfo.Item(strFieldName)), String.Empty, rdrAdminInfo.Item(strFieldName))
                            strValue = IIf(IsDBNull(rdrEOR.Item(strFieldName)), String.Empty, rdrEOR.Item(strFieldName))
                            strValue = IIf(IsDBNull(rdrFirstCourse.Item(strFieldName)), String.Empty, rdrFirstCourse.Item(strFieldName))
                    End Select

                    Select Case strFieldName.ToUpper
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If strValue <> String.Empty Then
                                strValue = ConvertDateFormatToNAACCRFormat(strValue)
                            End If
                    End Select
                    objAbstract.Rows(idx)("FieldValue") = strValue
                Next
            End If
        Catch exAbstract As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetAuditForEdits", exAbstract.Message, True)
            Throw exAbstract
        Finally
            If rdrTSR IsNot Nothing Then rdrTSR.Close()
            If rdrTestsAndTherapy IsNot Nothing Then rdrTestsAndTherapy.Close()
            If rdrAdminInfo IsNot Nothing Then rdrAdminInfo.Close()
            If rdrEOR IsNot Nothing Then rdrEOR.Close()
            If rdrFirstCourse IsNot Nothing Then rdrFirstCourse.Close()
            'clean up
            cmdTSR.Dispose()
            cmdTestsAndTherapy.Dispose()
            cmdAdminInfo.Dispose()
            cmdEOR.Dispose()
            cmdFirstCourse.Dispose()
        End Try
    End Sub
End Class
