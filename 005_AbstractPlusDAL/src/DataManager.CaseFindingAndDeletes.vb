' Creates, updates, reports on and deletes abstract records that span six tables (Abstracts and
' Abstracts_2 through Abstracts_6), all keyed by AbsRefID and reached over the shared _conAbsPlus
' connection. SaveNewCaseFinding takes a layout table of field names, values, target-table codes
' and formatting rules, and builds one new row per table inside a single transaction. It returns
' the new key, or 0 on failure. SaveCaseFinding later updates the case-finding columns of one
' Abstracts row, and GetCaseFindingRate reads those same CaseFound and CountAsNotReported columns
' to report a rate. DeleteAbstract and DeleteAbstracts remove rows from all six tables, either by
' key list or entirely. Every method logs its errors; only SaveNewCaseFinding swallows them and
' shows a message box, while the others rethrow.
Imports System.Windows.Forms

Imports AbstractPlus.Logger
Imports AbstractPlus.InterOp
Imports AbstractPlus.Entities

Partial Public Class DataManager


#Region "AbstractPlus"

#Region "Save"
        ''' <summary>
        ''' Inserts one new abstract split across the six tables and returns its AbsRefID, or 0 if
        ''' anything fails. The incoming AbsRefID argument is always replaced by a freshly computed
        ''' key. Each layout row must supply FieldName, FieldValue, FieldAbstractTable,
        ''' FieldJustify, FieldLength and FieldProtected. FieldName must match a column of the
        ''' target table, or the assignment throws and the whole save rolls back.
        ''' </summary>
        Public Function SaveNewCaseFinding(AbsRefID As Long, objNAACCRLayout As DataTable, UserID As String, istatus As Integer, sNAACCRVer As String) As Long
            Dim strNAACCRFieldName As String = String.Empty
            Dim strNAACCRValue As String
            Dim iNAACCRTable As Integer
            Dim iIterator As Integer

            Dim str1stName As String = String.Empty
            Dim strLastName As String = String.Empty
            Dim strHistICDO3 As String = String.Empty
            Dim strHistICDO2 As String = String.Empty
            Dim strSite As String = String.Empty

            Dim tr As OleDbTransaction
            ' Every command below is enlisted in this transaction, so that the key lookup and all
            ' six inserts commit or roll back together. OleDb rejects a command on this connection
            ' that lacks the pending transaction.
            tr = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)
            Dim cmd As New OleDbCommand("SELECT MAX(AbsRefID) FROM Abstracts", _conAbsPlus, tr)

            Dim objMaxID As Object = cmd.ExecuteScalar()
            ' The new key is the current maximum plus one. An empty table gives a NULL maximum, so
            ' the first abstract gets 1; a maximum of 41 gives 42.
            AbsRefID = If(IsDBNull(objMaxID), 0, CLng(objMaxID))
            AbsRefID = AbsRefID + 1
            ' The condition 1=2 matches no rows, so Fill only loads each table's column schema.
            ' NewRow can then create rows with the right columns, and the command builders can
            ' generate INSERT statements from the same SELECTs.
            Dim da1 As New OleDbDataAdapter("SELECT * FROM Abstracts WHERE 1=2", _conAbsPlus)
            Dim da2 As New OleDbDataAdapter("SELECT * FROM Abstracts_2 WHERE 1=2", _conAbsPlus)
            Dim da3 As New OleDbDataAdapter("SELECT * FROM Abstracts_3 WHERE 1=2", _conAbsPlus)
            Dim da4 As New OleDbDataAdapter("SELECT * FROM Abstracts_4 WHERE 1=2", _conAbsPlus)
            Dim da5 As New OleDbDataAdapter("SELECT * FROM Abstracts_5 WHERE 1=2", _conAbsPlus)
            Dim da6 As New OleDbDataAdapter("SELECT * FROM Abstracts_6 WHERE 1=2", _conAbsPlus)

            Dim cb1 As New OleDbCommandBuilder(da1)
            Dim cb2 As New OleDbCommandBuilder(da2)
            Dim cb3 As New OleDbCommandBuilder(da3)
            Dim cb4 As New OleDbCommandBuilder(da4)
            Dim cb5 As New OleDbCommandBuilder(da5)
            Dim cb6 As New OleDbCommandBuilder(da6)

            da1.SelectCommand.Transaction = tr
            da2.SelectCommand.Transaction = tr
            da3.SelectCommand.Transaction = tr
            da4.SelectCommand.Transaction = tr
            da5.SelectCommand.Transaction = tr
            da6.SelectCommand.Transaction = tr

            ' The builder's INSERT command is the one Update runs later, so it must carry the
            ' transaction too.
            cb1.GetInsertCommand().Transaction = tr
            cb2.GetInsertCommand().Transaction = tr
            cb3.GetInsertCommand().Transaction = tr
            cb4.GetInsertCommand().Transaction = tr
            cb5.GetInsertCommand().Transaction = tr
            cb6.GetInsertCommand().Transaction = tr

            Dim dt1 As New DataTable
            Dim dt2 As New DataTable
            Dim dt3 As New DataTable
            Dim dt4 As New DataTable
            Dim dt5 As New DataTable
            Dim dt6 As New DataTable

            Try
                da1.Fill(dt1)
                da2.Fill(dt2)
                da3.Fill(dt3)
                da4.Fill(dt4)
                da5.Fill(dt5)
                da6.Fill(dt6)

                Dim dr1 As DataRow = dt1.NewRow
                Dim dr2 As DataRow = dt2.NewRow
                Dim dr3 As DataRow = dt3.NewRow
                Dim dr4 As DataRow = dt4.NewRow
                Dim dr5 As DataRow = dt5.NewRow
                Dim dr6 As DataRow = dt6.NewRow

                dr1.BeginEdit()
                dr2.BeginEdit()
                dr3.BeginEdit()
                dr4.BeginEdit()
                dr5.BeginEdit()
                dr6.BeginEdit()

                ' Routes each layout field into one of the six new rows after normalising its
                ' value. It also captures the name, histology and site values needed after the
                ' loop.
                For iIterator = 0 To objNAACCRLayout.Rows.Count - 1
                    strNAACCRFieldName = objNAACCRLayout.Rows(iIterator)("FieldName").ToString.ToUpper
                    ' A NULL FieldValue becomes an empty string, so the padding and trimming below
                    ' always work on a string.
                    strNAACCRValue = CStr(IIf(IsDBNull(objNAACCRLayout.Rows(iIterator)("FieldValue")), String.Empty, objNAACCRLayout.Rows(iIterator)("FieldValue")))
                    iNAACCRTable = CInt(objNAACCRLayout.Rows(iIterator)("FieldAbstractTable"))
                    Select Case strNAACCRFieldName.ToUpper
                        ' FIRSTNAME and LASTNAME are only remembered here for NameX. They still
                        ' fall through to the normal table assignment below.
                        Case "FIRSTNAME"
                            str1stName = objNAACCRLayout.Rows(iIterator)("FieldValue").ToString
                        Case "LASTNAME"
                            strLastName = objNAACCRLayout.Rows(iIterator)("FieldValue").ToString
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If strNAACCRValue <> String.Empty Then
                                ' Reorders an eight-character yyyyMMdd value into MM/dd/yyyy form.
                                ' A non-empty value shorter than eight characters makes Substring
                                ' throw, which rolls back the save.
                                strNAACCRValue = String.Format("{0}/{1}/{2}", strNAACCRValue.Substring(4, 2), strNAACCRValue.Substring(6, 2), strNAACCRValue.Substring(0, 4))
                            End If
                    End Select

                    If Not IsDBNull(objNAACCRLayout.Rows(iIterator)("FieldJustify")) Then
                        ' "R" left-pads the trimmed value with spaces to FieldLength. For example,
                        ' "42" with length 5 becomes "   42". An empty value becomes all spaces,
                        ' and the later TrimEnd reduces it back to an empty string. A value longer
                        ' than FieldLength gives a negative count, which Space rejects, so the
                        ' save rolls back.
                        If objNAACCRLayout.Rows(iIterator)("FieldJustify") = "R" Then
                            strNAACCRValue = Space(CInt(objNAACCRLayout.Rows(iIterator)("FieldLength") - strNAACCRValue.Trim.Length)) & strNAACCRValue.Trim
                        End If
                        ' "Y" zero-fills to FieldLength, so "42" with length 5 becomes "00042".
                        ' Empty values are skipped here, so they stay empty rather than turning
                        ' into all zeros.
                        If objNAACCRLayout.Rows(iIterator)("FieldJustify") = "Y" AndAlso strNAACCRValue.Trim.Length > 0 Then
                            strNAACCRValue = StrDup(CInt(objNAACCRLayout.Rows(iIterator)("FieldLength") - strNAACCRValue.Trim.Length), "0") & strNAACCRValue.Trim
                        End If
                    End If

                    ' FieldAbstractTable chooses the target row: 1, 2, 4, 8, 16 and 32 map to dr1
                    ' through dr6. The code 31 writes the new key into the named column of all six
                    ' rows. Any other code leaves the field unused.
                    Select Case iNAACCRTable
                        Case 1
                            ' These values are captured after padding but before TrimEnd, and only
                            ' from table-1 fields. They feed the site recode computed after the
                            ' loop.
                            If strNAACCRFieldName = "HISTTYPEICDO3" Then strHistICDO3 = strNAACCRValue
                            If strNAACCRFieldName = "HISTTYPEICDO2" Then strHistICDO2 = strNAACCRValue
                            If strNAACCRFieldName = "PSITE" Then strSite = strNAACCRValue

                            ' Any table-1 column whose name contains PROJECT is numeric: a blank
                            ' value is stored as 0.
                            If strNAACCRFieldName.IndexOf("PROJECT") >= 0 And strNAACCRValue.Trim = String.Empty Then
                                dr1.Item(strNAACCRFieldName) = 0
                                Continue For
                            End If
                            ' A non-blank PROJECT value is converted with CInt. Non-numeric text
                            ' throws and rolls back the save.
                            If strNAACCRFieldName.IndexOf("PROJECT") >= 0 Then
                                dr1.Item(strNAACCRFieldName) = CInt(strNAACCRValue)
                                Continue For
                            End If

                            ' TrimEnd removes only trailing spaces, so right-justified values keep
                            ' their leading padding.
                            dr1.Item(strNAACCRFieldName) = strNAACCRValue.TrimEnd(CChar(" "))
                        Case 2
                            dr2.Item(strNAACCRFieldName) = strNAACCRValue.TrimEnd(CChar(" "))
                            dr2.Item(strNAACCRFieldName) = strNAACCRValue.TrimEnd(CChar(" "))

                            ' Each CSSSFn field also sets its matching CSSSFnFlag from
                            ' FieldProtected. CInt(CBool(...)) stores -1 for True and 0 for False.
                            Select Case strNAACCRFieldName.ToUpper
                                Case "CSSSF1"
                                    dr2.Item("CSSSF1Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF2"
                                    dr2.Item("CSSSF2Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF3"
                                    dr2.Item("CSSSF3Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF4"
                                    dr2.Item("CSSSF4Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF5"
                                    dr2.Item("CSSSF5Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF6"
                                    dr2.Item("CSSSF6Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF7"
                                    dr2.Item("CSSSF7Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF8"
                                    dr2.Item("CSSSF8Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF9"
                                    dr2.Item("CSSSF9Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF10"
                                    dr2.Item("CSSSF10Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF11"
                                    dr2.Item("CSSSF11Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF12"
                                    dr2.Item("CSSSF12Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF13"
                                    dr2.Item("CSSSF13Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF14"
                                    dr2.Item("CSSSF14Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF15"
                                    dr2.Item("CSSSF15Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF16"
                                    dr2.Item("CSSSF16Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF17"
                                    dr2.Item("CSSSF17Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF18"
                                    dr2.Item("CSSSF18Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF19"
                                    dr2.Item("CSSSF19Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF20"
                                    dr2.Item("CSSSF20Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF21"
                                    dr2.Item("CSSSF21Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF22"
                                    dr2.Item("CSSSF22Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF23"
                                    dr2.Item("CSSSF23Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF24"
                                    dr2.Item("CSSSF24Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                                Case "CSSSF25"
                                    dr2.Item("CSSSF25Flag") = CInt(CBool(objNAACCRLayout.Rows(iIterator)("FieldProtected")))
                            End Select
                        Case 4
                            ' Tables 3 to 6 take the value as is, apart from removing trailing
                            ' spaces.
                            dr3.Item(strNAACCRFieldName) = strNAACCRValue.TrimEnd(CChar(" "))
                        Case 8
                            dr4.Item(strNAACCRFieldName) = strNAACCRValue.TrimEnd(CChar(" "))
                        Case 16
                            dr5.Item(strNAACCRFieldName) = strNAACCRValue.TrimEnd(CChar(" "))
                        Case 32
                            dr6.Item(strNAACCRFieldName) = strNAACCRValue.TrimEnd(CChar(" "))
                        Case 31
                            ' Stamps the key computed above into whichever key column the layout
                            ' names, so the six rows share one AbsRefID.
                            dr1.Item(strNAACCRFieldName) = AbsRefID
                            dr2.Item(strNAACCRFieldName) = AbsRefID
                            dr3.Item(strNAACCRFieldName) = AbsRefID
                            dr4.Item(strNAACCRFieldName) = AbsRefID
                            dr5.Item(strNAACCRFieldName) = AbsRefID
                            dr6.Item(strNAACCRFieldName) = AbsRefID
                    End Select
                Next

                ' The last-change date is always today, in yyyyMMdd form, whatever the layout
                ' supplied.
                dr3.Item("DateLastChgd") = Format(Today(), "yyyyMMdd")


                ' Builds "Last, First" from the captured names. If either name is missing, that
                ' part is empty, for example ", First".
                dr1.Item("NameX") = String.Format("{0}, {1}", strLastName.Trim(), str1stName.Trim())
                ' Overwrites any DateCreated value that the layout put into dr1 with the current
                ' date and time.
                dr1.Item("DateCreated") = Date.Now
                dr1.Item("Completed") = istatus
                ' A completion date is stamped only for the two completed states; other status
                ' values leave DtCaseComp as the layout set it.
                Select Case istatus
                    Case AbstractCompleted.Yes, AbstractCompleted.YesEditOverride
                        dr1.Item("DtCaseComp") = Format(Today(), "yyyyMMdd")
                End Select

                If App.AutoFillVendor Then
                    dr2.Item("VendorName") = String.Format("AP {0}", String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision))
                End If

                'Auto-Compute Aggregated Site
                Dim objRecodes As New Recodes
                ' Recodes derives the three site-group codes from histology and primary site. Its
                ' results fill grpSite3, grpSite2 and grpSite1.
                With objRecodes
                    .HistologyICDO3 = strHistICDO3
                    .HistologyICDO2 = strHistICDO2
                    .Site = strSite
                    .Compute()

                    dr1.Item("grpSite3") = .Recode
                    dr1.Item("grpSite2") = .SubAggregateRecode
                    dr1.Item("grpSite1") = .AggregateRecode
                End With

                ' CaseFound "2" together with CountAsNotReported 1 makes GetCaseFindingRate count
                ' this new case in GrandTotal but not in Reported.
                dr1.Item("CaseFound") = "2"
                dr1.Item("CaseSource") = String.Empty
                dr1.Item("CountAsNotReported") = 1

                ' An empty UserID keeps whatever abstractor value the layout supplied.
                If UserID <> String.Empty Then
                    dr1.Item("abstractor") = UserID
                End If

                dr2.Item("RecType") = "A"
                dr2.Item("NAACCRRecVer") = sNAACCRVer

                ' Rows must leave edit mode before they are added and sent to the database.
                dr1.EndEdit()
                dr2.EndEdit()
                dr3.EndEdit()
                dr4.EndEdit()
                dr5.EndEdit()
                dr6.EndEdit()

                dt1.Rows.Add(dr1)
                dt2.Rows.Add(dr2)
                dt3.Rows.Add(dr3)
                dt4.Rows.Add(dr4)
                dt5.Rows.Add(dr5)
                dt6.Rows.Add(dr6)

                ' Each Update runs the builder's INSERT for the single added row. A failure in any
                ' table throws before Commit, so the catch rolls back all six.
                da1.Update(dt1)
                da2.Update(dt2)
                da3.Update(dt3)
                da4.Update(dt4)
                da5.Update(dt5)
                da6.Update(dt6)

                tr.Commit()

                SaveNewCaseFinding = AbsRefID
            Catch ex As Exception
                ' Rolling back also undoes the inserts already made, so no partial abstract
                ' remains. The user is warned and the caller gets 0 as the failure signal.
                tr.Rollback()
                Log.Write("AbstractPlus.DAL\DataManager.DBManager.SaveNewCaseFinding", ex.Message, True)
                MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return 0
            Finally
                dt1.Dispose()
                dt2.Dispose()
                dt3.Dispose()
                dt4.Dispose()
                dt5.Dispose()
                dt6.Dispose()
                da1.Dispose()
                da2.Dispose()
                da3.Dispose()
                da4.Dispose()
                da5.Dispose()
                da6.Dispose()
                cmd.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Updates the case-finding columns of one existing Abstracts row. The integers are
        ''' formatted into the SQL text and the strings are passed as parameters. No transaction is
        ''' used; errors are logged and rethrown.
        ''' </summary>
        Public Sub SaveCaseFinding(AbsRefID As Long, iCaseFound As Integer, strCaseSource As String, sAuditComment As String, sRecComment As String, iCountCase As Integer)
            ' OleDb binds "?" placeholders by position, not by name, so the three AddWithValue
            ' calls must stay in the same order as the placeholders.
            Dim cmd As New OleDbCommand(String.Format("UPDATE Abstracts SET CaseFound = {0}, CaseSource = ?, AuditorComment = ?,ReconcileComment = ?, CountAsNotReported = {1} WHERE AbsRefID = {2}", iCaseFound, iCountCase, AbsRefID), _conAbsPlus)
            ' Null strings are stored as empty strings instead of being passed as Nothing.
            cmd.Parameters.AddWithValue("@CaseSource", If(strCaseSource, String.Empty))
            cmd.Parameters.AddWithValue("@AuditorComment", If(sAuditComment, String.Empty))
            cmd.Parameters.AddWithValue("@ReconcileComment", If(sRecComment, String.Empty))

            Try
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                Log.Write("AbstractPlus.DAL\DataManager.DBManager.SaveCaseFinding", ex.Message, True)
                Throw
            Finally
                cmd.Dispose()
            End Try
        End Sub

