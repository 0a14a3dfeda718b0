Imports System.Data.OleDb
Imports System.IO.File
Imports AbstractPlus.Entities
Imports AbstractPlus.Logger
Imports AbstractPlus.Utility
Imports AbstractPlus.Entities.DataStructureManager

Partial Public Class DBManager

    Public Sub GetAbstractForExport(ByVal lAbsRefID As Long, ByRef objAbstract As DataRow, ByVal objEDT As DataTable)

        Dim cmdAbstractA As OleDbCommand = New OleDbCommand(String.Format("SELECT * FROM Abstracts WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAbstractB As OleDbCommand = New OleDbCommand(String.Format("SELECT * FROM Abstracts_2 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAbstractC As OleDbCommand = New OleDbCommand(String.Format("SELECT * FROM Abstracts_3 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAbstractD As OleDbCommand = New OleDbCommand(String.Format("SELECT * FROM Abstracts_4 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAbstractE As OleDbCommand = New OleDbCommand(String.Format("SELECT * FROM Abstracts_5 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)

        Dim i As Integer
        Dim rstValue As String = String.Empty
        Dim rstCol As String
        Dim rstTable As Integer
        Dim rstrA As OleDbDataReader = Nothing
        Dim rstrB As OleDbDataReader = Nothing
        Dim rstrC As OleDbDataReader = Nothing
        Dim rstrD As OleDbDataReader = Nothing
        Dim rstrE As OleDbDataReader = Nothing

        Try
            rstrA = cmdAbstractA.ExecuteReader()
            rstrB = cmdAbstractB.ExecuteReader()
            rstrC = cmdAbstractC.ExecuteReader()
            rstrD = cmdAbstractD.ExecuteReader()
            rstrE = cmdAbstractE.ExecuteReader()

            If rstrA.Read() AndAlso rstrB.Read() AndAlso rstrC.Read() AndAlso rstrD.Read() AndAlso rstrE.Read() Then

                For i = 0 To objEDT.Rows.Count - 1

                    rstCol = CStr(objEDT.Rows(i)("FieldName"))
                    rstTable = CInt(objEDT.Rows(i)("FieldAbstractTable"))

                    Select Case rstTable
                        Case enumAbstractTable.Abstract
                            rstValue = IIf(IsDBNull(rstrA(rstCol)), String.Empty, rstrA(rstCol))
                        Case enumAbstractTable.Abstract_2
                            rstValue = IIf(IsDBNull(rstrB(rstCol)), String.Empty, rstrB(rstCol))
                        Case enumAbstractTable.Abstract_3
                            rstValue = IIf(IsDBNull(rstrC(rstCol)), String.Empty, rstrC(rstCol))
                        Case enumAbstractTable.Abstract_4
                            rstValue = IIf(IsDBNull(rstrD(rstCol)), String.Empty, rstrD(rstCol))
                        Case enumAbstractTable.Abstract_5
                            rstValue = IIf(IsDBNull(rstrE(rstCol)), String.Empty, rstrE(rstCol))
                        Case 31 ' Multiple Tables 1 2 4 8 16
                            rstValue = IIf(IsDBNull(rstrA(rstCol)), String.Empty, rstrA(rstCol))
                            rstValue = IIf(IsDBNull(rstrB(rstCol)), String.Empty, rstrB(rstCol))
                            rstValue = IIf(IsDBNull(rstrC(rstCol)), String.Empty, rstrC(rstCol))
                            rstValue = IIf(IsDBNull(rstrD(rstCol)), String.Empty, rstrD(rstCol))
                            rstValue = IIf(IsDBNull(rstrE(rstCol)), String.Empty, rstrE(rstCol))
                    End Select

                    Select Case rstCol.ToUpper()
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If rstValue <> String.Empty Then
                                rstValue = ConvertDateFormatToNAACCRFormat(rstValue)
                            End If
                    End Select

                    objAbstract(rstCol) = rstValue
                Next

                objAbstract("AbsRefID") = lAbsRefID

            End If

        Catch ex As Exception
            Log.Write("Problem occurred in GetAbstractForExport", ex.Message, True)
            Throw ex
        Finally
            If rstrA IsNot Nothing Then rstrA.Close()
            If rstrB IsNot Nothing Then rstrB.Close()
            If rstrC IsNot Nothing Then rstrC.Close()
            If rstrD IsNot Nothing Then rstrD.Close()
            If rstrE IsNot Nothing Then rstrE.Close()

            cmdAbstractA.Dispose()
            cmdAbstractB.Dispose()
            cmdAbstractC.Dispose()
            cmdAbstractD.Dispose()
            cmdAbstractE.Dispose()
        End Try

    End Sub


    Public Sub GetAbstractForEdits(ByVal lAbsRefID As Long, ByRef objAbstract As DataTable)

        Dim cmdAbstractA As OleDbCommand = New OleDbCommand(String.Format("SELECT * FROM Abstracts WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAbstractB As OleDbCommand = New OleDbCommand(String.Format("SELECT * FROM Abstracts_2 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAbstractC As OleDbCommand = New OleDbCommand(String.Format("SELECT * FROM Abstracts_3 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAbstractD As OleDbCommand = New OleDbCommand(String.Format("SELECT * FROM Abstracts_4 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAbstractE As OleDbCommand = New OleDbCommand(String.Format("SELECT * FROM Abstracts_5 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)

        Dim i As Integer
        Dim rstValue As String = String.Empty
        Dim rstCol As String
        Dim rstTable As Integer
        Dim rstrA As OleDbDataReader = Nothing
        Dim rstrB As OleDbDataReader = Nothing
        Dim rstrC As OleDbDataReader = Nothing
        Dim rstrD As OleDbDataReader = Nothing
        Dim rstrE As OleDbDataReader = Nothing

        Try
            rstrA = cmdAbstractA.ExecuteReader()
            rstrB = cmdAbstractB.ExecuteReader()
            rstrC = cmdAbstractC.ExecuteReader()
            rstrD = cmdAbstractD.ExecuteReader()
            rstrE = cmdAbstractE.ExecuteReader()

            If rstrA.Read() AndAlso rstrB.Read() AndAlso rstrC.Read() AndAlso rstrD.Read() AndAlso rstrE.Read() Then

                For i = 0 To objAbstract.Rows.Count - 1

                    rstCol = CStr(objAbstract.Rows(i)("FieldName"))
                    rstTable = CInt(objAbstract.Rows(i)("FieldAbstractTable"))

                    Select Case rstTable
                        Case enumAbstractTable.Abstract
                            rstValue = IIf(IsDBNull(rstrA(rstCol)), String.Empty, rstrA(rstCol))
                        Case enumAbstractTable.Abstract_2
                            rstValue = IIf(IsDBNull(rstrB(rstCol)), String.Empty, rstrB(rstCol))
                        Case enumAbstractTable.Abstract_3
                            rstValue = IIf(IsDBNull(rstrC(rstCol)), String.Empty, rstrC(rstCol))
                        Case enumAbstractTable.Abstract_4
                            rstValue = IIf(IsDBNull(rstrD(rstCol)), String.Empty, rstrD(rstCol))
                        Case enumAbstractTable.Abstract_5
                            rstValue = IIf(IsDBNull(rstrE(rstCol)), String.Empty, rstrE(rstCol))
                        Case 31 ' Multiple Tables 1 2 4 8 16
                            rstValue = IIf(IsDBNull(rstrA(rstCol)), String.Empty, rstrA(rstCol))
                            rstValue = IIf(IsDBNull(rstrB(rstCol)), String.Empty, rstrB(rstCol))
                            rstValue = IIf(IsDBNull(rstrC(rstCol)), String.Empty, rstrC(rstCol))
                            rstValue = IIf(IsDBNull(rstrD(rstCol)), String.Empty, rstrD(rstCol))
                            rstValue = IIf(IsDBNull(rstrE(rstCol)), String.Empty, rstrE(rstCol))
                    End Select

                    Select Case rstCol.ToUpper()
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If rstValue <> String.Empty Then
                                rstValue = ConvertDateFormatToNAACCRFormat(rstValue)
                            End If
                    End Select

                    objAbstract.Rows(i)("FieldValue") = rstValue

                Next

            End If

        Catch ex As Exception
            Log.Write("Problem occurred in GetAbstractForEdits", ex.Message, True)
            Throw ex
        Finally
            If rstrA IsNot Nothing Then rstrA.Close()
            If rstrB IsNot Nothing Then rstrB.Close()
            If rstrC IsNot Nothing Then rstrC.Close()
            If rstrD IsNot Nothing Then rstrD.Close()
            If rstrE IsNot Nothing Then rstrE.Close()

            cmdAbstractA.Dispose()
            cmdAbstractB.Dispose()
            cmdAbstractC.Dispose()
            cmdAbstractD.Dispose()
            cmdAbstractE.Dispose()
        End Try

    End Sub

    Public Function ReadAuditsForExport(ByVal sWhere As String, Optional ByVal sOrderBy As String = "") As DataTable

        Dim objData As DataTable = New DataTable()
        Dim objDA As OleDbDataAdapter = New OleDbDataAdapter()
        Dim objCmd As OleDbCommand = New OleDbCommand() With {.Connection = _conAbsPlus}

        Try

            If sOrderBy <> String.Empty And sWhere <> String.Empty Then
                objCmd.CommandText = String.Format("SELECT Audit.AbsRefID FROM Audit, Audit_2, Audit_3, Audit_4, Audit_5 WHERE Audit.AbsRefID = Audit_2.AbsRefID " & _
                                                    "AND Audit.AbsRefID = Audit_3.AbsRefID AND Audit.AbsRefID = Audit_4.AbsRefID AND Audit.AbsRefID = Audit_5.AbsRefID AND {0} ORDER BY {1}", sWhere, sOrderBy)
            ElseIf sOrderBy <> String.Empty And sWhere = String.Empty Then
                objCmd.CommandText = String.Format("SELECT Audit.AbsRefID FROM Audit, Audit_2, Audit_3, Audit_4, Audit_5 WHERE Audit.AbsRefID = Audit_2.AbsRefID " & _
                                                    "AND Audit.AbsRefID = Audit_3.AbsRefID AND Audit.AbsRefID = Audit_4.AbsRefID AND Audit.AbsRefID = Audit_5.AbsRefID ORDER BY {0}", sOrderBy)
            ElseIf sWhere <> String.Empty And sOrderBy = String.Empty Then
                objCmd.CommandText = String.Format("SELECT Audit.AbsRefID FROM Audit, Audit_2, Audit_3, Audit_4, Audit_5 WHERE Audit.AbsRefID = Audit_2.AbsRefID " & _
                                                    "AND Audit.AbsRefID = Audit_3.AbsRefID AND Audit.AbsRefID = Audit_4.AbsRefID AND Audit.AbsRefID = Audit_5.AbsRefID AND {0}", sWhere)
            Else
                objCmd.CommandText = "SELECT Audit.AbsRefID FROM Audit"
            End If

            objDA.SelectCommand = objCmd
            objDA.Fill(objData)

            Return objData

        Catch ex As Exception
            Throw ex
        Finally
            objData.Dispose()
            objDA.Dispose()
            objCmd.Dispose()
        End Try

    End Function

    Public Function ReadAuditsForPrint(ByVal sWhere As String) As DataTable

        Dim objData As DataTable = New DataTable()
        Dim objDA As OleDbDataAdapter = New OleDbDataAdapter()
        Dim objCmd As OleDbCommand = New OleDbCommand() With {.Connection = _conAbsPlus}

        Try

            objCmd.CommandText = String.Format("SELECT AbsRefID FROM Audit {0}", sWhere)

            objDA.SelectCommand = objCmd
            objDA.Fill(objData)

            Return objData

        Catch ex As Exception
            Throw ex
        Finally
            objData.Dispose()
            objDA.Dispose()
            objCmd.Dispose()
        End Try

    End Function

    Public Function ReadTumorsForPrint(ByVal sWhere As String) As DataTable

        Dim objData As DataTable = New DataTable()
        Dim objDA As OleDbDataAdapter = New OleDbDataAdapter()
        Dim objCmd As OleDbCommand = New OleDbCommand() With {.Connection = _conAbsPlus}

        Try

            objCmd.CommandText = String.Format("SELECT AbsRefID FROM Abstracts {0}", sWhere)

            objDA.SelectCommand = objCmd
            objDA.Fill(objData)

            Return objData

        Catch ex As Exception
            Throw ex
        Finally
            objData.Dispose()
            objDA.Dispose()
            objCmd.Dispose()
        End Try

    End Function

    Public Sub GetAuditForExport(ByVal lAbsRefID As Long, ByRef objAbstract As DataTable)

        Dim i As Integer
        Dim rstValue As String = String.Empty
        Dim rstCol As String
        Dim rstTable As Integer
        Dim cmdAuditA As OleDbCommand = New OleDbCommand(String.Format("SELECT *  FROM Audit WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAuditB As OleDbCommand = New OleDbCommand(String.Format("SELECT *  FROM Audit_2 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAuditC As OleDbCommand = New OleDbCommand(String.Format("SELECT *  FROM Audit_3 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAuditD As OleDbCommand = New OleDbCommand(String.Format("SELECT *  FROM Audit_4 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAuditE As OleDbCommand = New OleDbCommand(String.Format("SELECT *  FROM Audit_5 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim rstrA As OleDbDataReader = Nothing
        Dim rstrB As OleDbDataReader = Nothing
        Dim rstrC As OleDbDataReader = Nothing
        Dim rstrD As OleDbDataReader = Nothing
        Dim rstrE As OleDbDataReader = Nothing

        Try
            rstrA = cmdAuditA.ExecuteReader()
            rstrB = cmdAuditB.ExecuteReader()
            rstrC = cmdAuditC.ExecuteReader()
            rstrD = cmdAuditD.ExecuteReader()
            rstrE = cmdAuditE.ExecuteReader()

            If rstrA.Read() AndAlso rstrB.Read() AndAlso rstrC.Read() AndAlso rstrD.Read() AndAlso rstrE.Read() Then

                For i = 0 To objAbstract.Rows.Count - 1

                    rstCol = objAbstract.Rows(i)("FieldName")
                    rstTable = objAbstract.Rows(i)("FieldAbstractTable")

                    Select Case rstTable
                        Case enumAbstractTable.Abstract
                            rstValue = IIf(IsDBNull(rstrA(rstCol)), String.Empty, rstrA(rstCol))
                        Case enumAbstractTable.Abstract_2
                            rstValue = IIf(IsDBNull(rstrB(rstCol)), String.Empty, rstrB(rstCol))
                        Case enumAbstractTable.Abstract_3
                            rstValue = IIf(IsDBNull(rstrC(rstCol)), String.Empty, rstrC(rstCol))
                        Case enumAbstractTable.Abstract_4
                            rstValue = IIf(IsDBNull(rstrD(rstCol)), String.Empty, rstrD(rstCol))
                        Case enumAbstractTable.Abstract_5
                            rstValue = IIf(IsDBNull(rstrE(rstCol)), String.Empty, rstrE(rstCol))
                        Case 31 ' Multiple Tables
                            rstValue = IIf(IsDBNull(rstrA(rstCol)), String.Empty, rstrA(rstCol))
                            rstValue = IIf(IsDBNull(rstrB(rstCol)), String.Empty, rstrB(rstCol))
                            rstValue = IIf(IsDBNull(rstrC(rstCol)), String.Empty, rstrC(rstCol))
                            rstValue = IIf(IsDBNull(rstrD(rstCol)), String.Empty, rstrD(rstCol))
                            rstValue = IIf(IsDBNull(rstrE(rstCol)), String.Empty, rstrE(rstCol))
                    End Select

                    Select Case rstCol.ToUpper()
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If rstValue <> String.Empty Then
                                rstValue = ConvertDateFormatToNAACCRFormat(rstValue)
                            End If
                    End Select

                    objAbstract.Rows(i)("FieldValue") = rstValue
                Next

            End If

        Catch ex As Exception
            Throw ex
        Finally
            If rstrA IsNot Nothing Then rstrA.Close()
            If rstrB IsNot Nothing Then rstrB.Close()
            If rstrC IsNot Nothing Then rstrC.Close()
            If rstrD IsNot Nothing Then rstrD.Close()
            If rstrE IsNot Nothing Then rstrE.Close()

            cmdAuditA.Dispose()
            cmdAuditB.Dispose()
            cmdAuditC.Dispose()
            cmdAuditD.Dispose()
            cmdAuditE.Dispose()
        End Try

    End Sub

End Class
