' Writes and removes abstract records that are spread over five tables, Abstracts and Abstracts_2
' through Abstracts_5, which share one AbsRefID key. SaveNewCaseFinding turns a layout table of
' field names, values and target-table codes into one new row per table inside a single
' transaction, and marks the record as a found case. SaveCaseFinding later updates the
' case-finding columns of an existing Abstracts row, and GetCaseFindingRate reads those same
' CaseFound and CountAsNotReported columns to compute a reporting rate. The delete methods clear
' the five tables in the same order, either for a list of keys or entirely. Every method runs its
' commands on the shared _conAbsPlus connection, which must already be open.
Option Explicit On
Option Infer Off

Imports System.Data.OleDb
Imports System.Windows.Forms
Imports AbstractPlus.Entities

Partial Public Class DBManager

    ''' <summary>
    ''' Builds and inserts one new abstract across all five tables and returns its new AbsRefID, or
    ''' 0 when anything fails. Each row of objNAACCRLayout must supply FieldName, FieldValue,
    ''' FieldAbstractTable, FieldJustify, FieldLength and FieldProtected. The AbsRefID argument is
    ''' overwritten before use, so the returned key always comes from the MAX+1 lookup. Any
    ''' exception rolls back every insert, logs the error, shows a message box and returns 0, so
    ''' callers can treat 0 as failure.
    ''' </summary>
    Public Function SaveNewCaseFinding(ByVal AbsRefID As Long, ByVal objNAACCRLayout As DataTable, ByVal UserID As String,
                                       ByVal istatus As Integer, ByVal sNAACCRVer As String) As Long

        Dim iRow As Integer
        Dim strFieldValue As String
        Dim iAbstractTable As Integer
        Dim strFieldName As String
        Dim strPatFirstName As String = String.Empty
        Dim strPatLastName As String = String.Empty
        Dim strHistTypeICDO3 As String = String.Empty
        Dim strHistTypeICDO2 As String = String.Empty
        Dim strPrimSite3 As String = String.Empty
        Dim objOleTrans As OleDbTransaction
        ' The key lookup and all five inserts share this ReadCommitted transaction, so either
        ' every table gets its row or none does.
        objOleTrans = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)
        Dim olecmd As New OleDbCommand("SELECT MAX(AbsRefID) FROM Abstracts", _conAbsPlus, objOleTrans)
        Dim objMaxID As Object = olecmd.ExecuteScalar()
        ' An empty Abstracts table makes MAX return DBNull, which becomes 0, so the first abstract
        ' gets key 1.
        AbsRefID = If(IsDBNull(objMaxID) OrElse objMaxID Is Nothing, 0L, CLng(objMaxID))
        AbsRefID += 1

        ' The WHERE 1=2 filter returns no rows but still loads each table's column schema, which
        ' NewRow needs for every column and the command builders need to generate INSERT
        ' statements.
        Dim adpAbstracts1 As New OleDbDataAdapter("SELECT * FROM Abstracts WHERE 1=2", _conAbsPlus)
        Dim adpAbstracts2 As New OleDbDataAdapter("SELECT * FROM Abstracts_2 WHERE 1=2", _conAbsPlus)
        Dim adpAbstracts3 As New OleDbDataAdapter("SELECT * FROM Abstracts_3 WHERE 1=2", _conAbsPlus)
        Dim adpAbstracts4 As New OleDbDataAdapter("SELECT * FROM Abstracts_4 WHERE 1=2", _conAbsPlus)
        Dim adpAbstracts5 As New OleDbDataAdapter("SELECT * FROM Abstracts_5 WHERE 1=2", _conAbsPlus)
        Dim cmdAbstracts1 As New OleDbCommandBuilder(adpAbstracts1)
        Dim cmdAbstracts2 As New OleDbCommandBuilder(adpAbstracts2)
        Dim cmdAbstracts3 As New OleDbCommandBuilder(adpAbstracts3)
        Dim cmdAbstracts4 As New OleDbCommandBuilder(adpAbstracts4)
        Dim cmdAbstracts5 As New OleDbCommandBuilder(adpAbstracts5)

        ' OleDb will not run a command on a connection that has a pending transaction unless the
        ' command is enlisted in it, so both the select and the generated insert commands are
        ' attached here.
        adpAbstracts1.SelectCommand.Transaction = objOleTrans
        adpAbstracts2.SelectCommand.Transaction = objOleTrans
        adpAbstracts3.SelectCommand.Transaction = objOleTrans
        adpAbstracts4.SelectCommand.Transaction = objOleTrans
        adpAbstracts5.SelectCommand.Transaction = objOleTrans
        cmdAbstracts1.GetInsertCommand.Transaction = objOleTrans
        cmdAbstracts2.GetInsertCommand.Transaction = objOleTrans
        cmdAbstracts3.GetInsertCommand.Transaction = objOleTrans
        cmdAbstracts4.GetInsertCommand.Transaction = objOleTrans
        cmdAbstracts5.GetInsertCommand.Transaction = objOleTrans

        Dim datAbstracts1 As New DataTable
        Dim datAbstracts2 As New DataTable
        Dim datAbstracts3 As New DataTable
        Dim datAbstracts4 As New DataTable
        Dim datAbstracts5 As New DataTable

        Try

            adpAbstracts1.Fill(datAbstracts1)
            adpAbstracts2.Fill(datAbstracts2)
            adpAbstracts3.Fill(datAbstracts3)
            adpAbstracts4.Fill(datAbstracts4)
            adpAbstracts5.Fill(datAbstracts5)

            Dim drAbstracts1 As DataRow = datAbstracts1.NewRow
            Dim drAbstracts2 As DataRow = datAbstracts2.NewRow
            Dim drAbstracts3 As DataRow = datAbstracts3.NewRow
            Dim drAbstracts4 As DataRow = datAbstracts4.NewRow
            Dim drAbstracts5 As DataRow = datAbstracts5.NewRow

            ' All five rows are kept in edit mode while the layout loop fills them and are closed
            ' together before they are added to their tables.
            drAbstracts1.BeginEdit()
            drAbstracts2.BeginEdit()
            drAbstracts3.BeginEdit()
            drAbstracts4.BeginEdit()
            drAbstracts5.BeginEdit()

            For iRow = 0 To objNAACCRLayout.Rows.Count - 1
                ' Field names are upper-cased so the later Select Case matches and column lookups
                ' do not depend on the layout's casing.
                strFieldName = objNAACCRLayout.Rows(iRow).Item("FieldName").ToString().ToUpper()
                ' A DBNull value becomes an empty string, so the padding and trimming below always
                ' work on a string.
                strFieldValue = IIf(IsDBNull(objNAACCRLayout.Rows(iRow).Item("FieldValue")),
                                    String.Empty,
                                    objNAACCRLayout.Rows(iRow).Item("FieldValue"))
                iAbstractTable = objNAACCRLayout.Rows(iRow).Item("FieldAbstractTable")

                Select Case strFieldName.ToUpper()
                    Case "FIRSTNAME"
                        strPatFirstName = strFieldValue
                    Case "LASTNAME"
                        strPatLastName = strFieldValue
                    Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                        ''Incoming dates have the form of YYYYMMDD, here they need to be mm/dd/yyyy
                        If strFieldValue <> String.Empty Then
                            ' Reorders an eight-character YYYYMMDD value into MM/DD/YYYY by taking
                            ' characters 5–6, then 7–8, then 1–4. A non-empty value shorter than
                            ' eight characters makes Substring throw, which rolls back the whole
                            ' save.
                            strFieldValue = String.Format("{0}/{1}/{2}", strFieldValue.Substring(4, 2), strFieldValue.Substring(6, 2), strFieldValue.Substring(0, 4))
                        End If
                End Select

                ' A FieldJustify of "R" left-pads the trimmed value with spaces to FieldLength, so
                ' "12" with length 5 becomes three spaces plus "12". "Y" left-pads with zeros
                ' instead, so "7" with length 3 becomes "007", and an empty value is left empty. A
                ' trimmed value longer than FieldLength gives Space or StrDup a negative count,
                ' which throws and rolls back the save.
                If Not IsDBNull(objNAACCRLayout.Rows(iRow).Item("FieldJustify")) Then
                    If objNAACCRLayout.Rows(iRow).Item("FieldJustify") = "R" Then
                        strFieldValue = Space(objNAACCRLayout.Rows(iRow).Item("FieldLength") - strFieldValue.Trim().Length) & strFieldValue.Trim()
                    End If

                    If objNAACCRLayout.Rows(iRow).Item("FieldJustify") = "Y" AndAlso strFieldValue.Trim().Length > 0 Then
                        strFieldValue = StrDup(objNAACCRLayout.Rows(iRow).Item("FieldLength") - strFieldValue.Trim().Length, "0") & strFieldValue.Trim()
                    End If
                End If

                ' The table code is a bit flag: 1, 2, 4, 8 and 16 select Abstracts through
                ' Abstracts_5, and 31 (1+2+4+8+16) marks the key column, which receives the new
                ' AbsRefID in all five rows. Any other code drops the field.
                Select Case iAbstractTable
                    Case 1
                        ' The histology and primary site values are captured here because they
                        ' feed the recode computation after the loop.
                        If strFieldName = "HISTTYPEICDO3" Then strHistTypeICDO3 = strFieldValue
                        If strFieldName = "HISTTYPEICDO2" Then strHistTypeICDO2 = strFieldValue
                        If strFieldName = "PSITE" Then strPrimSite3 = strFieldValue

                        ' PROJECT columns are stored as integers: a blank value becomes 0 and
                        ' anything else goes through CInt, so a non-numeric project value throws.
                        ' Other fields lose only trailing spaces, so padding added on the left for
                        ' right-justified fields is kept.
                        If ((strFieldName.IndexOf("PROJECT") >= 0) And (strFieldValue.Trim() = String.Empty)) Then
                            drAbstracts1.Item(strFieldName) = 0
                        ElseIf strFieldName.IndexOf("PROJECT") >= 0 Then
                            drAbstracts1.Item(strFieldName) = CInt(strFieldValue)
                        Else
                            drAbstracts1.Item(strFieldName) = strFieldValue.TrimEnd(" ")
                        End If
                    Case 2
                        drAbstracts2.Item(strFieldName) = strFieldValue.TrimEnd(" ")
                        drAbstracts2.Item(strFieldName) = strFieldValue.TrimEnd(" ")
                        ' Each CSSSF field also sets its matching Flag column from FieldProtected.
                        ' CBool followed by CInt stores a protected field as -1 and an unprotected
                        ' one as 0.
                        Select Case strFieldName.ToUpper()
                            Case "CSSSF1"
                                drAbstracts2.Item("CSSSF1Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF2"
                                drAbstracts2.Item("CSSSF2Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF3"
                                drAbstracts2.Item("CSSSF3Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF4"
                                drAbstracts2.Item("CSSSF4Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF5"
                                drAbstracts2.Item("CSSSF5Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF6"
                                drAbstracts2.Item("CSSSF6Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF7"
                                drAbstracts2.Item("CSSSF7Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF8"
                                drAbstracts2.Item("CSSSF8Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF9"
                                drAbstracts2.Item("CSSSF9Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF10"
                                drAbstracts2.Item("CSSSF10Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF11"
                                drAbstracts2.Item("CSSSF11Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF12"
                                drAbstracts2.Item("CSSSF12Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF13"
                                drAbstracts2.Item("CSSSF13Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF14"
                                drAbstracts2.Item("CSSSF14Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF15"
                                drAbstracts2.Item("CSSSF15Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF16"
                                drAbstracts2.Item("CSSSF16Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF17"
                                drAbstracts2.Item("CSSSF17Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF18"
                                drAbstracts2.Item("CSSSF18Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF19"
                                drAbstracts2.Item("CSSSF19Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF20"
                                drAbstracts2.Item("CSSSF20Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF21"
                                drAbstracts2.Item("CSSSF21Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF22"
                                drAbstracts2.Item("CSSSF22Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF23"
                                drAbstracts2.Item("CSSSF23Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF24"
                                drAbstracts2.Item("CSSSF24Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                            Case "CSSSF25"
                                drAbstracts2.Item("CSSSF25Flag") = CInt(CBool(objNAACCRLayout.Rows(iRow).Item("FieldProtected")))
                        End Select

                    Case 4
                        drAbstracts3.Item(strFieldName) = strFieldValue.TrimEnd(" ")
                    Case 8
                        drAbstracts4.Item(strFieldName) = strFieldValue.TrimEnd(" ")
                    Case 16
                        drAbstracts5.Item(strFieldName) = strFieldValue.TrimEnd(" ")
                    Case 31
                        drAbstracts1.Item(strFieldName) = AbsRefID
                        drAbstracts2.Item(strFieldName) = AbsRefID
                        drAbstracts3.Item(strFieldName) = AbsRefID
                        drAbstracts4.Item(strFieldName) = AbsRefID
                        drAbstracts5.Item(strFieldName) = AbsRefID
                End Select
            Next

            ' Stamps Abstracts_3 with today's date in yyyyMMdd form as its last-change date.
            drAbstracts3.Item("DateLastChgd") = Format(Today(), "yyyyMMdd")

            ' Builds the display name as "Last, First" from the trimmed name fields, so two
            ' missing names give ", ".
            drAbstracts1.Item("NameX") = String.Format("{0}, {1}", strPatLastName.Trim(), strPatFirstName.Trim())
            ' Set after the loop, so the current time replaces any DateCreated value the layout
            ' wrote into this row.
            drAbstracts1.Item("DateCreated") = Date.Now()
            drAbstracts1.Item("Completed") = istatus
            ' The completion date is filled only for the two completed statuses and stays unset
            ' for any other status.
            Select Case istatus
                Case AbstractStatus.Completed, AbstractStatus.CompletedButReadyToPrint
                    drAbstracts1.Item("DtCaseComp") = Format(Today(), "yyyyMMdd")
            End Select

            'Auto populating the vendor name
            If App.AutoFillVendor = True Then
                ' Produces "AP " followed by the running application's version parts joined with
                ' dots.
                drAbstracts2.Item("VendorName") = "AP " & String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor,
                                                My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)
            End If

            Dim recodes As New InterOp.Recodes With {
                .HistologyICDO3 = strHistTypeICDO3,
                .HistologyICDO2 = strHistTypeICDO2,
                .Site = strPrimSite3
                }

            ' Compute has to run before the three recode properties are read into the grpSite
            ' columns.
            recodes.Compute()

            drAbstracts1.Item("grpSite3") = recodes.Recode
            drAbstracts1.Item("grpSite2") = recodes.SubAggregateRecode
            drAbstracts1.Item("grpSite1") = recodes.AggregateRecode

            ' CaseFound "2" together with CountAsNotReported 1 is exactly the combination
            ' GetCaseFindingRate counts in its grand total but not as reported.
            drAbstracts1.Item("CaseFound") = "2"
            drAbstracts1.Item("CaseSource") = String.Empty
            drAbstracts1.Item("CountAsNotReported") = 1
            ' A Nothing UserID compares equal to String.Empty in Visual Basic, so the abstractor
            ' column stays unset for both.
            If UserID <> String.Empty Then
                drAbstracts1.Item("abstractor") = UserID
            End If
            drAbstracts2.Item("RecType") = "A"
            drAbstracts2.Item("NAACCRRecVer") = sNAACCRVer

            drAbstracts1.EndEdit()
            drAbstracts2.EndEdit()
            drAbstracts3.EndEdit()
            drAbstracts4.EndEdit()
            drAbstracts5.EndEdit()

            ' Adding the finished rows marks them as Added, so each Update issues one INSERT
            ' through the builder's command before the commit.
            datAbstracts1.Rows.Add(drAbstracts1)
            datAbstracts2.Rows.Add(drAbstracts2)
            datAbstracts3.Rows.Add(drAbstracts3)
            datAbstracts4.Rows.Add(drAbstracts4)
            datAbstracts5.Rows.Add(drAbstracts5)
            adpAbstracts1.Update(datAbstracts1)
            adpAbstracts2.Update(datAbstracts2)
            adpAbstracts3.Update(datAbstracts3)
            adpAbstracts4.Update(datAbstracts4)
            adpAbstracts5.Update(datAbstracts5)
            objOleTrans.Commit()
            Return AbsRefID

        Catch ex As Exception
            objOleTrans.Rollback()
            Logger.Log.Write("Problem occured in DBManager.SaveNewCaseFinding", ex.Message, True)
            MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle,
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return 0
        Finally
            datAbstracts1.Dispose()
            datAbstracts2.Dispose()
            datAbstracts3.Dispose()
            datAbstracts4.Dispose()
            datAbstracts5.Dispose()

            adpAbstracts1.Dispose()
            adpAbstracts2.Dispose()
            adpAbstracts3.Dispose()
            adpAbstracts4.Dispose()
            adpAbstracts5.Dispose()
            olecmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Updates the case-finding fields of one existing Abstracts row. The numeric arguments are
    ''' formatted directly into the SQL, while the three text values go through parameters, and a
    ''' Nothing string is stored as an empty string. Errors are logged and rethrown to the caller.
    ''' </summary>
    Public Sub SaveCaseFinding(ByVal AbsRefID As Long,
                               ByVal iCaseFound As Integer,
                               ByVal strCaseSource As String,
                               ByVal sAuditComment As String,
                               ByVal sRecComment As String,
                               ByVal iCountCase As Integer)

        Dim objOleCmd As New OleDbCommand(String.Format("UPDATE Abstracts SET CaseFound = {0}, CaseSource = ?, AuditorComment = ?,ReconcileComment = ?, CountAsNotReported = {1} WHERE AbsRefID = {2}",
                                                        iCaseFound, iCountCase, AbsRefID),
                                          _conAbsPlus)
        ' OleDb binds parameters by position, not by name, so these three must be added in the
        ' same order as the ? markers in the statement.
        objOleCmd.Parameters.AddWithValue("@CaseSource", If(strCaseSource, String.Empty))
        objOleCmd.Parameters.AddWithValue("@AuditorComment", If(sAuditComment, String.Empty))
        objOleCmd.Parameters.AddWithValue("@ReconcileComment", If(sRecComment, String.Empty))
        Try
            objOleCmd.ExecuteNonQuery()

        Catch ex As Exception
            Logger.Log.Write("Problem occured in DBManager.SaveCaseFinding", ex.Message, True)
            Throw
        Finally
            objOleCmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns a one-row table holding GrandTotal, Reported and Percentage. GrandTotal counts rows
    ''' with CaseFound 1 plus rows with CaseFound 2 that have CountAsNotReported 1, and Reported
    ''' counts only CaseFound 1. For example, three CaseFound 1 rows and one counted CaseFound 2 row
    ''' give 4, 3 and 0.75.
    ''' </summary>
    Public Function GetCaseFindingRate() As DataTable

        Dim objOleComand As New OleDbCommand("SELECT Count(*) AS GrandTotal FROM Abstracts WHERE(CaseFound = 1 Or (CaseFound = 2 AND CountAsNotReported = 1))",
                                             _conAbsPlus)
        Dim objOleAdapter As New OleDbDataAdapter(objOleComand)
        Dim objDataTable As New DataTable

        Try
            ' The first count acts as a guard: when it is 0, no percentage is computed, which
            ' avoids dividing by zero, and the returned table has no columns or rows.
            If objOleComand.ExecuteScalar() > 0 Then
                ' The adapter wraps this same command object, so changing CommandText here changes
                ' what Fill runs. Percentage divides the two aliased counts within the same query.
                objOleComand.CommandText = "SELECT COUNT(*) AS GrandTotal, (SELECT COUNT(AbsRefID) FROM Abstracts WHERE CaseFound = 1 ) AS Reported, (Reported/GrandTotal) As Percentage FROM Abstracts WHERE(CaseFound = 1 Or (CaseFound = 2 AND CountAsNotReported = 1))"
                objOleAdapter.Fill(objDataTable)
            End If
            Return (objDataTable)

        Catch ex As Exception
            Logger.Log.Write("Problem occured in DBManager.GetCaseFindingRate", ex.Message, True)
            Throw
        Finally
            objDataTable.Dispose()
            objOleAdapter.Dispose()
            objOleComand.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' method to delete an abstract by Abstract Reference ID.
    ''' </summary>
    ''' <param name="strAbsRefID">The abstract unique identifier.</param>
    Public Sub DeleteAbstract(ByVal strAbsRefID As String)
        ' Blank or whitespace-only input, and Nothing, which Trim turns into an empty string,
        ' return without running any statement.
        If Trim(strAbsRefID) = String.Empty Then Exit Sub
        ' The argument is inserted as-is into an IN list, so it may be a single key or a
        ' comma-separated list such as "12,15", which removes both abstracts from each of the five
        ' tables.
        Dim objOleCmd As New OleDbCommand(String.Format("DELETE FROM Abstracts WHERE AbsRefID IN ({0})", strAbsRefID), _conAbsPlus)

        Try
            ' The five deletes run one after another without a transaction, so if a later
            ' statement throws, the rows already removed from earlier tables stay deleted.
            objOleCmd.ExecuteNonQuery()

            objOleCmd.CommandText = String.Format("DELETE FROM Abstracts_2 WHERE AbsRefID IN ({0})", strAbsRefID)
            objOleCmd.ExecuteNonQuery()

            objOleCmd.CommandText = String.Format("DELETE FROM Abstracts_3 WHERE AbsRefID IN ({0})", strAbsRefID)
            objOleCmd.ExecuteNonQuery()

            objOleCmd.CommandText = String.Format("DELETE FROM Abstracts_4 WHERE AbsRefID IN ({0})", strAbsRefID)
            objOleCmd.ExecuteNonQuery()

            objOleCmd.CommandText = String.Format("DELETE FROM Abstracts_5 WHERE AbsRefID IN ({0})", strAbsRefID)
            objOleCmd.ExecuteNonQuery()
        Catch ex As Exception
            Logger.Log.Write("Problem occured in DBManager.DeleteAbstract", ex.Message, True)
            Throw
        Finally
            objOleCmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' method to delete all abstracts.
    ''' </summary>
    Public Sub DeleteAbstracts()
        ' Empties all five abstract tables in the same order as DeleteAbstract, using the DELETE *
        ' form accepted by the Access database engine. Unlike the other methods, it rethrows
        ' errors without logging them.
        Dim objOleCmd As New OleDbCommand("DELETE * FROM Abstracts ", _conAbsPlus)

        Try
            objOleCmd.ExecuteNonQuery()

            objOleCmd.CommandText = "DELETE * FROM Abstracts_2 "
            objOleCmd.ExecuteNonQuery()

            objOleCmd.CommandText = "DELETE * FROM Abstracts_3 "
            objOleCmd.ExecuteNonQuery()

            objOleCmd.CommandText = "DELETE * FROM Abstracts_4 "
            objOleCmd.ExecuteNonQuery()

            objOleCmd.CommandText = "DELETE * FROM Abstracts_5 "
            objOleCmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            objOleCmd.Dispose()
        End Try
    End Sub

End Class