#End Region

#Region "Get"
        ''' <summary>
        ''' Returns one row with GrandTotal, Reported and Percentage. GrandTotal counts CaseFound 1
        ''' rows plus CaseFound 2 rows marked CountAsNotReported 1. For example, 3 reported and 1
        ''' counted non-reported give 4, 3 and 0.75.
        ''' </summary>
        Public Function GetCaseFindingRate() As DataTable
            Dim cmd As New OleDbCommand("SELECT Count(*) AS GrandTotal FROM Abstracts WHERE(CaseFound = 1 Or (CaseFound = 2 AND CountAsNotReported = 1))", _conAbsPlus)
            Dim da As New OleDbDataAdapter(cmd)
            Dim dt As New DataTable

            Try
                ' The full query runs only when GrandTotal is above zero, so Reported/GrandTotal
                ' never divides by zero.
                If cmd.ExecuteScalar() > 0 Then
                    cmd.CommandText = "SELECT COUNT(*) AS GrandTotal, (SELECT COUNT(AbsRefID) FROM Abstracts WHERE CaseFound = 1 ) AS Reported, (Reported/GrandTotal) As Percentage FROM Abstracts WHERE(CaseFound = 1 Or (CaseFound = 2 AND CountAsNotReported = 1))"
                    da.Fill(dt)
                End If
                ' When nothing qualifies, the table comes back with no columns and no rows.
                Return dt
            Catch ex As Exception
                Log.Write("AbstractPlus.DAL\DataManager.DBManager.GetCaseFindingRate", ex.Message, True)
                Throw
            Finally
                dt.Dispose()
                da.Dispose()
                cmd.Dispose()
            End Try
        End Function
#End Region

#Region "Delete"

        ''' <summary>
        ''' Deletes the listed abstracts from all six tables. The argument is a comma-separated list
        ''' of keys.
        ''' </summary>
        Public Sub DeleteAbstract(ByVal strAbsRefID As String)
            Dim lstAbsRefIDs As New List(Of String)
            ' Each piece is trimmed and parsed as a Long, and pieces that fail to parse are
            ' dropped. For example, " 12, x,7" becomes "12,7". Nothing is rejected as a whole.
            For Each sID As String In If(strAbsRefID, String.Empty).Split(","c)
                Dim lID As Long
                If Long.TryParse(sID.Trim, lID) Then lstAbsRefIDs.Add(lID.ToString)
            Next
            ' A null, empty or fully unparseable list deletes nothing.
            If lstAbsRefIDs.Count = 0 Then Exit Sub
            strAbsRefID = String.Join(",", lstAbsRefIDs)

            ' The IN list is rebuilt only from parsed numbers, so only digits and commas reach the
            ' SQL text.
            Dim cmd As New OleDbCommand(String.Format("DELETE FROM Abstracts WHERE AbsRefID IN ({0})", strAbsRefID), _conAbsPlus)
            Try

                ' The deletes run one table at a time with no transaction. An exception stops the
                ' sequence, and the tables already processed stay deleted.
                cmd.ExecuteNonQuery()

                cmd.CommandText = String.Format("DELETE FROM Abstracts_2 WHERE AbsRefID IN ({0})", strAbsRefID)
                cmd.ExecuteNonQuery()

                cmd.CommandText = String.Format("DELETE FROM Abstracts_3 WHERE AbsRefID IN ({0})", strAbsRefID)
                cmd.ExecuteNonQuery()

                cmd.CommandText = String.Format("DELETE FROM Abstracts_4 WHERE AbsRefID IN ({0})", strAbsRefID)
                cmd.ExecuteNonQuery()

                cmd.CommandText = String.Format("DELETE FROM Abstracts_5 WHERE AbsRefID IN ({0})", strAbsRefID)
                cmd.ExecuteNonQuery()

                cmd.CommandText = String.Format("DELETE FROM Abstracts_6 WHERE AbsRefID IN ({0})", strAbsRefID)
                cmd.ExecuteNonQuery()

            Catch ex As Exception
                Log.Write("AbstractPlus.DAL\DataManager.DBManager.DeleteAbstract", ex.Message, True)
                Throw
            Finally
                cmd.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Empties all six abstract tables in the same order as DeleteAbstract.
        ''' </summary>
        Public Sub DeleteAbstracts()
            Dim cmd As New OleDbCommand()
            Try
                cmd.Connection = _conAbsPlus

                ' "DELETE * FROM" is Access/Jet SQL syntax; the * removes whole rows.
                cmd.CommandText = "DELETE * FROM Abstracts"
                cmd.ExecuteNonQuery()

                cmd.CommandText = "DELETE * FROM Abstracts_2 "
                cmd.ExecuteNonQuery()

                cmd.CommandText = "DELETE * FROM Abstracts_3 "
                cmd.ExecuteNonQuery()

                cmd.CommandText = "DELETE * FROM Abstracts_4 "
                cmd.ExecuteNonQuery()

                cmd.CommandText = "DELETE * FROM Abstracts_5 "
                cmd.ExecuteNonQuery()

                cmd.CommandText = "DELETE * FROM Abstracts_6 "
                cmd.ExecuteNonQuery()

            Catch ex As Exception
                Log.Write("AbstractPlus.DAL\DataManager.DBManager.DeleteAbstracts", ex.Message, True)
                Throw
            Finally
                cmd.Dispose()
            End Try
        End Sub
#End Region

#End Region

End Class
