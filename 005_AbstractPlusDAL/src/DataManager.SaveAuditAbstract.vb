' Saves an edited audit abstract identified by AbsRefID. If no Audit row exists, the work is
' handed to SaveNewAuditAbstract. Otherwise, inside one ReadCommitted transaction, it reads the
' stored row of each of seven table groups and compares it with the matching incoming buffer. The
' groups are Audit, AuditorComments, Classifications, Discrepancys, Reconcile_Comments, Types and
' AuditErrors, and each is spread over a base table and its _2 to _5 siblings. Every buffer row
' names a field, a table code (1, 2, 4, 8, 16, or 31 for all five) and a value, and the changed
' values become SET clauses collected per table. Each table with at least one clause gets one
' UPDATE. The five commands, readers and clause builders are reused and reset between groups, and
' the commit comes only after the last group, so any failure undoes all groups together.
Imports System.Windows.Forms
Imports AbstractPlus.Entities
Imports AbstractPlus.InterOp
Imports AbstractPlus.Logger

Partial Public Class DataManager

#Region "Public Functions"

    ''' <summary>
    ''' Saves the audited abstract.
    ''' </summary>
    ''' <param name="AbsRefID">The abs reference identifier.</param>
    ''' <param name="objAComBuffer">The object a com buffer.</param>
    ''' <param name="objClsBuffer">The object class buffer.</param>
    ''' <param name="objDisBuffer">The object dis buffer.</param>
    ''' <param name="objRComBuffer">The object r com buffer.</param>
    ''' <param name="objTypBuffer">The object typ buffer.</param>
    ''' <param name="objErrBuffer">The object error buffer.</param>
    ''' <param name="objNAACCRLayout">The object naaccr layout.</param>
    ''' <param name="UserID">The user identifier.</param>
    ''' <param name="iStatus">The i status.</param>
    ''' <param name="iErrorCount">The i error count.</param>
    ''' <param name="bOffLoad">if set to <c>true</c> [b off load].</param>
    ''' <returns></returns>
    Public Function SaveAuditAbstract(ByVal AbsRefID As Long, ByVal objAComBuffer As System.Data.DataTable, ByVal objClsBuffer As System.Data.DataTable, ByVal objDisBuffer As System.Data.DataTable, ByVal objRComBuffer As System.Data.DataTable, ByVal objTypBuffer As System.Data.DataTable, ByVal objErrBuffer As System.Data.DataTable, ByVal objNAACCRLayout As System.Data.DataTable, ByVal UserID As String, ByVal iStatus As Integer, ByVal iErrorCount As Integer, Optional ByVal bOffLoad As Boolean = False) As Long
        ' These working variables are reused by all seven group loops. sFieldName and iTable come
        ' from the buffer row. sNewValue is the incoming text after formatting, and sOldValue is
        ' the stored column read for comparison. sProtectedFlag is only used for the Audit_2 CSSSF
        ' flag columns.
        Dim iCounter As Integer
        Dim iTable As Integer
        Dim sOldValue As String
        Dim sNewValue As String
        Dim sProtectedFlag As String
        Dim sFieldName As String

        ' Despite their names, these five hold incoming values captured during the Audit loop. The
        ' histology and site values feed the Recodes computation, and the name parts feed NameX.
        ' Each starts empty, so a field missing from the layout gives Recodes or NameX an empty
        ' input instead of leaving a variable unassigned.
        Dim sOldHistType As String = String.Empty
        Dim sNewHistType As String = String.Empty
        Dim sOldSite As String = String.Empty
        Dim sOldFirstName As String = String.Empty
        Dim sOldLastName As String = String.Empty

        ' This first query only tests whether the Audit row exists. It runs before any transaction
        ' is started, so the command has no transaction yet, and _conAbsPlus must already be open
        ' for ExecuteReader to succeed.
        Dim cmd As New OleDbCommand
        With cmd
            .CommandText = String.Format("SELECT AbsRefID FROM Audit WHERE AbsRefID = {0}", AbsRefID)
            .Connection = _conAbsPlus
        End With
        Dim rePrimaryExists As OleDbDataReader = cmd.ExecuteReader

        ' No Audit row means the abstract has never been saved, so the insert path is taken. The
        ' reader is closed before that call so the connection is free for the inserts that
        ' SaveNewAuditAbstract issues.
        If Not rePrimaryExists.Read Then
            'call save new.....if the primary table does not exists it will not exists in the other tables as well.
            rePrimaryExists.Close()
            ' The insert path gets the same seven buffers plus App.RecordVersion, and its return
            ' value replaces AbsRefID as this function's result. That return happens outside the
            ' Try below, so no transaction is opened and the Finally clean-up does not run; cmd is
            ' disposed here by hand.
            AbsRefID = SaveNewAuditAbstract(AbsRefID, objAComBuffer, objClsBuffer, objDisBuffer, objRComBuffer, objTypBuffer, objErrBuffer, objNAACCRLayout, UserID, iStatus, App.RecordVersion, iErrorCount)
            cmd.Dispose()
            Return AbsRefID
        Else
            rePrimaryExists.Close()
        End If

        ' One transaction covers every UPDATE in all seven groups. A failure in a later group, for
        ' example in Types, therefore also undoes the changes already issued for Audit, and the
        ' rollback in the Catch covers all of them.
        Dim tran As OleDbTransaction = _conAbsPlus.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)
        ' cmd2 to cmd5 read the _2 to _5 tables of the current group. Their CommandText is swapped
        ' for each later group, and they are created with the transaction so they can run while it
        ' is pending.
        Dim cmd2 As New OleDbCommand(String.Format("SELECT * FROM Audit_2 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, tran)
        Dim cmd3 As New OleDbCommand(String.Format("SELECT * FROM Audit_3 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, tran)
        Dim cmd4 As New OleDbCommand(String.Format("SELECT * FROM Audit_4 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, tran)
        Dim cmd5 As New OleDbCommand(String.Format("SELECT * FROM Audit_5 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, tran)
        ' cmdUpdate runs every generated UPDATE statement, one after another. Only its CommandText
        ' changes between statements.
        Dim cmdUpdate As New OleDbCommand With {.Connection = _conAbsPlus}
        'added a transaction
        cmd.Transaction = tran
        ' ADO.NET refuses to execute a command on a connection with a pending local transaction
        ' unless the command's Transaction is set to it. Without these two assignments, the reuse
        ' of cmd for the SELECT below and every UPDATE would throw.
        cmdUpdate.Transaction = tran

        ' These start as Nothing so the Finally block can tell which readers were actually opened
        ' when an exception stops the first ExecuteReader calls partway through.
        Dim reAudit2 As OleDbDataReader = Nothing
        Dim reAudit3 As OleDbDataReader = Nothing
        Dim reAudit4 As OleDbDataReader = Nothing
        Dim reAudit5 As OleDbDataReader = Nothing

        ' Each builder collects "FIELD = value, " clauses for one physical table of the current
        ' group: 1 for the base table and 2 to 5 for its _2 to _5 siblings. An empty builder means
        ' that table gets no UPDATE.
        Dim sUpdateTable1 As String = String.Empty
        Dim sUpdateTable2 As String = String.Empty
        Dim sUpdateTable3 As String = String.Empty
        Dim sUpdateTable4 As String = String.Empty
        Dim sUpdateTable5 As String = String.Empty
        Try
            ' The four sibling readers open first and the primary reader last. This last one
            ' reuses cmd, which now carries the transaction, and replaces the existence-check
            ' reader that was closed above.
            reAudit2 = cmd2.ExecuteReader
            reAudit3 = cmd3.ExecuteReader
            reAudit4 = cmd4.ExecuteReader
            reAudit5 = cmd5.ExecuteReader
            cmd.CommandText = "SELECT * FROM Audit WHERE AbsRefID = " & AbsRefID
            rePrimaryExists = cmd.ExecuteReader

            ' Updates for the Audit group happen only when every one of the five tables has a row
            ' for this AbsRefID. AndAlso stops at the first table without a row, so none of the
            ' five is updated, no row is created, and processing moves on to the next group.
            If rePrimaryExists.Read AndAlso reAudit2.Read AndAlso reAudit3.Read AndAlso reAudit4.Read AndAlso reAudit5.Read Then
                'perform updates...if table records not present we will not attempt to create the record
                For iCounter = 0 To objNAACCRLayout.Rows.Count - 1
                    ' The field name is uppercased because the Select Case checks below match
                    ' uppercase literals. The same text is used as the reader column name and as
                    ' the column in the generated SET clause.
                    sFieldName = objNAACCRLayout.Rows(iCounter)("FieldName").ToString().ToUpper
                    ' FieldAbstractTable picks the target table: 1 is Audit, 2 is Audit_2, 4 is
                    ' Audit_3, 8 is Audit_4 and 16 is Audit_5. The code 31 is 1+2+4+8+16 and
                    ' writes the field to all five. A code outside these six is ignored without
                    ' error.
                    iTable = objNAACCRLayout.Rows(iCounter)("FieldAbstractTable")
                    ' A DBNull value becomes an empty string. Any other value is converted
                    ' implicitly to its text, so a numeric FieldValue arrives as its digits.
                    sNewValue = IIf(IsDBNull(objNAACCRLayout.Rows(iCounter)("FieldValue")), String.Empty, objNAACCRLayout.Rows(iCounter)("FieldValue"))
                    If Not IsDBNull(objNAACCRLayout.Rows(iCounter)("FieldJustify")) Then
                        ' Right justification pads on the left with spaces up to FieldLength. With
                        ' FieldLength 5 and value "12", the result is three spaces then "12". An
                        ' empty value becomes five spaces. A value longer than FieldLength makes
                        ' Space raise an exception, which rolls back the whole save.
                        If objNAACCRLayout.Rows(iCounter)("FieldJustify") = "R" Then
                            sNewValue = Space(objNAACCRLayout.Rows(iCounter)("FieldLength") - sNewValue.Trim.Length) & sNewValue.Trim
                        End If
                        ' "Y" zero-fills non-empty values up to FieldLength: "12" with FieldLength
                        ' 5 becomes "00012". An empty value is left empty, so it is not turned
                        ' into all zeros. A value longer than FieldLength makes StrDup raise an
                        ' exception.
                        If objNAACCRLayout.Rows(iCounter)("FieldJustify") = "Y" AndAlso sNewValue.Trim.Length > 0 Then
                            sNewValue = StrDup(CInt(objNAACCRLayout.Rows(iCounter)("FieldLength") - sNewValue.Trim.Length), "0") & sNewValue.Trim
                        End If
                    End If

                    ' Field-specific conversions run before the table dispatch. The comparison and
                    ' the written value therefore both use the converted form, not the raw buffer
                    ' value.
                    Select Case sFieldName.ToUpper
                        Case "FIRSTNAME"
                            ' The name parts are taken from the raw FieldValue, not from the
                            ' justified sNewValue. DBNull.ToString gives an empty string here, so
                            ' a missing name still yields a usable, if empty, NameX part.
                            sOldFirstName = objNAACCRLayout.Rows(iCounter)("FieldValue").ToString() 'used with name field - new for 3.2.0
                        Case "LASTNAME"
                            sOldLastName = objNAACCRLayout.Rows(iCounter)("FieldValue").ToString() 'used with name field - new for 3.2.0
                        Case "DTCASECOMP"
                            ' A slash-separated value such as YYYY/MM/DD is collapsed to YYYYMMDD.
                            ' Substrings at 0 for 4, 5 for 2 and 8 for 2 assume exactly that
                            ' layout. A value shorter than ten characters with a slash after the
                            ' first position raises an exception.
                            If sNewValue <> String.Empty And sNewValue.IndexOf("/") > 0 Then
                                sNewValue = String.Format("{0}{1}{2}", sNewValue.Substring(0, 4), sNewValue.Substring(5, 2), sNewValue.Substring(8, 2))
                            End If
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If sNewValue <> String.Empty Then
                                ' These three dates are turned from YYYYMMDD into MM/DD/YYYY,
                                ' using substrings at 4, 6 and 0. Any non-empty value shorter than
                                ' eight characters raises an exception and rolls back the save.
                                sNewValue = String.Format("{0}/{1}/{2}", sNewValue.Substring(4, 2), sNewValue.Substring(6, 2), sNewValue.Substring(0, 4))
                            End If
                    End Select

                    Select Case iTable
                        Case 1
                            ' The stored value comes from the current Audit row by column name.
                            ' DBNull becomes empty and other types are converted to text. A layout
                            ' field with no such column in Audit raises an exception.
                            sOldValue = IIf(IsDBNull(rePrimaryExists(sFieldName)), String.Empty, rePrimaryExists(sFieldName))
                            ' A blank stored value is widened to FieldLength spaces. This matters
                            ' because a blank right-justified input also becomes FieldLength
                            ' spaces. For example, with FieldLength 3 and stored DBNull, both
                            ' sides are three spaces, so no needless clause is written. An
                            ' unjustified empty input still differs from the spaces and writes an
                            ' empty string.
                            If sOldValue.Trim = "" Then
                                sOldValue = Space(objNAACCRLayout.Rows(iCounter)("FieldLength"))
                            End If

                            Select Case sFieldName
                                ' The histology and site values are captured whether or not they
                                ' changed, so Recodes always gets the full incoming values. The
                                ' comparison is case-insensitive, so a change only in letter case
                                ' adds no clause.
                                Case "HISTTYPEICDO3"
                                    sNewHistType = sNewValue
                                    ' The written text has trailing spaces removed and single
                                    ' quotes doubled, so O'X becomes 'O''X' inside the literal.
                                    ' Leading spaces, such as those from right justification, are
                                    ' kept.
                                    If String.Compare(sOldValue, sNewValue, True) <> 0 Then sUpdateTable1 = String.Format("{0} {1} = '{2}', ", sUpdateTable1, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                Case "HISTTYPEICDO2"
                                    sOldHistType = sNewValue
                                    If String.Compare(sOldValue, sNewValue, True) <> 0 Then sUpdateTable1 = String.Format("{0} {1} = '{2}', ", sUpdateTable1, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                Case "PSITE"
                                    sOldSite = sNewValue
                                    If String.Compare(sOldValue, sNewValue, True) <> 0 Then sUpdateTable1 = String.Format("{0} {1} = '{2}', ", sUpdateTable1, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                Case "SOCSEC"
                                    If String.Compare(sOldValue, sNewValue, True) <> 0 Then sUpdateTable1 = String.Format("{0} {1} = '{2}', ", sUpdateTable1, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                Case "DATEOFFLOADED"
                                    ' DateOffloaded is written only when bOffLoad is set, and then
                                    ' it gets the current date from DateString, not the incoming
                                    ' value. Without bOffLoad the column is never changed by this
                                    ' method, even if the buffer differs.
                                    If bOffLoad Then sUpdateTable1 = String.Format("{0} DateOffloaded = '{1}', ", sUpdateTable1, DateString)
                                Case Else
                                    ' Any field whose name contains PROJECT is written on every
                                    ' save, with no comparison, as an unquoted number. A blank
                                    ' value writes 0. These clauses end in a comma without a
                                    ' space, which the final trim tolerates only because more
                                    ' clauses always follow.
                                    If sFieldName.IndexOf("PROJECT") >= 0 Then
                                        If sNewValue.Trim = String.Empty Then
                                            sUpdateTable1 = String.Format("{0} {1} = 0,", sUpdateTable1, sFieldName)
                                        Else
                                            ' The value is passed through ToSqlNumber, so " 12.50"
                                            ' is written as 12.50 and "1e3" as 1000. Text that
                                            ' does not parse as a decimal raises an exception, and
                                            ' the whole save rolls back.
                                            sUpdateTable1 = String.Format("{0} {1} = {2},", sUpdateTable1, sFieldName, ToSqlNumber(sNewValue.TrimEnd(" "c)))
                                        End If
                                    Else
                                        If String.Compare(sOldValue, sNewValue, True) <> 0 Then sUpdateTable1 = String.Format("{0} {1} = '{2}', ", sUpdateTable1, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                    End If
                            End Select
                        Case 2
                            ' Audit_2 fields follow the same steps as the generic Audit case: the
                            ' stored value is read, a blank one is widened to FieldLength spaces,
                            ' and a case-insensitive difference adds a quoted clause.
                            sOldValue = IIf(IsDBNull(reAudit2(sFieldName)), String.Empty, reAudit2(sFieldName))
                            If sOldValue.Trim = "" Then
                                sOldValue = Space(objNAACCRLayout.Rows(iCounter)("FieldLength"))
                            End If

                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                            ' This runs for every table-2 row, not only the CSSSF fields. So
                            ' FieldProtected must convert to Boolean on each of them. A DBNull
                            ' counts as not protected.
                            sProtectedFlag = CStr(CBool(IIf(IsDBNull(objNAACCRLayout.Rows(iCounter)("FieldProtected")), False, objNAACCRLayout.Rows(iCounter)("FieldProtected"))))
                            Select Case sFieldName.ToUpper
                                Case "CSSSF1"
                                    ' Each CSSSFn field has a companion CSSSFnFlag column in
                                    ' Audit_2. The stored flag and the layout's FieldProtected are
                                    ' both reduced to "True" or "False" text, so only a real
                                    ' change in protection adds a clause.
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF1Flag")), False, reAudit2("CSSSF1Flag"))))
                                    ' CInt(True) is -1 in Visual Basic, so a protected field
                                    ' writes '-1' and an unprotected one writes '0'. When read
                                    ' back, CBool turns -1 into True, so the next save compares
                                    ' equal and writes nothing.
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF1Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF2"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF2Flag")), False, reAudit2("CSSSF2Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF2Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF3"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF3Flag")), False, reAudit2("CSSSF3Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF3Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF4"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF4Flag")), False, reAudit2("CSSSF4Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF4Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF5"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF5Flag")), False, reAudit2("CSSSF5Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF5Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF6"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF6Flag")), False, reAudit2("CSSSF6Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF6Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF7"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF7Flag")), False, reAudit2("CSSSF7Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF7Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF8"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF8Flag")), False, reAudit2("CSSSF8Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF8Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF9"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF9Flag")), False, reAudit2("CSSSF9Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF9Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF10"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF10Flag")), False, reAudit2("CSSSF10Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF10Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF11"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF11Flag")), False, reAudit2("CSSSF11Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF11Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF12"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF12Flag")), False, reAudit2("CSSSF12Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF12Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF13"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF13Flag")), False, reAudit2("CSSSF13Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF13Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF14"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF14Flag")), False, reAudit2("CSSSF14Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF14Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF15"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF15Flag")), False, reAudit2("CSSSF15Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF15Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF16"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF16Flag")), False, reAudit2("CSSSF16Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF16Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF17"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF17Flag")), False, reAudit2("CSSSF17Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF17Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF18"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF18Flag")), False, reAudit2("CSSSF18Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF18Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF19"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF19Flag")), False, reAudit2("CSSSF19Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF19Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF20"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF20Flag")), False, reAudit2("CSSSF20Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF20Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF21"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF21Flag")), False, reAudit2("CSSSF21Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF21Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF22"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF22Flag")), False, reAudit2("CSSSF22Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF22Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF23"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF23Flag")), False, reAudit2("CSSSF23Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF23Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF24"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF24Flag")), False, reAudit2("CSSSF24Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF24Flag", CInt(CBool(sProtectedFlag)))
                                Case "CSSSF25"
                                    sOldValue = CStr(CBool(IIf(IsDBNull(reAudit2("CSSSF25Flag")), False, reAudit2("CSSSF25Flag"))))
                                    If String.Compare(sOldValue, sProtectedFlag, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, "CSSSF25Flag", CInt(CBool(sProtectedFlag)))
                            End Select
                        Case 4
                            ' Table code 4 maps to Audit_3, whose row is held by reAudit3. The
                            ' code values and reader numbers do not match one to one, so keep this
                            ' mapping in mind when adding a table.
                            sOldValue = IIf(IsDBNull(reAudit3(sFieldName)), String.Empty, reAudit3(sFieldName))
                            If sOldValue.Trim = "" Then
                                sOldValue = Space(objNAACCRLayout.Rows(iCounter)("FieldLength"))
                            End If

                            If sFieldName = "DATELASTCHGD" Then
                                ' DATELASTCHGD is always set to today's date as yyyyMMdd whenever
                                ' it appears in the layout, whatever the incoming value. Each save
                                ' through this path therefore stamps Audit_3 with its own date.
                                sUpdateTable3 = String.Format("{0} {1} = '{2}', ", sUpdateTable3, sFieldName, Format(Today, "yyyyMMdd"))
                            Else
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then sUpdateTable3 = String.Format("{0} {1} = '{2}', ", sUpdateTable3, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                        Case 8
                            ' Table code 8 maps to Audit_4 through reAudit4, using the same blank
                            ' widening and case-insensitive comparison as the other single-table
                            ' cases.
                            sOldValue = IIf(IsDBNull(reAudit4(sFieldName)), String.Empty, reAudit4(sFieldName))
                            If sOldValue.Trim = "" Then
                                sOldValue = Space(objNAACCRLayout.Rows(iCounter)("FieldLength"))
                            End If

                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then sUpdateTable4 = String.Format("{0} {1} = '{2}', ", sUpdateTable4, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                        Case 16
                            ' Table code 16 maps to Audit_5 through reAudit5. Its clauses are
                            ' always quoted text.
                            sOldValue = IIf(IsDBNull(reAudit5(sFieldName)), String.Empty, reAudit5(sFieldName))
                            If sOldValue.Trim = "" Then
                                sOldValue = Space(objNAACCRLayout.Rows(iCounter)("FieldLength"))
                            End If

                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then sUpdateTable5 = String.Format("{0} {1} = '{2}', ", sUpdateTable5, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                        Case 31
                            ' For code 31, only the Audit row's stored value is read. The single
                            ' comparison then decides the clause for all five tables, so the
                            ' sibling tables' own stored values are never checked.
                            sOldValue = IIf(IsDBNull(rePrimaryExists(sFieldName)), String.Empty, rePrimaryExists(sFieldName))
                            If sOldValue.Trim = "" Then
                                sOldValue = Space(objNAACCRLayout.Rows(iCounter)("FieldLength"))
                            End If

                            ' Tables 1 to 4 get the value as an unquoted CInt, and Audit_5 gets it
                            ' as quoted text. CInt rounds fractions and raises an exception on
                            ' non-numeric text. A blank stored value widened to spaces always
                            ' differs, so all five are written.
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then sUpdateTable1 = String.Format("{0} {1} = {2}, ", sUpdateTable1, sFieldName, CInt(sNewValue))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then sUpdateTable2 = String.Format("{0} {1} = {2}, ", sUpdateTable2, sFieldName, CInt(sNewValue))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then sUpdateTable3 = String.Format("{0} {1} = {2}, ", sUpdateTable3, sFieldName, CInt(sNewValue))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then sUpdateTable4 = String.Format("{0} {1} = {2}, ", sUpdateTable4, sFieldName, CInt(sNewValue))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then sUpdateTable5 = String.Format("{0} {1} = '{2}', ", sUpdateTable5, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                    End Select
                Next


                ' Recodes gets the captured ICD-O-3 histology, ICD-O-2 histology and site, and
                ' Compute runs before any of its outputs are read. The three result properties are
                ' then used below.
                Dim oRecodes As New AbstractPlus.InterOp.Recodes
                oRecodes.HistologyICDO3 = sNewHistType
                oRecodes.HistologyICDO2 = sOldHistType
                oRecodes.Site = sOldSite
                oRecodes.Compute()

                'update grp sites
                sUpdateTable1 = String.Format("{0} grpSite3 = '{1}', ", sUpdateTable1, oRecodes.Recode)
                ' The three site groupings are written on every save with no comparison: Recode
                ' into grpSite3, SubAggregateRecode into grpSite2 and AggregateRecode into
                ' grpSite1. Their text is placed between quotes as returned.
                sUpdateTable1 = String.Format("{0} grpSite2 = '{1}', ", sUpdateTable1, oRecodes.SubAggregateRecode)
                sUpdateTable1 = String.Format("{0} grpSite1 = '{1}', ", sUpdateTable1, oRecodes.AggregateRecode)

                'update name field - new for 3.2.0
                sUpdateTable1 = String.Format("{0} NameX = '{1}, {2}', ", sUpdateTable1, sOldLastName.Trim.Replace("'", "''"), sOldFirstName.Trim.Replace("'", "''"))

                ' AuditErrorCount is always the last Audit clause, so sUpdateTable1 is never empty
                ' and always ends with ", ". That is why the Audit UPDATE always runs here and why
                ' removing two characters is correct even after a PROJECT clause.
                sUpdateTable1 = String.Format("{0} AuditErrorCount = {1}, ", sUpdateTable1, iErrorCount)

                ' This is the same connection given when cmdUpdate was created. Its Transaction
                ' property stays set, so every UPDATE below stays inside the transaction.
                cmdUpdate.Connection = _conAbsPlus

                If sUpdateTable1.Length > 0 Then
                    ' The last two characters, the final ", ", are cut off before the WHERE clause
                    ' is added. For example, " A = 'x',  B = 'y', " becomes " A = 'x',  B = 'y'".
                    sUpdateTable1 = "UPDATE AUDIT SET " & sUpdateTable1.Substring(0, sUpdateTable1.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable1
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable2.Length > 0 Then
                    ' An Audit_2 UPDATE is issued only if at least one Audit_2 field or CSSSF flag
                    ' differed. The same rule holds for Audit_3 to Audit_5 below.
                    sUpdateTable2 = "UPDATE AUDIT_2 SET " & sUpdateTable2.Substring(0, sUpdateTable2.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable2
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable3.Length > 0 Then
                    sUpdateTable3 = "UPDATE AUDIT_3 SET " & sUpdateTable3.Substring(0, sUpdateTable3.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable3
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable4.Length > 0 Then
                    sUpdateTable4 = "UPDATE AUDIT_4 SET " & sUpdateTable4.Substring(0, sUpdateTable4.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable4
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable5.Length > 0 Then
                    sUpdateTable5 = "UPDATE AUDIT_5 SET " & sUpdateTable5.Substring(0, sUpdateTable5.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable5
                    cmdUpdate.ExecuteNonQuery()
                End If
            End If

            ' All five readers are closed before their commands are given the next group's queries
            ' and executed again. Closing here also releases the rows read for the Audit group.
            rePrimaryExists.Close()
            reAudit2.Close()
            reAudit3.Close()
            reAudit4.Close()
            reAudit5.Close()

            ' The builders are cleared so that clauses gathered for the Audit tables are not
            ' prefixed to the next group's UPDATE statements.
            sUpdateTable1 = String.Empty
            sUpdateTable2 = String.Empty
            sUpdateTable3 = String.Empty
            sUpdateTable4 = String.Empty
            sUpdateTable5 = String.Empty

            ' The same five commands are pointed at the AuditorComments tables. They keep their
            ' connection and transaction, so only the text changes.
            cmd.CommandText = String.Format("SELECT * FROM AuditorComments WHERE AbsRefID={0}", AbsRefID)
            cmd2.CommandText = String.Format("SELECT * FROM AuditorComments_2 WHERE AbsRefID={0}", AbsRefID)
            cmd3.CommandText = String.Format("SELECT * FROM AuditorComments_3 WHERE AbsRefID={0}", AbsRefID)
            cmd4.CommandText = String.Format("SELECT * FROM AuditorComments_4 WHERE AbsRefID={0}", AbsRefID)
            cmd5.CommandText = String.Format("SELECT * FROM AuditorComments_5 WHERE AbsRefID={0}", AbsRefID)
            rePrimaryExists = cmd.ExecuteReader
            reAudit2 = cmd2.ExecuteReader
            reAudit3 = cmd3.ExecuteReader
            reAudit4 = cmd4.ExecuteReader
            reAudit5 = cmd5.ExecuteReader

            ' As with Audit, the comment updates need a row in all five AuditorComments tables. A
            ' missing row in any of them skips this group without creating anything.
            If rePrimaryExists.Read AndAlso reAudit2.Read AndAlso reAudit3.Read AndAlso reAudit4.Read AndAlso reAudit5.Read Then
                'perform updates...if table records not present we will not attempt to create the record
                For iCounter = 0 To objAComBuffer.Rows.Count - 1
                    sFieldName = objAComBuffer.Rows(iCounter)("FieldName").ToString().ToUpper
                    iTable = objAComBuffer.Rows(iCounter)("FieldAbstractTable")
                    ' This group and the following ones apply no justification, field-specific
                    ' conversion or blank widening. A DBNull stored value and an empty input both
                    ' become empty and compare equal.
                    sNewValue = IIf(IsDBNull(objAComBuffer.Rows(iCounter)("FieldValue")), String.Empty, objAComBuffer.Rows(iCounter)("FieldValue"))
                    ' Empty incoming values are not skipped in this group. A stored comment "x"
                    ' with an empty input writes FIELD = '', which clears it.
                    Select Case iTable
                        Case 1
                            sOldValue = IIf(IsDBNull(rePrimaryExists(sFieldName)), String.Empty, rePrimaryExists(sFieldName))

                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable1 = String.Format("{0} {1} = '{2}', ", sUpdateTable1, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                        Case 2
                            sOldValue = IIf(IsDBNull(reAudit2(sFieldName)), String.Empty, reAudit2(sFieldName))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                        Case 4
                            sOldValue = IIf(IsDBNull(reAudit3(sFieldName)), String.Empty, reAudit3(sFieldName))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable3 = String.Format("{0} {1} = '{2}', ", sUpdateTable3, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                        Case 8
                            sOldValue = IIf(IsDBNull(reAudit4(sFieldName)), String.Empty, reAudit4(sFieldName))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable4 = String.Format("{0} {1} = '{2}', ", sUpdateTable4, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                        Case 16
                            sOldValue = IIf(IsDBNull(reAudit5(sFieldName)), String.Empty, reAudit5(sFieldName))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable5 = String.Format("{0} {1} = '{2}', ", sUpdateTable5, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                        ' Code 31 here works as in the Audit loop: one comparison against the base
                        ' table's value, integers for the first four tables and quoted text for
                        ' the fifth.
                        Case 31
                            sOldValue = IIf(IsDBNull(rePrimaryExists(sFieldName)), String.Empty, rePrimaryExists(sFieldName))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable1 = String.Format("{0} {1} = {2}, ", sUpdateTable1, sFieldName, CInt(sNewValue))
                            End If
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable2 = String.Format("{0} {1} = {2}, ", sUpdateTable2, sFieldName, CInt(sNewValue))
                            End If
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable3 = String.Format("{0} {1} = {2}, ", sUpdateTable3, sFieldName, CInt(sNewValue))
                            End If
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable4 = String.Format("{0} {1} = {2}, ", sUpdateTable4, sFieldName, CInt(sNewValue))
                            End If
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable5 = String.Format("{0} {1} = '{2}', ", sUpdateTable5, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                    End Select
                Next

                ' The statements for the five AuditorComments tables are built and run with the
                ' same two-character trim and per-table emptiness check as for Audit. Unlike
                ' Audit, no clause is forced, so all five may be skipped.
                cmdUpdate.Connection = _conAbsPlus

                If sUpdateTable1.Length > 0 Then
                    sUpdateTable1 = "UPDATE AuditorComments SET " & sUpdateTable1.Substring(0, sUpdateTable1.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable1
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable2.Length > 0 Then
                    sUpdateTable2 = "UPDATE AuditorComments_2 SET " & sUpdateTable2.Substring(0, sUpdateTable2.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable2
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable3.Length > 0 Then
                    sUpdateTable3 = "UPDATE AuditorComments_3 SET " & sUpdateTable3.Substring(0, sUpdateTable3.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable3
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable4.Length > 0 Then
                    sUpdateTable4 = "UPDATE AuditorComments_4 SET " & sUpdateTable4.Substring(0, sUpdateTable4.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable4
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable5.Length > 0 Then
                    sUpdateTable5 = "UPDATE AuditorComments_5 SET " & sUpdateTable5.Substring(0, sUpdateTable5.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable5
                    cmdUpdate.ExecuteNonQuery()
                End If
            End If

            ' The comment readers are closed before the commands move on to Classifications, and
            ' the builders are reset just after.
            rePrimaryExists.Close()
            reAudit2.Close()
            reAudit3.Close()
            reAudit4.Close()
            reAudit5.Close()

            sUpdateTable1 = String.Empty
            sUpdateTable2 = String.Empty
            sUpdateTable3 = String.Empty
            sUpdateTable4 = String.Empty
            sUpdateTable5 = String.Empty

            ' The Classifications group reuses the same five commands and readers. Its update
            ' needs a row in all five Classifications tables.
            cmd.CommandText = String.Format("SELECT * FROM Classifications WHERE AbsRefID={0}", AbsRefID)
            cmd2.CommandText = String.Format("SELECT * FROM Classifications_2 WHERE AbsRefID={0}", AbsRefID)
            cmd3.CommandText = String.Format("SELECT * FROM Classifications_3 WHERE AbsRefID={0}", AbsRefID)
            cmd4.CommandText = String.Format("SELECT * FROM Classifications_4 WHERE AbsRefID={0}", AbsRefID)
            cmd5.CommandText = String.Format("SELECT * FROM Classifications_5 WHERE AbsRefID={0}", AbsRefID)

            rePrimaryExists = cmd.ExecuteReader
            reAudit2 = cmd2.ExecuteReader
            reAudit3 = cmd3.ExecuteReader
            reAudit4 = cmd4.ExecuteReader
            reAudit5 = cmd5.ExecuteReader

            If rePrimaryExists.Read AndAlso reAudit2.Read AndAlso reAudit3.Read AndAlso reAudit4.Read AndAlso reAudit5.Read Then
                'perform updates...if table records not present we will not attempt to create the record
                For iCounter = 0 To objClsBuffer.Rows.Count - 1
                    sFieldName = objClsBuffer.Rows(iCounter)("FieldName").ToString().ToUpper
                    iTable = objClsBuffer.Rows(iCounter)("FieldAbstractTable")
                    sNewValue = IIf(IsDBNull(objClsBuffer.Rows(iCounter)("FieldValue")), String.Empty, objClsBuffer.Rows(iCounter)("FieldValue"))
                    ' Empty incoming values are skipped entirely in this group. An empty
                    ' classification in the buffer therefore never clears a stored one, unlike the
                    ' comment groups.
                    If sNewValue <> String.Empty Then
                        Select Case iTable
                            Case 1
                                sOldValue = IIf(IsDBNull(rePrimaryExists(sFieldName)), String.Empty, rePrimaryExists(sFieldName))

                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable1 = String.Format("{0} {1} = '{2}', ", sUpdateTable1, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 2
                                sOldValue = IIf(IsDBNull(reAudit2(sFieldName)), String.Empty, reAudit2(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 4
                                sOldValue = IIf(IsDBNull(reAudit3(sFieldName)), String.Empty, reAudit3(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable3 = String.Format("{0} {1} = '{2}', ", sUpdateTable3, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 8
                                sOldValue = IIf(IsDBNull(reAudit4(sFieldName)), String.Empty, reAudit4(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable4 = String.Format("{0} {1} = '{2}', ", sUpdateTable4, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 16
                                sOldValue = IIf(IsDBNull(reAudit5(sFieldName)), String.Empty, reAudit5(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable5 = String.Format("{0} {1} = '{2}', ", sUpdateTable5, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 31
                                sOldValue = IIf(IsDBNull(rePrimaryExists(sFieldName)), String.Empty, rePrimaryExists(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable1 = String.Format("{0} {1} = {2}, ", sUpdateTable1, sFieldName, CInt(sNewValue))
                                End If
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable2 = String.Format("{0} {1} = {2}, ", sUpdateTable2, sFieldName, CInt(sNewValue))
                                End If
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable3 = String.Format("{0} {1} = {2}, ", sUpdateTable3, sFieldName, CInt(sNewValue))
                                End If
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable4 = String.Format("{0} {1} = {2}, ", sUpdateTable4, sFieldName, CInt(sNewValue))
                                End If
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable5 = String.Format("{0} {1} = '{2}', ", sUpdateTable5, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                        End Select
                    End If
                Next

                cmdUpdate.Connection = _conAbsPlus

                ' The Classifications UPDATE statements are issued per table only where some field
                ' differed, with the trailing ", " removed.
                If sUpdateTable1.Length > 0 Then
                    sUpdateTable1 = "UPDATE Classifications SET " & sUpdateTable1.Substring(0, sUpdateTable1.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable1
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable2.Length > 0 Then
                    sUpdateTable2 = "UPDATE Classifications_2 SET " & sUpdateTable2.Substring(0, sUpdateTable2.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable2
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable3.Length > 0 Then
                    sUpdateTable3 = "UPDATE Classifications_3 SET " & sUpdateTable3.Substring(0, sUpdateTable3.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable3
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable4.Length > 0 Then
                    sUpdateTable4 = "UPDATE Classifications_4 SET " & sUpdateTable4.Substring(0, sUpdateTable4.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable4
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable5.Length > 0 Then
                    sUpdateTable5 = "UPDATE Classifications_5 SET " & sUpdateTable5.Substring(0, sUpdateTable5.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable5
                    cmdUpdate.ExecuteNonQuery()
                End If
            End If

            ' The Classifications readers are closed and the builders cleared before Discrepancys
            ' is queried, so no rows or clauses carry over.
            rePrimaryExists.Close()
            reAudit2.Close()
            reAudit3.Close()
            reAudit4.Close()
            reAudit5.Close()

            sUpdateTable1 = String.Empty
            sUpdateTable2 = String.Empty
            sUpdateTable3 = String.Empty
            sUpdateTable4 = String.Empty
            sUpdateTable5 = String.Empty

            ' The Discrepancys group follows the same pattern as Classifications, including the
            ' need for rows in all five tables.
            cmd.CommandText = String.Format("SELECT * FROM Discrepancys WHERE AbsRefID={0}", AbsRefID)
            cmd2.CommandText = String.Format("SELECT * FROM Discrepancys_2 WHERE AbsRefID={0}", AbsRefID)
            cmd3.CommandText = String.Format("SELECT * FROM Discrepancys_3 WHERE AbsRefID={0}", AbsRefID)
            cmd4.CommandText = String.Format("SELECT * FROM Discrepancys_4 WHERE AbsRefID={0}", AbsRefID)
            cmd5.CommandText = String.Format("SELECT * FROM Discrepancys_5 WHERE AbsRefID={0}", AbsRefID)

            rePrimaryExists = cmd.ExecuteReader
            reAudit2 = cmd2.ExecuteReader
            reAudit3 = cmd3.ExecuteReader
            reAudit4 = cmd4.ExecuteReader
            reAudit5 = cmd5.ExecuteReader

            If rePrimaryExists.Read AndAlso reAudit2.Read AndAlso reAudit3.Read AndAlso reAudit4.Read AndAlso reAudit5.Read Then
                'perform updates...if table records not present we will not attempt to create the record
                For iCounter = 0 To objDisBuffer.Rows.Count - 1
                    sFieldName = objDisBuffer.Rows(iCounter)("FieldName").ToString().ToUpper
                    iTable = objDisBuffer.Rows(iCounter)("FieldAbstractTable")
                    sNewValue = IIf(IsDBNull(objDisBuffer.Rows(iCounter)("FieldValue")), String.Empty, objDisBuffer.Rows(iCounter)("FieldValue"))
                    ' As with Classifications, empty incoming discrepancy values add no clause, so
                    ' stored values are only ever replaced by non-empty ones.
                    If sNewValue <> String.Empty Then
                        Select Case iTable
                            Case 1
                                sOldValue = IIf(IsDBNull(rePrimaryExists(sFieldName)), String.Empty, rePrimaryExists(sFieldName))

                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable1 = String.Format("{0} {1} = '{2}', ", sUpdateTable1, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 2
                                sOldValue = IIf(IsDBNull(reAudit2(sFieldName)), String.Empty, reAudit2(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 4
                                sOldValue = IIf(IsDBNull(reAudit3(sFieldName)), String.Empty, reAudit3(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable3 = String.Format("{0} {1} = '{2}', ", sUpdateTable3, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 8
                                sOldValue = IIf(IsDBNull(reAudit4(sFieldName)), String.Empty, reAudit4(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable4 = String.Format("{0} {1} = '{2}', ", sUpdateTable4, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 16
                                sOldValue = IIf(IsDBNull(reAudit5(sFieldName)), String.Empty, reAudit5(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable5 = String.Format("{0} {1} = '{2}', ", sUpdateTable5, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 31
                                sOldValue = IIf(IsDBNull(rePrimaryExists(sFieldName)), String.Empty, rePrimaryExists(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable1 = String.Format("{0} {1} = {2}, ", sUpdateTable1, sFieldName, CInt(sNewValue))
                                End If
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable2 = String.Format("{0} {1} = {2}, ", sUpdateTable2, sFieldName, CInt(sNewValue))
                                End If
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable3 = String.Format("{0} {1} = {2}, ", sUpdateTable3, sFieldName, CInt(sNewValue))
                                End If
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable4 = String.Format("{0} {1} = {2}, ", sUpdateTable4, sFieldName, CInt(sNewValue))
                                End If
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable5 = String.Format("{0} {1} = '{2}', ", sUpdateTable5, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                        End Select
                    End If
                Next

                cmdUpdate.Connection = _conAbsPlus

                ' One UPDATE is issued per Discrepancys table that collected any clause. The WHERE
                ' clause limits each one to the row for this AbsRefID.
                If sUpdateTable1.Length > 0 Then
                    sUpdateTable1 = "UPDATE Discrepancys SET " & sUpdateTable1.Substring(0, sUpdateTable1.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable1
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable2.Length > 0 Then
                    sUpdateTable2 = "UPDATE Discrepancys_2 SET " & sUpdateTable2.Substring(0, sUpdateTable2.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable2
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable3.Length > 0 Then
                    sUpdateTable3 = "UPDATE Discrepancys_3 SET " & sUpdateTable3.Substring(0, sUpdateTable3.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable3
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable4.Length > 0 Then
                    sUpdateTable4 = "UPDATE Discrepancys_4 SET " & sUpdateTable4.Substring(0, sUpdateTable4.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable4
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable5.Length > 0 Then
                    sUpdateTable5 = "UPDATE Discrepancys_5 SET " & sUpdateTable5.Substring(0, sUpdateTable5.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable5
                    cmdUpdate.ExecuteNonQuery()
                End If
            End If

            rePrimaryExists.Close()
            reAudit2.Close()
            reAudit3.Close()
            reAudit4.Close()
            reAudit5.Close()

            sUpdateTable1 = String.Empty
            sUpdateTable2 = String.Empty
            sUpdateTable3 = String.Empty
            sUpdateTable4 = String.Empty
            sUpdateTable5 = String.Empty

            ' The Reconcile_Comments group is handled like AuditorComments. It needs rows in all
            ' five tables before any update.
            cmd.CommandText = String.Format("SELECT * FROM Reconcile_Comments WHERE AbsRefID={0}", AbsRefID)
            cmd2.CommandText = String.Format("SELECT * FROM Reconcile_Comments_2 WHERE AbsRefID={0}", AbsRefID)
            cmd3.CommandText = String.Format("SELECT * FROM Reconcile_Comments_3 WHERE AbsRefID={0}", AbsRefID)
            cmd4.CommandText = String.Format("SELECT * FROM Reconcile_Comments_4 WHERE AbsRefID={0}", AbsRefID)
            cmd5.CommandText = String.Format("SELECT * FROM Reconcile_Comments_5 WHERE AbsRefID={0}", AbsRefID)

            rePrimaryExists = cmd.ExecuteReader
            reAudit2 = cmd2.ExecuteReader
            reAudit3 = cmd3.ExecuteReader
            reAudit4 = cmd4.ExecuteReader
            reAudit5 = cmd5.ExecuteReader

            If rePrimaryExists.Read AndAlso reAudit2.Read AndAlso reAudit3.Read AndAlso reAudit4.Read AndAlso reAudit5.Read Then
                'perform updates...if table records not present we will not attempt to create the record
                For iCounter = 0 To objRComBuffer.Rows.Count - 1
                    sFieldName = objRComBuffer.Rows(iCounter)("FieldName").ToString().ToUpper
                    iTable = objRComBuffer.Rows(iCounter)("FieldAbstractTable")
                    sNewValue = IIf(IsDBNull(objRComBuffer.Rows(iCounter)("FieldValue")), String.Empty, objRComBuffer.Rows(iCounter)("FieldValue"))
                    ' Empty values are not skipped here, so clearing a reconcile comment in the
                    ' buffer clears it in the database.
                    Select Case iTable
                        Case 1
                            sOldValue = IIf(IsDBNull(rePrimaryExists(sFieldName)), String.Empty, rePrimaryExists(sFieldName))

                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable1 = String.Format("{0} {1} = '{2}', ", sUpdateTable1, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                        Case 2
                            sOldValue = IIf(IsDBNull(reAudit2(sFieldName)), String.Empty, reAudit2(sFieldName))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                        Case 4
                            sOldValue = IIf(IsDBNull(reAudit3(sFieldName)), String.Empty, reAudit3(sFieldName))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable3 = String.Format("{0} {1} = '{2}', ", sUpdateTable3, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                        Case 8
                            sOldValue = IIf(IsDBNull(reAudit4(sFieldName)), String.Empty, reAudit4(sFieldName))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable4 = String.Format("{0} {1} = '{2}', ", sUpdateTable4, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                        Case 16
                            sOldValue = IIf(IsDBNull(reAudit5(sFieldName)), String.Empty, reAudit5(sFieldName))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable5 = String.Format("{0} {1} = '{2}', ", sUpdateTable5, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                        Case 31
                            sOldValue = IIf(IsDBNull(rePrimaryExists(sFieldName)), String.Empty, rePrimaryExists(sFieldName))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable1 = String.Format("{0} {1} = {2}, ", sUpdateTable1, sFieldName, CInt(sNewValue))
                            End If
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable2 = String.Format("{0} {1} = {2}, ", sUpdateTable2, sFieldName, CInt(sNewValue))
                            End If
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable3 = String.Format("{0} {1} = {2}, ", sUpdateTable3, sFieldName, CInt(sNewValue))
                            End If
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable4 = String.Format("{0} {1} = {2}, ", sUpdateTable4, sFieldName, CInt(sNewValue))
                            End If
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable5 = String.Format("{0} {1} = '{2}', ", sUpdateTable5, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                    End Select
                Next

                cmdUpdate.Connection = _conAbsPlus

                ' The Reconcile_Comments UPDATE statements run per table only where a difference
                ' was found.
                If sUpdateTable1.Length > 0 Then
                    sUpdateTable1 = "UPDATE Reconcile_Comments SET " & sUpdateTable1.Substring(0, sUpdateTable1.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable1
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable2.Length > 0 Then
                    sUpdateTable2 = "UPDATE Reconcile_Comments_2 SET " & sUpdateTable2.Substring(0, sUpdateTable2.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable2
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable3.Length > 0 Then
                    sUpdateTable3 = "UPDATE Reconcile_Comments_3 SET " & sUpdateTable3.Substring(0, sUpdateTable3.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable3
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable4.Length > 0 Then
                    sUpdateTable4 = "UPDATE Reconcile_Comments_4 SET " & sUpdateTable4.Substring(0, sUpdateTable4.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable4
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable5.Length > 0 Then
                    sUpdateTable5 = "UPDATE Reconcile_Comments_5 SET " & sUpdateTable5.Substring(0, sUpdateTable5.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable5
                    cmdUpdate.ExecuteNonQuery()
                End If
            End If

            rePrimaryExists.Close()
            reAudit2.Close()
            reAudit3.Close()
            reAudit4.Close()
            reAudit5.Close()

            sUpdateTable1 = String.Empty
            sUpdateTable2 = String.Empty
            sUpdateTable3 = String.Empty
            sUpdateTable4 = String.Empty
            sUpdateTable5 = String.Empty

            ' The Types group uses the Classifications pattern: rows in all five tables are
            ' needed, and empty inputs are ignored.
            cmd.CommandText = String.Format("SELECT * FROM Types WHERE AbsRefID={0}", AbsRefID)
            cmd2.CommandText = String.Format("SELECT * FROM Types_2 WHERE AbsRefID={0}", AbsRefID)
            cmd3.CommandText = String.Format("SELECT * FROM Types_3 WHERE AbsRefID={0}", AbsRefID)
            cmd4.CommandText = String.Format("SELECT * FROM Types_4 WHERE AbsRefID={0}", AbsRefID)
            cmd5.CommandText = String.Format("SELECT * FROM Types_5 WHERE AbsRefID={0}", AbsRefID)

            rePrimaryExists = cmd.ExecuteReader
            reAudit2 = cmd2.ExecuteReader
            reAudit3 = cmd3.ExecuteReader
            reAudit4 = cmd4.ExecuteReader
            reAudit5 = cmd5.ExecuteReader

            If rePrimaryExists.Read AndAlso reAudit2.Read AndAlso reAudit3.Read AndAlso reAudit4.Read AndAlso reAudit5.Read Then
                'perform updates...if table records not present we will not attempt to create the record
                For iCounter = 0 To objTypBuffer.Rows.Count - 1
                    sFieldName = objTypBuffer.Rows(iCounter)("FieldName").ToString().ToUpper
                    iTable = objTypBuffer.Rows(iCounter)("FieldAbstractTable")
                    sNewValue = IIf(IsDBNull(objTypBuffer.Rows(iCounter)("FieldValue")), String.Empty, objTypBuffer.Rows(iCounter)("FieldValue"))
                    ' An empty type value adds no clause, so a stored type is never cleared
                    ' through this method.
                    If sNewValue <> String.Empty Then
                        Select Case iTable
                            Case 1
                                sOldValue = IIf(IsDBNull(rePrimaryExists(sFieldName)), String.Empty, rePrimaryExists(sFieldName))

                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable1 = String.Format("{0} {1} = '{2}', ", sUpdateTable1, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 2
                                sOldValue = IIf(IsDBNull(reAudit2(sFieldName)), String.Empty, reAudit2(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable2 = String.Format("{0} {1} = '{2}', ", sUpdateTable2, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 4
                                sOldValue = IIf(IsDBNull(reAudit3(sFieldName)), String.Empty, reAudit3(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable3 = String.Format("{0} {1} = '{2}', ", sUpdateTable3, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 8
                                sOldValue = IIf(IsDBNull(reAudit4(sFieldName)), String.Empty, reAudit4(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable4 = String.Format("{0} {1} = '{2}', ", sUpdateTable4, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 16
                                sOldValue = IIf(IsDBNull(reAudit5(sFieldName)), String.Empty, reAudit5(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable5 = String.Format("{0} {1} = '{2}', ", sUpdateTable5, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                            Case 31
                                sOldValue = IIf(IsDBNull(rePrimaryExists(sFieldName)), String.Empty, rePrimaryExists(sFieldName))
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable1 = String.Format("{0} {1} = {2}, ", sUpdateTable1, sFieldName, CInt(sNewValue))
                                End If
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable2 = String.Format("{0} {1} = {2}, ", sUpdateTable2, sFieldName, CInt(sNewValue))
                                End If
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable3 = String.Format("{0} {1} = {2}, ", sUpdateTable3, sFieldName, CInt(sNewValue))
                                End If
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable4 = String.Format("{0} {1} = {2}, ", sUpdateTable4, sFieldName, CInt(sNewValue))
                                End If
                                If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                    sUpdateTable5 = String.Format("{0} {1} = '{2}', ", sUpdateTable5, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                                End If
                        End Select
                    End If
                Next

                cmdUpdate.Connection = _conAbsPlus

                ' Each Types table with a changed field gets one UPDATE inside the shared
                ' transaction.
                If sUpdateTable1.Length > 0 Then
                    sUpdateTable1 = "UPDATE Types SET " & sUpdateTable1.Substring(0, sUpdateTable1.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable1
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable2.Length > 0 Then
                    sUpdateTable2 = "UPDATE Types_2 SET " & sUpdateTable2.Substring(0, sUpdateTable2.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable2
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable3.Length > 0 Then
                    sUpdateTable3 = "UPDATE Types_3 SET " & sUpdateTable3.Substring(0, sUpdateTable3.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable3
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable4.Length > 0 Then
                    sUpdateTable4 = "UPDATE Types_4 SET " & sUpdateTable4.Substring(0, sUpdateTable4.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable4
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable5.Length > 0 Then
                    sUpdateTable5 = "UPDATE Types_5 SET " & sUpdateTable5.Substring(0, sUpdateTable5.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable5
                    cmdUpdate.ExecuteNonQuery()
                End If
            End If

            rePrimaryExists.Close()
            reAudit2.Close()
            reAudit3.Close()
            reAudit4.Close()
            reAudit5.Close()

            sUpdateTable1 = String.Empty
            sUpdateTable2 = String.Empty
            sUpdateTable3 = String.Empty
            sUpdateTable4 = String.Empty
            sUpdateTable5 = String.Empty

            ' AuditErrors is the last group processed. Its values are treated as flags rather than
            ' text.
            cmd.CommandText = String.Format("SELECT * FROM AuditErrors WHERE AbsRefID={0}", AbsRefID)
            cmd2.CommandText = String.Format("SELECT * FROM AuditErrors_2 WHERE AbsRefID={0}", AbsRefID)
            cmd3.CommandText = String.Format("SELECT * FROM AuditErrors_3 WHERE AbsRefID={0}", AbsRefID)
            cmd4.CommandText = String.Format("SELECT * FROM AuditErrors_4 WHERE AbsRefID={0}", AbsRefID)
            cmd5.CommandText = String.Format("SELECT * FROM AuditErrors_5 WHERE AbsRefID={0}", AbsRefID)

            rePrimaryExists = cmd.ExecuteReader
            reAudit2 = cmd2.ExecuteReader
            reAudit3 = cmd3.ExecuteReader
            reAudit4 = cmd4.ExecuteReader
            reAudit5 = cmd5.ExecuteReader

            If rePrimaryExists.Read AndAlso reAudit2.Read AndAlso reAudit3.Read AndAlso reAudit4.Read AndAlso reAudit5.Read Then
                'perform updates...if table records not present we will not attempt to create the record
                For iCounter = 0 To objErrBuffer.Rows.Count - 1
                    sFieldName = objErrBuffer.Rows(iCounter)("FieldName").ToString().ToUpper
                    iTable = objErrBuffer.Rows(iCounter)("FieldAbstractTable")
                    sNewValue = IIf(IsDBNull(objErrBuffer.Rows(iCounter)("FieldValue")), String.Empty, objErrBuffer.Rows(iCounter)("FieldValue"))
                    ' Inputs are normalized so that "", "0" and "False" all become "False", and
                    ' "1" and "True" become "True". Any other text, such as "2", passes through
                    ' unchanged and is written as a number by ToSqlFlag.
                    If sNewValue = String.Empty Or sNewValue = "0" Or sNewValue = "False" Then
                        sNewValue = "False"
                    ElseIf sNewValue = "1" Or sNewValue = "True" Then
                        sNewValue = "True"
                    End If
                    Select Case iTable
                        Case 1
                            ' A stored Boolean column converts to "True" or "False" text. Because
                            ' the comparison ignores case, a stored True and an incoming "1"
                            ' compare equal and no clause is added.
                            sOldValue = IIf(IsDBNull(rePrimaryExists(sFieldName)), String.Empty, rePrimaryExists(sFieldName))

                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                ' For tables 1, 2 and 4 the flag is written unquoted through
                                ' ToSqlFlag: True and False stay as literals, and other text must
                                ' parse as a decimal or the save rolls back.
                                sUpdateTable1 = String.Format("{0} {1} = {2}, ", sUpdateTable1, sFieldName, ToSqlFlag(sNewValue.TrimEnd(" "c)))
                            End If
                        Case 2
                            sOldValue = IIf(IsDBNull(reAudit2(sFieldName)), String.Empty, reAudit2(sFieldName))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable2 = String.Format("{0} {1} = {2}, ", sUpdateTable2, sFieldName, ToSqlFlag(sNewValue.TrimEnd(" "c)))
                            End If
                        Case 4
                            sOldValue = IIf(IsDBNull(reAudit3(sFieldName)), String.Empty, reAudit3(sFieldName))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable3 = String.Format("{0} {1} = {2}, ", sUpdateTable3, sFieldName, ToSqlFlag(sNewValue.TrimEnd(" "c)))
                            End If
                        Case 8
                            sOldValue = IIf(IsDBNull(reAudit4(sFieldName)), String.Empty, reAudit4(sFieldName))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                ' Tables 8 and 16 of this group receive the normalized flag as
                                ' quoted text, such as 'True', not as an unquoted literal.
                                sUpdateTable4 = String.Format("{0} {1} = '{2}', ", sUpdateTable4, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                        Case 16
                            sOldValue = IIf(IsDBNull(reAudit5(sFieldName)), String.Empty, reAudit5(sFieldName))
                            If String.Compare(sOldValue, sNewValue, True) <> 0 Then
                                sUpdateTable5 = String.Format("{0} {1} = '{2}', ", sUpdateTable5, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                        Case 31
                            sOldValue = IIf(IsDBNull(rePrimaryExists(sFieldName)), String.Empty, rePrimaryExists(sFieldName))
                            ' For code 31 in this group, the stored value is compared with
                            ' AbsRefID's text, not with the incoming value. A clause is added only
                            ' when the stored value differs from the record's own identifier.
                            If String.Compare(sOldValue, CStr(AbsRefID), True) <> 0 Then
                                sUpdateTable1 = String.Format("{0} {1} = {2}, ", sUpdateTable1, sFieldName, CInt(sNewValue))
                            End If
                            If String.Compare(sOldValue, CStr(AbsRefID), True) <> 0 Then
                                sUpdateTable2 = String.Format("{0} {1} = {2}, ", sUpdateTable2, sFieldName, CInt(sNewValue))
                            End If
                            If String.Compare(sOldValue, CStr(AbsRefID), True) <> 0 Then
                                sUpdateTable3 = String.Format("{0} {1} = {2}, ", sUpdateTable3, sFieldName, CInt(sNewValue))
                            End If
                            If String.Compare(sOldValue, CStr(AbsRefID), True) <> 0 Then
                                sUpdateTable4 = String.Format("{0} {1} = {2}, ", sUpdateTable4, sFieldName, CInt(sNewValue))
                            End If
                            If String.Compare(sOldValue, CStr(AbsRefID), True) <> 0 Then
                                sUpdateTable5 = String.Format("{0} {1} = '{2}', ", sUpdateTable5, sFieldName, sNewValue.TrimEnd(" "c).Replace("'", "''"))
                            End If
                    End Select
                Next

                cmdUpdate.Connection = _conAbsPlus

                ' The AuditErrors UPDATE statements are the last writes before the commit, again
                ' one per table that collected clauses.
                If sUpdateTable1.Length > 0 Then
                    sUpdateTable1 = "UPDATE AuditErrors SET " & sUpdateTable1.Substring(0, sUpdateTable1.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable1
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable2.Length > 0 Then
                    sUpdateTable2 = "UPDATE AuditErrors_2 SET " & sUpdateTable2.Substring(0, sUpdateTable2.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable2
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable3.Length > 0 Then
                    sUpdateTable3 = "UPDATE AuditErrors_3 SET " & sUpdateTable3.Substring(0, sUpdateTable3.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable3
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable4.Length > 0 Then
                    sUpdateTable4 = "UPDATE AuditErrors_4 SET " & sUpdateTable4.Substring(0, sUpdateTable4.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable4
                    cmdUpdate.ExecuteNonQuery()
                End If

                If sUpdateTable5.Length > 0 Then
                    sUpdateTable5 = "UPDATE AuditErrors_5 SET " & sUpdateTable5.Substring(0, sUpdateTable5.Length - 2) & " WHERE AbsRefID = " & AbsRefID
                    cmdUpdate.CommandText = sUpdateTable5
                    cmdUpdate.ExecuteNonQuery()
                End If
            End If

            rePrimaryExists.Close()
            reAudit2.Close()
            reAudit3.Close()
            reAudit4.Close()
            reAudit5.Close()

            sUpdateTable1 = String.Empty
            sUpdateTable2 = String.Empty
            sUpdateTable3 = String.Empty
            sUpdateTable4 = String.Empty
            sUpdateTable5 = String.Empty

            ' The commit is reached only after all seven groups ran without an exception. Until
            ' then, none of the UPDATE statements is permanent.
            tran.Commit()

            ' On the update path the identifier is returned unchanged. The Finally block still
            ' runs after this Return.
            Return AbsRefID
        Catch ex As Exception
            ' On failure the error is logged, the transaction rolled back, the user shown a
            ' warning and the error rethrown to the caller.
            Log.Write("AbstractPlus.DAL\DataManager.SaveAuditAbstract" & Environment.NewLine & "Transaction Rolledback", ex.Message, True)
            ' Rolling back here discards every UPDATE issued so far in every group. No partial
            ' save of some groups can remain.
            tran.Rollback()
            ' The warning box is modal, so the rethrow below waits until the user dismisses it,
            ' and the caller sees the exception only after that.
            MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Throw without an argument rethrows the caught exception with its original stack
            ' trace for the caller's own handling.
            Throw
        Finally
            ' rePrimaryExists needs no Nothing check because it was assigned before the Try. The
            ' sibling readers may still be Nothing if an earlier ExecuteReader failed, hence their
            ' checks.
            rePrimaryExists.Close()
            If reAudit2 IsNot Nothing Then reAudit2.Close()
            If reAudit3 IsNot Nothing Then reAudit3.Close()
            If reAudit4 IsNot Nothing Then reAudit4.Close()
            If reAudit5 IsNot Nothing Then reAudit5.Close()
            ' All six commands are disposed on both the commit and the failure paths. The
            ' transaction object is left as it is after Commit or Rollback.
            cmd.Dispose()
            cmd2.Dispose()
            cmd3.Dispose()
            cmd4.Dispose()
            cmd5.Dispose()
            cmdUpdate.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Parses the trimmed text as a decimal under the invariant culture and writes it back the same
    ''' way. This gives a dot decimal separator and plain digits: "1e3" becomes "1000" and " 7.50 "
    ''' becomes "7.50". Thousands separators, currency signs and empty text raise an exception.
    ''' </summary>
    Private Shared Function ToSqlNumber(ByVal sValue As String) As String
        Return Decimal.Parse(sValue.Trim, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Returns "True" or "False" as they are, case-sensitively, for use as unquoted Boolean
    ''' literals. Any other text goes through ToSqlNumber, so "2" gives "2" and "yes" raises an
    ''' exception.
    ''' </summary>
    Private Shared Function ToSqlFlag(ByVal sValue As String) As String
        If sValue = "True" OrElse sValue = "False" Then Return sValue
        Return ToSqlNumber(sValue)
    End Function

#End Region

End Class
