' Saves a new audit abstract by spreading the fields of a NAACCR layout table across five Audit
' tables, then writing child lists and companion _6 rows, all inside one OleDb transaction on the
' shared _conAbsPlus connection. Each layout row carries a field name, a target-table code, a
' value and an optional padding rule. The loop fills one detached row per table, then fixed
' columns are stamped over the layout values. Command-builder inserts then write those rows,
' SaveRecords handles each child buffer, and the method commits. Every command must be enlisted in
' the transaction before it runs.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports AbstractPlus.Entities
Imports AbstractPlus.Utility
Imports AbstractPlus.InterOp

Partial Public Class DataManager

   ''' <summary>
   ''' Saves one audit abstract as a row in each of Audit and Audit_2 to Audit_5, plus its child
   ''' lists, all in one transaction on _conAbsPlus, which must already be open. AbsRefID is
   ''' returned when the save commits. A failure shows a message box, rolls back and is rethrown.
   ''' </summary>
   Public Function SaveNewAuditAbstract(ByVal AbsRefID As Long, ByVal objAComBuffer As DataTable, ByVal objClsBuffer As DataTable, ByVal objDisBuffer As DataTable, ByVal objRComBuffer As DataTable, ByVal objTypBuffer As DataTable, ByVal objErrBuffer As DataTable, ByVal objNAACCRLayout As DataTable, ByVal UserID As String, ByVal iStatus As Integer, ByVal sNAACCRVer As String, ByVal iErrorCount As Integer) As Long
      Dim intRow, intTable As Integer
      Dim strValue, strFieldName As String
      ' These three are captured inside the loop only to feed the Recodes computation after it.
      ' They stay empty if the layout has no such field.
      Dim strHistO3 As String = String.Empty
      Dim strHistO2 As String = String.Empty
      Dim strSite As String = String.Empty
      ' Captured so NameX can be built after the loop, whatever table the name fields map to.
      Dim strFirstName As String = String.Empty
      Dim strLastName As String = String.Empty
      ' Begun before the Try, so if this throws, no command exists yet and neither the message box
      ' nor the rollback runs.
      Dim objTrans As OleDbTransaction = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)
      ' WHERE 1=2 returns no rows, so each Fill loads only the column schema. NewRow then has the
      ' right columns, and the command builder can derive an INSERT from the same SELECT.
      Dim cmdAudit As New OleDbCommand("SELECT * FROM Audit WHERE 1=2", _conAbsPlus)
      Dim cmdAudit2 As New OleDbCommand("SELECT * FROM Audit_2 WHERE 1=2", _conAbsPlus)
      Dim cmdAudit3 As New OleDbCommand("SELECT * FROM Audit_3 WHERE 1=2", _conAbsPlus)
      Dim cmdAudit4 As New OleDbCommand("SELECT * FROM Audit_4 WHERE 1=2", _conAbsPlus)
      Dim cmdAudit5 As New OleDbCommand("SELECT * FROM Audit_5 WHERE 1=2", _conAbsPlus)
      Dim daAudit As New OleDbDataAdapter(cmdAudit)
      Dim daAudit2 As New OleDbDataAdapter(cmdAudit2)
      Dim daAudit3 As New OleDbDataAdapter(cmdAudit3)
      Dim daAudit4 As New OleDbDataAdapter(cmdAudit4)
      Dim daAudit5 As New OleDbDataAdapter(cmdAudit5)
      Dim cbAudit As New OleDbCommandBuilder(daAudit)
      Dim cbAudit2 As New OleDbCommandBuilder(daAudit2)
      Dim cbAudit3 As New OleDbCommandBuilder(daAudit3)
      Dim cbAudit4 As New OleDbCommandBuilder(daAudit4)
      Dim cbAudit5 As New OleDbCommandBuilder(daAudit5)
      ' An OleDb command on a connection with a pending local transaction must carry that
      ' transaction or it throws. The SELECTs are enlisted first because generating the insert
      ' command below runs the SELECT to read the schema.
      daAudit.SelectCommand.Transaction = objTrans
      daAudit2.SelectCommand.Transaction = objTrans
      daAudit3.SelectCommand.Transaction = objTrans
      daAudit4.SelectCommand.Transaction = objTrans
      daAudit5.SelectCommand.Transaction = objTrans
      ' GetInsertCommand returns the builder's cached INSERT, which Update later uses. Setting its
      ' transaction here enlists every insert. Only inserts need it, because only added rows are
      ' sent.
      cbAudit.GetInsertCommand().Transaction = objTrans
      cbAudit2.GetInsertCommand().Transaction = objTrans
      cbAudit3.GetInsertCommand().Transaction = objTrans
      cbAudit4.GetInsertCommand().Transaction = objTrans
      cbAudit5.GetInsertCommand().Transaction = objTrans
      Dim dtAudit As New DataTable()
      Dim dtAudit2 As New DataTable()
      Dim dtAudit3 As New DataTable()
      Dim dtAudit4 As New DataTable()
      Dim dtAudit5 As New DataTable()
      Try
         daAudit.Fill(dtAudit)
         daAudit2.Fill(dtAudit2)
         daAudit3.Fill(dtAudit3)
         daAudit4.Fill(dtAudit4)
         daAudit5.Fill(dtAudit5)
         Dim drAudit As DataRow = dtAudit.NewRow()
         Dim drAudit2 As DataRow = dtAudit2.NewRow()
         Dim drAudit3 As DataRow = dtAudit3.NewRow()
         Dim drAudit4 As DataRow = dtAudit4.NewRow()
         Dim drAudit5 As DataRow = dtAudit5.NewRow()
         drAudit.BeginEdit()
         drAudit2.BeginEdit()
         drAudit3.BeginEdit()
         drAudit4.BeginEdit()
         drAudit5.BeginEdit()
         Dim objRecodes As Recodes
         ' One pass per layout row. FieldName is upper-cased and used directly as the column name,
         ' so it must match a column in the chosen table or the assignment throws.
         For intRow = 0 To objNAACCRLayout.Rows.Count - 1
            strFieldName = objNAACCRLayout.Rows(intRow)("FieldName").ToString().ToUpper()
            intTable = CInt(objNAACCRLayout.Rows(intRow)("FieldAbstractTable"))
            ' A null FieldValue becomes an empty string, so the padding and date steps below
            ' always get a string.
            strValue = CStr(IIf(IsDBNull(objNAACCRLayout.Rows(intRow)("FieldValue")), String.Empty, objNAACCRLayout.Rows(intRow)("FieldValue")))
            If Not IsDBNull(objNAACCRLayout.Rows(intRow)("FieldJustify")) Then
               ' "R" right-justifies with spaces: "12" with FieldLength 5 becomes "   12". A
               ' trimmed value longer than FieldLength gives Space a negative count, which throws
               ' and ends in the Catch.
               If objNAACCRLayout.Rows(intRow)("FieldJustify") = "R" Then
                  strValue = Space(CInt(objNAACCRLayout.Rows(intRow)("FieldLength") - strValue.Trim().Length)) + strValue.Trim()
               End If
               ' "Y" left-pads with zeros, but only non-empty values: "7" with FieldLength 3
               ' becomes "007", while a blank stays blank rather than turning into zeros.
               If objNAACCRLayout.Rows(intRow)("FieldJustify") = "Y" AndAlso strValue.Trim().Length > 0 Then
                  strValue = StrDup(CInt(objNAACCRLayout.Rows(intRow)("FieldLength") - strValue.Trim().Length), "0") + strValue.Trim()
               End If
            End If
            ' The names come from the raw FieldValue, not the padded strValue. A null value gives
            ' an empty string.
            Select Case strFieldName.ToUpper()
               Case "FIRSTNAME"
                  strFirstName = objNAACCRLayout.Rows(intRow)("FieldValue").ToString
               Case "LASTNAME"
                  strLastName = objNAACCRLayout.Rows(intRow)("FieldValue").ToString
               ' These arrive as YYYYMMDD text and are rearranged to MM/DD/YYYY. A non-empty value
               ' shorter than eight characters makes Substring throw. DateCreated is set again
               ' after the loop, so the layout's value for that column is replaced.
               Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                  If strValue <> String.Empty Then
                     strValue = String.Format("{0}/{1}/{2}", strValue.Substring(4, 2), strValue.Substring(6, 2), strValue.Substring(0, 4))
                  End If
            End Select
            ' The table code picks the target row: 1 is Audit, 2 Audit_2, 4 Audit_3, 8 Audit_4, 16
            ' Audit_5. A code not listed here is skipped without error.
            Select Case intTable
               Case 1
                  ' The three special fields are remembered for the recodes. The general branch at
                  ' the end of this case also writes each of them.
                  If strFieldName = "HISTTYPEICDO3" Then
                     strHistO3 = strValue
                     drAudit(strFieldName) = strValue.TrimEnd(" "c)
                  End If
                  If strFieldName = "HISTTYPEICDO2" Then
                     strHistO2 = strValue
                     drAudit(strFieldName) = strValue.TrimEnd(" "c)
                  End If
                  If strFieldName = "PSITE" Then
                     strSite = strValue
                     drAudit(strFieldName) = strValue.TrimEnd(" "c)
                  End If
                  ' Columns whose name contains PROJECT are numeric. A blank value stores 0, and
                  ' any other value goes through CInt, which throws on non-numeric text.
                  If strFieldName.IndexOf("PROJECT") >= 0 And strValue.Trim() = String.Empty Then
                     drAudit(strFieldName) = 0
                  ElseIf strFieldName.IndexOf("PROJECT") >= 0 Then
                     drAudit(strFieldName) = CInt(strValue)
                  Else
                     drAudit(strFieldName) = strValue.TrimEnd(" "c)
                  End If
               Case 2
                  ' For CSSSF1 to CSSSF25, a companion Flag column records FieldProtected. CInt of
                  ' a VB Boolean True is -1, so a protected field stores -1 and an unprotected one
                  ' stores 0.
                  drAudit2(strFieldName) = strValue.TrimEnd(" "c)
                  Select Case strFieldName.ToUpper()
                     Case "CSSSF1"
                        drAudit2("CSSSF1Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF2"
                        drAudit2("CSSSF2Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF3"
                        drAudit2("CSSSF3Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF4"
                        drAudit2("CSSSF4Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF5"
                        drAudit2("CSSSF5Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF6"
                        drAudit2("CSSSF6Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF7"
                        drAudit2("CSSSF7Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF8"
                        drAudit2("CSSSF8Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF9"
                        drAudit2("CSSSF9Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF10"
                        drAudit2("CSSSF10Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF11"
                        drAudit2("CSSSF11Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF12"
                        drAudit2("CSSSF12Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF13"
                        drAudit2("CSSSF13Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF14"
                        drAudit2("CSSSF14Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF15"
                        drAudit2("CSSSF15Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF16"
                        drAudit2("CSSSF16Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF17"
                        drAudit2("CSSSF17Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF18"
                        drAudit2("CSSSF18Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF19"
                        drAudit2("CSSSF19Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF20"
                        drAudit2("CSSSF20Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF21"
                        drAudit2("CSSSF21Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF22"
                        drAudit2("CSSSF22Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF23"
                        drAudit2("CSSSF23Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF24"
                        drAudit2("CSSSF24Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                     Case "CSSSF25"
                        drAudit2("CSSSF25Flag") = CInt(CBool(objNAACCRLayout.Rows(intRow)("FieldProtected")))
                  End Select
               Case 4
                  drAudit3(strFieldName) = strValue.TrimEnd(" "c)
               Case 8
                  drAudit4(strFieldName) = strValue.TrimEnd(" "c)
               Case 16
                  drAudit5(strFieldName) = strValue.TrimEnd(" "c)
               ' 31 is 1+2+4+8+16, so the value is written as an integer into all five rows. A
               ' blank value makes CInt throw.
               Case 31
                  drAudit(strFieldName) = CInt(strValue)
                  drAudit2(strFieldName) = CInt(strValue)
                  drAudit3(strFieldName) = CInt(strValue)
                  drAudit4(strFieldName) = CInt(strValue)
                  drAudit5(strFieldName) = CInt(strValue)
            End Select
         Next
         ' These assignments come after the loop so they override anything the layout mapped to
         ' the same columns.
         drAudit("AuditErrorCount") = iErrorCount
         ' DateLastChgd is stored as yyyyMMdd text, while DateCreated below gets a DateTime value.
         drAudit3("DateLastChgd") = Format(Today, "yyyyMMdd")
         ' Built as "LAST, FIRST" from the trimmed names. With both names empty it stores ", ".
         drAudit("NameX") = String.Format("{0}, {1}", strLastName.Trim(), strFirstName.Trim())
         drAudit("Completed") = iStatus
         ' DtCaseComp is stamped only for the two completed statuses. Otherwise it keeps whatever
         ' the layout gave it.
         Select Case iStatus
            Case AbstractCompleted.Yes, AbstractCompleted.YesEditOverride
               drAudit("DtCaseComp") = Format(Today, "yyyyMMdd")
         End Select
         drAudit2("RecType") = "A"
         drAudit2("NAACCRRecVer") = sNAACCRVer
         drAudit("DateCreated") = DateTime.Now
         drAudit2("VendorName") = "AP " & String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)
         ' Fills the abstractor only when the layout left it blank and the app setting allows it.
         ' Appending String.Empty turns a Nothing UserID into "".
         If String.IsNullOrEmpty(drAudit("abstractor").ToString) AndAlso App.AutoFillAbstractor Then
            drAudit("abstractor") = UserID & String.Empty
         End If
         ' The recodes are computed from the captured histology and site values, and give three
         ' grouping levels written to grpSite3, grpSite2 and grpSite1.
         objRecodes = New Recodes() With {.HistologyICDO3 = strHistO3, .HistologyICDO2 = strHistO2, .Site = strSite}
         objRecodes.Compute()
         drAudit("grpSite3") = objRecodes.Recode
         drAudit("grpSite2") = objRecodes.SubAggregateRecode
         drAudit("grpSite1") = objRecodes.AggregateRecode
         ' The caller's key is stamped last on all five rows, so no layout field can override the
         ' value that links them and the child records.
         drAudit("AbsRefID") = AbsRefID
         drAudit2("AbsRefID") = AbsRefID
         drAudit3("AbsRefID") = AbsRefID
         drAudit4("AbsRefID") = AbsRefID
         drAudit5("AbsRefID") = AbsRefID
         ' EndEdit commits the proposed values. Rows.Add marks each row Added, so each Update
         ' below issues exactly one INSERT.
         drAudit.EndEdit()
         drAudit2.EndEdit()
         drAudit3.EndEdit()
         drAudit4.EndEdit()
         drAudit5.EndEdit()
         dtAudit.Rows.Add(drAudit)
         dtAudit2.Rows.Add(drAudit2)
         dtAudit3.Rows.Add(drAudit3)
         dtAudit4.Rows.Add(drAudit4)
         dtAudit5.Rows.Add(drAudit5)
         ' Audit is inserted first, then Audit_2 to Audit_5. Any failure throws straight to the
         ' Catch, and the rollback undoes the inserts already made.
         daAudit.Update(dtAudit)
         daAudit2.Update(dtAudit2)
         daAudit3.Update(dtAudit3)
         daAudit4.Update(dtAudit4)
         daAudit5.Update(dtAudit5)
         ' Each child buffer goes through SaveRecords with the same transaction, its table name
         ' and the key. A False result is turned into an exception so the whole save rolls back.
         If Not SaveRecords(objTrans, objAComBuffer, UserID, sNAACCRVer, "AuditorComments", AbsRefID) Then
            Throw New Exception("An exception has occurred Saving New Audit Abstract, in Auditor Comments Fields.")
         End If
         If Not SaveRecords(objTrans, objClsBuffer, UserID, sNAACCRVer, "Classifications", AbsRefID) Then
            Throw New Exception("An exception has occurred Saving New Audit Abstract, in Classification Fields.")
         End If
         If Not SaveRecords(objTrans, objDisBuffer, UserID, sNAACCRVer, "Discrepancys", AbsRefID) Then
            Throw New Exception("An exception has occurred Saving New Audit Abstract, in Discrepancy Fields.")
         End If
         If Not SaveRecords(objTrans, objRComBuffer, UserID, sNAACCRVer, "Reconcile_Comments", AbsRefID) Then
            Throw New Exception("An exception has occurred Saving New Audit Abstract, in Reconcile Comment Fields.")
         End If
         If Not SaveRecords(objTrans, objTypBuffer, UserID, sNAACCRVer, "Types", AbsRefID) Then
            Throw New Exception("An exception has occurred Saving New Audit Abstract, in Type Fields.")
         End If
         If Not SaveRecords(objTrans, objErrBuffer, UserID, sNAACCRVer, "AuditErrors", AbsRefID) Then
            Throw New Exception("An exception has occurred Saving New Audit Abstract, in Error Fields.")
         End If
         ' LoadAuditAbstract reads each group from its six tables; the sixth holds no item this
         ' save writes, so its row carries the key alone.
         For Each sTable As String In {"Audit", "AuditorComments", "Classifications", "Discrepancys", "Reconcile_Comments", "Types", "AuditErrors"}
            ' The table name comes only from the fixed list above. OleDb binds ? parameters by
            ' position, so the "@AbsRefID" name is not used for matching.
            Using cmd6 As New OleDbCommand(String.Format("INSERT INTO {0}_6 (AbsRefID) VALUES (?)", sTable), _conAbsPlus, objTrans)
               cmd6.Parameters.AddWithValue("@AbsRefID", AbsRefID)
               cmd6.ExecuteNonQuery()
            End Using
         Next
         ' Commit happens only after all five inserts, all six child saves and every _6 row have
         ' succeeded.
         objTrans.Commit()
         Return AbsRefID
      Catch ex As Exception
         ' The message box is shown before the rollback.
         MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
         ' Throw with no argument rethrows the original exception with its stack, after the
         ' rollback.
         objTrans.Rollback()
         Throw
      Finally
         ' The Finally block runs on both the Return and the rethrow paths. It disposes the
         ' tables, builders, adapters and commands, but leaves the shared connection open.
         dtAudit.Dispose()
         dtAudit2.Dispose()
         dtAudit3.Dispose()
         dtAudit4.Dispose()
         dtAudit5.Dispose()
         cbAudit.Dispose()
         cbAudit2.Dispose()
         cbAudit3.Dispose()
         cbAudit4.Dispose()
         cbAudit5.Dispose()
         daAudit.Dispose()
         daAudit2.Dispose()
         daAudit3.Dispose()
         daAudit4.Dispose()
         daAudit5.Dispose()
         cmdAudit.Dispose()
         cmdAudit2.Dispose()
         cmdAudit3.Dispose()
         cmdAudit4.Dispose()
         cmdAudit5.Dispose()
      End Try
   End Function

End Class
