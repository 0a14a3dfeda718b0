' Saves an edited audit abstract by comparing each incoming field value with the row already
' stored for the reference id, and issuing UPDATE statements only for columns that differ. An
' abstract's data lives in seven table groups: Audit, AuditorComments, Classifications,
' Discrepancys, Reconcile_Comments, Types and AuditErrors. Each group is split into a base table
' plus _2 to _5 siblings, and each buffer row's FieldAbstractTable picks the sibling. The groups
' run in that order inside one ReadCommitted transaction, reusing the same five commands and
' readers, so each group must close its readers before the next re-points the commands. When no
' Audit row exists, SaveNewAuditAbstract does the whole save instead.
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.Environment
Imports AbstractPlus.Entities
Imports AbstractPlus.Utility
Imports AbstractPlus.InterOp
Imports AbstractPlus.Logger
Imports System.Windows.Forms

Partial Public Class DBManager

#Region " Public Methods "
    ''' <summary>
    ''' Returns AbsRefID after a committed update, or the result of SaveNewAuditAbstract when no
    ''' Audit row exists yet. objNAACCRLayout feeds the Audit group, and the other six buffers feed
    ''' AuditorComments, Classifications, Discrepancys, Reconcile_Comments, Types and AuditErrors in
    ''' that order. Every buffer row needs FieldName, FieldAbstractTable and FieldValue columns, and
    ''' the layout also reads FieldJustify, FieldLength and FieldProtected. UserID and iStatus are
    ''' only passed on to the new-record path, and bOffLoad only decides whether DateOffloaded is
    ''' stamped.
    ''' </summary>
    Public Function SaveAuditAbstract(ByVal AbsRefID As Int64, _
                                 ByVal objAComBuffer As DataTable, _
                                 ByVal objClsBuffer As DataTable, _
                                 ByVal objDisBuffer As DataTable, _
                                 ByVal objRComBuffer As DataTable, _
                                 ByVal objTypBuffer As DataTable, _
                                 ByVal objErrBuffer As DataTable, _
                                 ByVal objNAACCRLayout As DataTable, _
                                 ByVal UserID As String, _
                                 ByVal iStatus As Integer, _
                                 ByVal iErrorCount As Integer, _
                                 Optional ByVal bOffLoad As Boolean = False) As Int64

        ' Holds the current row's FieldAbstractTable code, which selects the sibling table and
        ' reader the column belongs to (1, 2, 4, 8, 16, or 31 for all five).
        Dim fldAbstract As Integer
        Dim colid As Integer
        ' fieldvalue is the incoming text after any reformatting; oldvalue is the stored value
        ' read back as text, so change detection is always a string comparison.
        Dim fieldvalue As String
        Dim oldvalue As String
        Dim FieldName As String

        ' These three values are captured inside the layout loop and used only after it ends, as
        ' inputs to the Recodes computation; if the layout lacks those fields they stay empty.
        Dim strSite As String = String.Empty
        Dim strSiteICDO2 As String = String.Empty
        Dim strSiteFactText As String = String.Empty
        ' Captured from the raw FieldValue so the combined NameX column can be written once after
        ' the loop, whatever order the name fields appear in.
        Dim strPatientFirstName As String = String.Empty
        Dim strPatientLastName As String = String.Empty

        ' Used first for the existence check and then reused as the base-table reader command for
        ' every group, so its CommandText is overwritten before each group.
        Dim command As New OleDbCommand

        'First check to see if there is a Audit record for this 
        'AbstractID.  If there is not then that means that the
        'record was probably created by ATAC and then offloaded.
        'Then it was updated on the web and now it has to be resaved
        'to ATAC.  If not check for changes and save them to the database.
        command.CommandText = String.Format("SELECT AbsRefID FROM Audit WHERE AbsRefID = {0}", AbsRefID)
        ' This check runs before any transaction is opened, so the new-record path below never
        ' touches the transaction created later.
        command.Connection = _conAbsPlus
        ' Only whether a row exists matters here; the reader is closed on both branches before
        ' anything else runs on the connection.
        Dim rs As OleDbDataReader = command.ExecuteReader()
        If Not rs.Read() Then
            'There is no record here.  We need to save everything in the AuditBuffers
            'into the database as a new record.  It should be ok to use the passed
            'AbsRefID as it would have come from the web side.
            rs.Close()
            ' The existing reference id is reused, App.RecordVersion supplies the version, and
            ' bOffLoad is not passed on. Assigning to the function name sets the return value that
            ' Exit Function then hands back.
            SaveAuditAbstract = SaveNewAuditAbstract(AbsRefID, _
                                                     objAComBuffer, _
                                                     objClsBuffer, _
                                                     objDisBuffer, _
                                                     objRComBuffer, _
                                                     objTypBuffer, _
                                                     objErrBuffer, _
                                                     objNAACCRLayout, _
                                                     UserID, _
                                                     iStatus, _
                                                     App.RecordVersion, _
                                                     iErrorCount)
            ' Only the first command exists at this point, so it is the only object to dispose on
            ' this early return.
            command.Dispose()
            Exit Function
        Else
            rs.Close()
        End If

        ' Every command below is attached to this transaction, so the seven groups of updates
        ' either all commit together at the end or all roll back in the Catch block.
        Dim trans As OleDbTransaction = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)

        ' Retrieve all of the databases tables
        Dim commandTable02 As New OleDbCommand(String.Format("SELECT * FROM Audit_2 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, trans)
        ' The four sibling commands start on the Audit group and later get new CommandText for
        ' each group, staying enlisted in the same transaction throughout.
        Dim commandTable03 As New OleDbCommand(String.Format("SELECT * FROM Audit_3 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, trans)
        Dim commandTable04 As New OleDbCommand(String.Format("SELECT * FROM Audit_4 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, trans)
        Dim commandTable05 As New OleDbCommand(String.Format("SELECT * FROM Audit_5 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, trans)

        ' Only assigned when the Audit group runs, because the recode values depend on fields
        ' collected during that loop.
        Dim cmd As AbstractPlus.InterOp.Recodes
        ' A single command carries every UPDATE in this method; its CommandText and parameters are
        ' replaced before each execution.
        Dim objSaveAudit As New OleDbCommand
        objSaveAudit.Connection = _conAbsPlus

        ' The base reader command was created before the transaction began, so it has to be
        ' enlisted explicitly before it runs inside it.
        command.Transaction = trans
        objSaveAudit.Transaction = trans

        ' Start as Nothing so the Finally block can tell which sibling readers were actually
        ' opened if a failure happens early.
        Dim rs2 As OleDbDataReader = Nothing
        Dim rs3 As OleDbDataReader = Nothing
        Dim rs4 As OleDbDataReader = Nothing
        Dim rs5 As OleDbDataReader = Nothing

        ' Each builder collects "COLUMN = value, " fragments for one table of the current group:
        ' base, _2, _3, _4 and _5 in that order. Each is turned into an UPDATE after the loop and
        ' then reset for the next group.
        Dim strUpdateCmd = String.Empty
        Dim strUpdateCmd2 = String.Empty
        Dim strUpdateCmd3 = String.Empty
        Dim strUpdateCmd4 = String.Empty
        Dim strUpdateCmd5 = String.Empty
        ' lstParams holds values for ? markers in the base-table UPDATE of the Audit and
        ' AuditErrors groups; lstParams2 and lstParams3 serve only the AuditErrors _2 and _3
        ' updates. Their order must match the order of the markers in the SQL text.
        Dim lstParams As New List(Of Object)
        Dim lstParams2 As New List(Of Object)
        Dim lstParams3 As New List(Of Object)

        ' Any exception from here on, whether from a missing column, a failed conversion or a
        ' database error, reaches the Catch and undoes every update made so far.
        Try
            ' The four sibling readers stay open at the same time as the base reader, because each
            ' layout row may point into any of the five tables.
            rs2 = commandTable02.ExecuteReader
            rs3 = commandTable03.ExecuteReader
            rs4 = commandTable04.ExecuteReader
            rs5 = commandTable05.ExecuteReader
            'Audit Table
            command.CommandText = "SELECT * FROM Audit WHERE AbsRefID = " & AbsRefID
            rs = command.ExecuteReader
            ' All five tables must have a row for this reference id; AndAlso stops at the first
            ' one that doesn't, and then this whole group is skipped without error. Only the first
            ' row of each reader is used.
            If rs.Read AndAlso rs2.Read AndAlso rs3.Read AndAlso rs4.Read AndAlso rs5.Read Then
                ' Walks the layout once, appending a fragment to the matching builder for each
                ' column whose value changed or which is always written.
                For colid = 0 To objNAACCRLayout.Rows.Count - 1
                    ' Names are upper-cased here, so every Select Case label below must be written
                    ' in upper case to match.
                    FieldName = objNAACCRLayout.Rows(colid).Item("FieldName").ToString.ToUpper
                    ' CInt throws for a blank or non-numeric code, which rolls the whole save
                    ' back.
                    fldAbstract = CInt(objNAACCRLayout.Rows(colid).Item("FieldAbstractTable"))
                    ' IIf evaluates both branches, so FieldValue is fetched either way; DBNull
                    ' becomes an empty string, and any other value is converted to text.
                    fieldvalue = IIf(IsDBNull(objNAACCRLayout.Rows(colid).Item("FieldValue")), String.Empty, objNAACCRLayout.Rows(colid).Item("FieldValue"))

                    ' Justification only applies when FieldJustify is set; the three codes are
                    ' checked separately, but a row can match at most one of them.
                    If Not IsDBNull(objNAACCRLayout.Rows(colid).Item("FieldJustify")) Then
                        ' R pads the trimmed value on the left with spaces up to FieldLength: with
                        ' FieldLength 5, " 12 " trims to "12" and becomes "   12". A trimmed value
                        ' longer than FieldLength gives Space a negative count, which throws.
                        If objNAACCRLayout.Rows(colid).Item("FieldJustify") = "R" Then
                            fieldvalue = Space(CInt(objNAACCRLayout.Rows(colid).Item("FieldLength") - fieldvalue.Trim.Length)) & fieldvalue.Trim
                        End If

                        ' Y pads non-blank values on the left with zeros: with FieldLength 4, "7"
                        ' becomes "0007". A blank value is left as it was, so it never turns into
                        ' all zeros.
                        If objNAACCRLayout.Rows(colid).Item("FieldJustify") = "Y" Then
                            If fieldvalue.Trim.Length > 0 Then
                                fieldvalue = StrDup(objNAACCRLayout.Rows(colid).Item("FieldLength") - fieldvalue.Trim.Length, "0") & fieldvalue.Trim
                            End If
                        End If

                        ' B behaves like Y: non-blank values are zero-padded to FieldLength and
                        ' blanks are left alone. A value longer than FieldLength gives StrDup a
                        ' negative count and throws.
                        If objNAACCRLayout.Rows(colid).Item("FieldJustify") = "B" Then
                            If fieldvalue.Trim.Length > 0 Then
                                fieldvalue = StrDup(CInt(objNAACCRLayout.Rows(colid).Item("FieldLength") - fieldvalue.Trim.Length), "0") & fieldvalue.Trim
                            End If
                        End If
                    End If

                    ' These adjustments run after justification and before the table dispatch, so
                    ' the comparison below sees the converted text.
                    Select Case FieldName.ToUpper
                        Case "FIRSTNAME"
                            ' Uses the raw FieldValue, not the padded one; DBNull.ToString gives
                            ' an empty string, so a missing name yields an empty part.
                            strPatientFirstName = objNAACCRLayout.Rows(colid).Item("FieldValue").ToString
                        Case "LASTNAME"
                            strPatientLastName = objNAACCRLayout.Rows(colid).Item("FieldValue").ToString
                        ' Turns a slashed value into eight digits by taking characters 0-3, 5-6
                        ' and 8-9: "1234/56/78" becomes "12345678". A slash at index 0 or an empty
                        ' value skips this. A slashed value shorter than ten characters makes
                        ' Substring throw.
                        Case "DTCASECOMP"
                            If fieldvalue <> String.Empty And fieldvalue.IndexOf("/") > 0 Then
                                fieldvalue = fieldvalue.Substring(0, 4) & fieldvalue.Substring(5, 2) & fieldvalue.Substring(8, 2)
                            End If
                        ' The reverse layout: eight digits "12345678" become "56/78/1234" (chars
                        ' 4-5, 6-7, then 0-3). Any non-empty value shorter than eight characters
                        ' makes Substring throw.
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If fieldvalue <> String.Empty Then
                                fieldvalue = fieldvalue.Substring(4, 2) & "/" & fieldvalue.Substring(6, 2) & "/" & fieldvalue.Substring(0, 4)
                            End If
                    End Select

                    ' Codes 1, 2, 4, 8 and 16 send the column to the base table and to _2, _3, _4
                    ' and _5 respectively; 31 sends it to all five. Any other code is silently
                    ' ignored.
                    Select Case fldAbstract
                        Case 1
                            ' The column must exist in the base row, or the reader throws by name.
                            ' A stored number or boolean is compared by its text form.
                            oldvalue = IIf(IsDBNull(rs(FieldName)), String.Empty, rs(FieldName))
                            Select Case FieldName
                                ' The three recode inputs are captured whether or not they
                                ' changed; each is written back only when its stored value
                                ' differs, ignoring case.
                                Case "HISTTYPEICDO3"
                                    strSite = fieldvalue
                                    If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                        strUpdateCmd = strUpdateCmd & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                    End If
                                Case "HISTTYPEICDO2"
                                    strSiteICDO2 = fieldvalue
                                    If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                        strUpdateCmd = strUpdateCmd & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                    End If
                                Case "PSITE"
                                    strSiteFactText = fieldvalue
                                    If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                        strUpdateCmd = strUpdateCmd & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                    End If
                                Case "SOCSEC"
                                    If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                        strUpdateCmd = strUpdateCmd & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                    End If
                                ' The incoming value is ignored here: when offloading, the column
                                ' is stamped with the current system date from DateString;
                                ' otherwise it is left untouched.
                                Case "DATEOFFLOADED"
                                    If bOffLoad Then
                                        strUpdateCmd = strUpdateCmd & " DateOffloaded = '" & DateString & "', "
                                    End If
                                Case Else
                                    ' Matches any column whose name contains PROJECT. These
                                    ' columns are written on every save without comparing against
                                    ' the stored value.
                                    If FieldName.IndexOf("PROJECT") >= 0 Then
                                        If fieldvalue.Trim = String.Empty Then
                                            ' A blank value is written as the literal 0 with no
                                            ' parameter. The fragment lacks a trailing space, but
                                            ' the final two-character trim still works because the
                                            ' grpSite fragments are always appended after the
                                            ' loop.
                                            strUpdateCmd = String.Format("{0} {1} = 0,", strUpdateCmd, FieldName)
                                        Else
                                            ' The value goes through a ? marker, so ParameterValue
                                            ' can turn "True"/"False" into a Boolean parameter;
                                            ' lstParams order must follow the order these markers
                                            ' are appended.
                                            strUpdateCmd = strUpdateCmd & " " & FieldName & " = ?,"
                                            lstParams.Add(ParameterValue(fieldvalue.TrimEnd(" ")))
                                        End If
                                    Else
                                        ' Default for other base columns: written as a quoted
                                        ' literal only on a case-insensitive difference. Trailing
                                        ' spaces are trimmed and single quotes doubled for the SQL
                                        ' literal.
                                        If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                            strUpdateCmd = strUpdateCmd & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                        End If
                                    End If
                            End Select

                        ' _2 columns are compared like the base ones. For CSSSF1 to CSSSF25, a
                        ' companion column named FieldName plus "Flag" is also synced from the
                        ' layout's FieldProtected value.
                        Case 2
                            oldvalue = IIf(IsDBNull(rs2(FieldName)), String.Empty, rs2(FieldName))
                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd2 = strUpdateCmd2 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If
                            ' A DBNull FieldProtected counts as False; the Object is converted to
                            ' Boolean on assignment.
                            Dim FieldProtected As Boolean = IIf(IsDBNull(objNAACCRLayout.Rows(colid).Item("FieldProtected")), False, objNAACCRLayout.Rows(colid).Item("FieldProtected"))
                            Select Case FieldName.ToUpper
                                ' CBool makes the stored flag "True" or "False" as text, matching
                                ' CStr(FieldProtected), and a NULL flag reads as False. For
                                ' example, a NULL flag with FieldProtected True mismatches, so the
                                ' flag column is written.
                                Case "CSSSF1"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF1Flag")), False, rs2("CSSSF1Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        ' CInt(True) is -1 and CInt(False) is 0 in Visual Basic,
                                        ' so the flag column receives the quoted text '-1' or '0'.
                                        ' The same pattern repeats for each CSSSF case below.
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF1Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF2"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF2Flag")), False, rs2("CSSSF2Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF2Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF3"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF3Flag")), False, rs2("CSSSF3Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF3Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF4"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF4Flag")), False, rs2("CSSSF4Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF4Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF5"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF5Flag")), False, rs2("CSSSF5Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF5Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF6"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF6Flag")), False, rs2("CSSSF6Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF6Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF7"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF7Flag")), False, rs2("CSSSF7Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF7Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF8"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF8Flag")), False, rs2("CSSSF8Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF8Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF9"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF9Flag")), False, rs2("CSSSF9Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF9Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF10"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF10Flag")), False, rs2("CSSSF10Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF10Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF11"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF11Flag")), False, rs2("CSSSF11Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF11Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF12"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF12Flag")), False, rs2("CSSSF12Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF12Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF13"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF13Flag")), False, rs2("CSSSF13Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF13Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF14"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF14Flag")), False, rs2("CSSSF14Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF14Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF15"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF15Flag")), False, rs2("CSSSF15Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF15Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF16"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF16Flag")), False, rs2("CSSSF16Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF16Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF17"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF17Flag")), False, rs2("CSSSF17Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF17Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF18"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF18Flag")), False, rs2("CSSSF18Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF18Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF19"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF19Flag")), False, rs2("CSSSF19Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF19Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF20"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF20Flag")), False, rs2("CSSSF20Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF20Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF21"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF21Flag")), False, rs2("CSSSF21Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF21Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF22"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF22Flag")), False, rs2("CSSSF22Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF22Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF23"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF23Flag")), False, rs2("CSSSF23Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF23Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF24"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF24Flag")), False, rs2("CSSSF24Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF24Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                                Case "CSSSF25"
                                    oldvalue = CBool(IIf(IsDBNull(rs2("CSSSF25Flag")), False, rs2("CSSSF25Flag")))
                                    If String.Compare(oldvalue, CStr(FieldProtected), True) <> 0 Then
                                        strUpdateCmd2 = strUpdateCmd2 & " " & "CSSSF25Flag" & " = '" & CInt(FieldProtected) & "', "
                                    End If
                            End Select
                        ' Code 4 maps to the _3 table, read through rs3 and written through the
                        ' third builder.
                        Case 4
                            oldvalue = IIf(IsDBNull(rs3(FieldName)), String.Empty, rs3(FieldName))
                            ' DATELASTCHGD is never compared; it is set to today's date as
                            ' yyyyMMdd on every save, so an Audit_3 update is issued whenever this
                            ' column is in the layout.
                            If FieldName = "DATELASTCHGD" Then
                                strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = '" & Format(Today, "yyyyMMdd") & "', "
                            Else
                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If
                            End If
                        ' Code 8 maps to the _4 table through rs4 and the fourth builder.
                        Case 8
                            oldvalue = IIf(IsDBNull(rs4(FieldName)), String.Empty, rs4(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd4 = strUpdateCmd4 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If


                        ' Code 16 maps to the _5 table through rs5 and the fifth builder.
                        Case 16
                            oldvalue = IIf(IsDBNull(rs5(FieldName)), String.Empty, rs5(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd5 = strUpdateCmd5 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If


                        ' One comparison against the base row's value governs the writes to all
                        ' five tables; the sibling rows' own values are not read for this code.
                        Case 31
                            oldvalue = IIf(IsDBNull(rs(FieldName)), String.Empty, rs(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                ' The first four tables get an unquoted integer: "3" is written as
                                ' = 3. A blank or non-numeric value makes CInt throw, rolling back
                                ' the save.
                                strUpdateCmd = strUpdateCmd & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd2 = strUpdateCmd2 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If
                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd4 = strUpdateCmd4 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                ' The _5 table gets the same value as a quoted, quote-escaped
                                ' literal instead of an integer.
                                strUpdateCmd5 = strUpdateCmd5 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If

                    End Select
                Next

                ' Runs once after the loop, using the last values captured for the two histology
                ' codes and the primary site.
                cmd = New InterOp.Recodes
                cmd.HistologyICDO3 = strSite
                cmd.HistologyICDO2 = strSiteICDO2
                cmd.Site = strSiteFactText
                cmd.Compute()

                ' The three computed results fill grpSite3, grpSite2 and grpSite1, in that order,
                ' and are written on every save whether or not they changed.
                strUpdateCmd = strUpdateCmd & " grpSite3" & " = '" & cmd.Recode & "', "
                strUpdateCmd = strUpdateCmd & " grpSite2" & " = '" & cmd.SubAggregateRecode & "', "
                strUpdateCmd = strUpdateCmd & " grpSite1" & " = '" & cmd.AggregateRecode & "', "
                ' Builds "LAST, FIRST" from the trimmed names with single quotes doubled. With a
                ' last name "ALPHA " and a first name " BETA", the column becomes 'ALPHA, BETA'.
                strUpdateCmd = strUpdateCmd & " NameX" & " = '" & strPatientLastName.Trim.Replace("'", "''") & ", " & strPatientFirstName.Trim.Replace("'", "''") & "', "
                ' The error count is written unquoted on every save.
                strUpdateCmd = strUpdateCmd & " AuditErrorCount" & " = " & iErrorCount & ", "
                objSaveAudit.Connection = _conAbsPlus

                ' if nothing found, no need to write to database
                If strUpdateCmd.Length > 0 Then
                    ' The fragments appended just above keep this builder non-empty, so the Audit
                    ' UPDATE always runs. Substring drops the final ", ", so " A = 'x', B = 1, "
                    ' becomes " A = 'x', B = 1".
                    strUpdateCmd = String.Format("UPDATE AUDIT SET {0} WHERE AbsRefID = {1}", strUpdateCmd.Substring(0, strUpdateCmd.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd
                    ' The base UPDATE may contain ? markers from PROJECT columns, so it is sent
                    ' with lstParams bound in order; the helper then empties lstParams for the
                    ' AuditErrors group.
                    ExecuteWithParameters(objSaveAudit, lstParams)
                End If
                ' The sibling UPDATEs here contain only literals, and the helper left the
                ' command's parameter list empty, so a plain ExecuteNonQuery is enough.
                If strUpdateCmd2.Length > 0 Then
                    strUpdateCmd2 = String.Format("UPDATE AUDIT_2 SET {0} WHERE AbsRefID = {1}", strUpdateCmd2.Substring(0, strUpdateCmd2.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd2
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd3.Length > 0 Then
                    strUpdateCmd3 = String.Format("UPDATE AUDIT_3 SET {0} WHERE AbsRefID = {1}", strUpdateCmd3.Substring(0, strUpdateCmd3.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd3
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd4.Length > 0 Then
                    strUpdateCmd4 = String.Format("UPDATE AUDIT_4 SET {0} WHERE AbsRefID = {1}", strUpdateCmd4.Substring(0, strUpdateCmd4.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd4
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd5.Length > 0 Then
                    strUpdateCmd5 = String.Format("UPDATE AUDIT_5 SET {0} WHERE AbsRefID = {1}", strUpdateCmd5.Substring(0, strUpdateCmd5.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd5
                    objSaveAudit.ExecuteNonQuery()
                End If
            End If
            ' Closing every reader lets the same five commands be re-pointed and executed again
            ' for the next group.
            rs.Close()
            rs2.Close()
            rs3.Close()
            rs4.Close()
            rs5.Close()
            ' Clearing the builders keeps fragments from one group out of the next group's UPDATE
            ' statements.
            strUpdateCmd = String.Empty
            strUpdateCmd2 = String.Empty
            strUpdateCmd3 = String.Empty
            strUpdateCmd4 = String.Empty
            strUpdateCmd5 = String.Empty


            ' Auditor Comments Table
            command.CommandText = String.Format("SELECT * FROM AuditorComments WHERE AbsRefID={0}", AbsRefID)
            ' The same five commands now read the AuditorComments group; the tables and their _2
            ' to _5 siblings share the same reference id key.
            commandTable02.CommandText = String.Format("SELECT * FROM AuditorComments_2 WHERE AbsRefID={0}", AbsRefID)
            commandTable03.CommandText = String.Format("SELECT * FROM AuditorComments_3 WHERE AbsRefID={0}", AbsRefID)
            commandTable04.CommandText = String.Format("SELECT * FROM AuditorComments_4 WHERE AbsRefID={0}", AbsRefID)
            commandTable05.CommandText = String.Format("SELECT * FROM AuditorComments_5 WHERE AbsRefID={0}", AbsRefID)
            ' The readers are assigned again, so the Finally block always closes the most recent
            ' set.
            rs = command.ExecuteReader
            rs2 = commandTable02.ExecuteReader
            rs3 = commandTable03.ExecuteReader
            rs4 = commandTable04.ExecuteReader
            rs5 = commandTable05.ExecuteReader
            ' As before, a group without a row in every one of its five tables is skipped
            ' entirely.
            If rs.Read AndAlso rs2.Read AndAlso rs3.Read AndAlso rs4.Read AndAlso rs5.Read Then
                'res comments stuff
                For colid = 0 To objAComBuffer.Rows.Count - 1
                    FieldName = objAComBuffer.Rows(colid).Item("FieldName").ToString.ToUpper
                    fldAbstract = CInt(objAComBuffer.Rows(colid).Item("FieldAbstractTable"))
                    fieldvalue = IIf(IsDBNull(objAComBuffer.Rows(colid).Item("FieldValue")), String.Empty, objAComBuffer.Rows(colid).Item("FieldValue"))

                    ' This group has no blank check, so a blank incoming value that differs from a
                    ' stored value clears that column to an empty string.
                    Select Case fldAbstract
                        Case 1
                            oldvalue = IIf(IsDBNull(rs(FieldName)), String.Empty, rs(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd = strUpdateCmd & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If

                        Case 2
                            oldvalue = IIf(IsDBNull(rs2(FieldName)), String.Empty, rs2(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd2 = strUpdateCmd2 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If

                        Case 4
                            oldvalue = IIf(IsDBNull(rs3(FieldName)), String.Empty, rs3(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If

                        Case 8
                            oldvalue = IIf(IsDBNull(rs4(FieldName)), String.Empty, rs4(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd4 = strUpdateCmd4 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If

                        Case 16
                            oldvalue = IIf(IsDBNull(rs5(FieldName)), String.Empty, rs5(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd5 = strUpdateCmd5 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If

                        ' Same all-tables rule as the Audit group: one comparison against the base
                        ' row drives five writes, and the first four use CInt.
                        Case 31
                            oldvalue = IIf(IsDBNull(rs(FieldName)), String.Empty, rs(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd = strUpdateCmd & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd2 = strUpdateCmd2 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd4 = strUpdateCmd4 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If


                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd5 = strUpdateCmd5 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If


                    End Select
                Next

                objSaveAudit.Connection = _conAbsPlus

                ' if nothing found, no need to write to database    
                If strUpdateCmd.Length > 0 Then
                    ' No ? markers are built for this group, so the command text is run directly.
                    strUpdateCmd = String.Format("UPDATE AuditorComments SET {0} WHERE AbsRefID = {1}", strUpdateCmd.Substring(0, strUpdateCmd.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd2.Length > 0 Then
                    strUpdateCmd2 = String.Format("UPDATE AuditorComments_2 SET {0} WHERE AbsRefID = {1}", strUpdateCmd2.Substring(0, strUpdateCmd2.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd2
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd3.Length > 0 Then
                    strUpdateCmd3 = String.Format("UPDATE AuditorComments_3 SET {0} WHERE AbsRefID = {1}", strUpdateCmd3.Substring(0, strUpdateCmd3.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd3
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd4.Length > 0 Then
                    strUpdateCmd4 = String.Format("UPDATE AuditorComments_4 SET {0} WHERE AbsRefID = {1}", strUpdateCmd4.Substring(0, strUpdateCmd4.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd4
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd5.Length > 0 Then
                    strUpdateCmd5 = String.Format("UPDATE AuditorComments_5 SET {0} WHERE AbsRefID = {1}", strUpdateCmd5.Substring(0, strUpdateCmd5.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd5
                    objSaveAudit.ExecuteNonQuery()
                End If

            End If
            ' Readers closed and builders reset before the commands are reused for
            ' Classifications.
            rs.Close()
            rs2.Close()
            rs3.Close()
            rs4.Close()
            rs5.Close()
            strUpdateCmd = String.Empty
            strUpdateCmd2 = String.Empty
            strUpdateCmd3 = String.Empty
            strUpdateCmd4 = String.Empty
            strUpdateCmd5 = String.Empty

            ' Classifications table
            command.CommandText = String.Format("SELECT * FROM Classifications WHERE AbsRefID={0}", AbsRefID)
            ' Classifications follows the same five-table pattern, fed by objClsBuffer.
            commandTable02.CommandText = String.Format("SELECT * FROM Classifications_2 WHERE AbsRefID={0}", AbsRefID)
            commandTable03.CommandText = String.Format("SELECT * FROM Classifications_3 WHERE AbsRefID={0}", AbsRefID)
            commandTable04.CommandText = String.Format("SELECT * FROM Classifications_4 WHERE AbsRefID={0}", AbsRefID)
            commandTable05.CommandText = String.Format("SELECT * FROM Classifications_5 WHERE AbsRefID={0}", AbsRefID)
            rs = command.ExecuteReader
            rs2 = commandTable02.ExecuteReader
            rs3 = commandTable03.ExecuteReader
            rs4 = commandTable04.ExecuteReader
            rs5 = commandTable05.ExecuteReader
            ' Skipped entirely unless every one of the five Classifications tables has a row for
            ' this id.
            If rs.Read AndAlso rs2.Read AndAlso rs3.Read AndAlso rs4.Read AndAlso rs5.Read Then
                'mod classifications
                For colid = 0 To objClsBuffer.Rows.Count - 1
                    FieldName = objClsBuffer.Rows(colid).Item("FieldName").ToString.ToUpper
                    fldAbstract = CInt(objClsBuffer.Rows(colid).Item("FieldAbstractTable"))
                    fieldvalue = IIf(IsDBNull(objClsBuffer.Rows(colid).Item("FieldValue")), String.Empty, objClsBuffer.Rows(colid).Item("FieldValue"))

                    ' Blank incoming values are skipped, so in this group a blank never clears a
                    ' stored value; only non-blank changes are written.
                    If fieldvalue <> String.Empty Then
                        Select Case fldAbstract
                            Case 1
                                oldvalue = IIf(IsDBNull(rs(FieldName)), String.Empty, rs(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd = strUpdateCmd & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            Case 2
                                oldvalue = IIf(IsDBNull(rs2(FieldName)), String.Empty, rs2(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd2 = strUpdateCmd2 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            Case 4
                                oldvalue = IIf(IsDBNull(rs3(FieldName)), String.Empty, rs3(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            Case 8
                                oldvalue = IIf(IsDBNull(rs4(FieldName)), String.Empty, rs4(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd4 = strUpdateCmd4 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            Case 16
                                oldvalue = IIf(IsDBNull(rs5(FieldName)), String.Empty, rs5(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd5 = strUpdateCmd5 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            ' One base-row comparison governs the writes to all five tables; a
                            ' non-numeric value makes CInt throw for the first four.
                            Case 31
                                oldvalue = IIf(IsDBNull(rs(FieldName)), String.Empty, rs(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd = strUpdateCmd & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                                End If

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd2 = strUpdateCmd2 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                                End If

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                                End If

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd4 = strUpdateCmd4 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                                End If


                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd5 = strUpdateCmd5 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If


                        End Select
                    End If
                Next

                objSaveAudit.Connection = _conAbsPlus

                ' if nothing found, no need to write to database    
                If strUpdateCmd.Length > 0 Then
                    ' Each non-empty builder becomes one UPDATE after its trailing ", " is
                    ' removed.
                    strUpdateCmd = String.Format("UPDATE Classifications SET {0} WHERE AbsRefID = {1}", strUpdateCmd.Substring(0, strUpdateCmd.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd2.Length > 0 Then
                    strUpdateCmd2 = String.Format("UPDATE Classifications_2 SET {0} WHERE AbsRefID = {1}", strUpdateCmd2.Substring(0, strUpdateCmd2.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd2
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd3.Length > 0 Then
                    strUpdateCmd3 = String.Format("UPDATE Classifications_3 SET {0} WHERE AbsRefID = {1}", strUpdateCmd3.Substring(0, strUpdateCmd3.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd3
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd4.Length > 0 Then
                    strUpdateCmd4 = String.Format("UPDATE Classifications_4 SET {0} WHERE AbsRefID = {1}", strUpdateCmd4.Substring(0, strUpdateCmd4.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd4
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd5.Length > 0 Then
                    strUpdateCmd5 = String.Format("UPDATE Classifications_5 SET {0} WHERE AbsRefID = {1}", strUpdateCmd5.Substring(0, strUpdateCmd5.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd5
                    objSaveAudit.ExecuteNonQuery()
                End If
            End If
            ' Closed and reset before the commands move on to the Discrepancys group.
            rs.Close()
            rs2.Close()
            rs3.Close()
            rs4.Close()
            rs5.Close()
            strUpdateCmd = String.Empty
            strUpdateCmd2 = String.Empty
            strUpdateCmd3 = String.Empty
            strUpdateCmd4 = String.Empty
            strUpdateCmd5 = String.Empty

            ' Discrepancys table
            command.CommandText = String.Format("SELECT * FROM Discrepancys WHERE AbsRefID={0}", AbsRefID)
            ' Discrepancys uses objDisBuffer with the same five-table layout and the same
            ' blank-skipping rule as Classifications.
            commandTable02.CommandText = String.Format("SELECT * FROM Discrepancys_2 WHERE AbsRefID={0}", AbsRefID)
            commandTable03.CommandText = String.Format("SELECT * FROM Discrepancys_3 WHERE AbsRefID={0}", AbsRefID)
            commandTable04.CommandText = String.Format("SELECT * FROM Discrepancys_4 WHERE AbsRefID={0}", AbsRefID)
            commandTable05.CommandText = String.Format("SELECT * FROM Discrepancys_5 WHERE AbsRefID={0}", AbsRefID)
            rs = command.ExecuteReader
            rs2 = commandTable02.ExecuteReader
            rs3 = commandTable03.ExecuteReader
            rs4 = commandTable04.ExecuteReader
            rs5 = commandTable05.ExecuteReader
            ' Skipped entirely if any of the five Discrepancys tables lacks a row.
            If rs.Read AndAlso rs2.Read AndAlso rs3.Read AndAlso rs4.Read AndAlso rs5.Read Then
                'mod discrepancies
                For colid = 0 To objDisBuffer.Rows.Count - 1
                    FieldName = objDisBuffer.Rows(colid).Item("FieldName").ToString.ToUpper
                    fldAbstract = CInt(objDisBuffer.Rows(colid).Item("FieldAbstractTable"))
                    fieldvalue = IIf(IsDBNull(objDisBuffer.Rows(colid).Item("FieldValue")), String.Empty, objDisBuffer.Rows(colid).Item("FieldValue"))

                    ' Blank incoming values are ignored here, so they leave stored discrepancy
                    ' values unchanged.
                    If fieldvalue <> String.Empty Then
                        Select Case fldAbstract
                            Case 1
                                oldvalue = IIf(IsDBNull(rs(FieldName)), String.Empty, rs(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd = strUpdateCmd & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            Case 2
                                oldvalue = IIf(IsDBNull(rs2(FieldName)), String.Empty, rs2(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd2 = strUpdateCmd2 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            Case 4
                                oldvalue = IIf(IsDBNull(rs3(FieldName)), String.Empty, rs3(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            Case 8
                                oldvalue = IIf(IsDBNull(rs4(FieldName)), String.Empty, rs4(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd4 = strUpdateCmd4 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            Case 16
                                oldvalue = IIf(IsDBNull(rs5(FieldName)), String.Empty, rs5(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd5 = strUpdateCmd5 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            ' Same fan-out to all five tables, with integers for the first four
                            ' and a quoted literal for the fifth.
                            Case 31
                                oldvalue = IIf(IsDBNull(rs(FieldName)), String.Empty, rs(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd = strUpdateCmd & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                                End If

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd2 = strUpdateCmd2 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                                End If

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                                End If

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd4 = strUpdateCmd4 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                                End If


                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd5 = strUpdateCmd5 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                        End Select
                    End If
                Next

                objSaveAudit.Connection = _conAbsPlus

                ' if nothing found, no need to write to database       
                If strUpdateCmd.Length > 0 Then
                    ' Only tables with at least one changed column get an UPDATE.
                    strUpdateCmd = String.Format("UPDATE Discrepancys SET {0} WHERE AbsRefID = {1}", strUpdateCmd.Substring(0, strUpdateCmd.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd2.Length > 0 Then
                    strUpdateCmd2 = String.Format("UPDATE Discrepancys_2 SET {0} WHERE AbsRefID = {1}", strUpdateCmd2.Substring(0, strUpdateCmd2.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd2
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd3.Length > 0 Then
                    strUpdateCmd3 = String.Format("UPDATE Discrepancys_3 SET {0} WHERE AbsRefID = {1}", strUpdateCmd3.Substring(0, strUpdateCmd3.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd3
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd4.Length > 0 Then
                    strUpdateCmd4 = String.Format("UPDATE Discrepancys_4 SET {0} WHERE AbsRefID = {1}", strUpdateCmd4.Substring(0, strUpdateCmd4.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd4
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd5.Length > 0 Then
                    strUpdateCmd5 = String.Format("UPDATE Discrepancys_5 SET {0} WHERE AbsRefID = {1}", strUpdateCmd5.Substring(0, strUpdateCmd5.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd5
                    objSaveAudit.ExecuteNonQuery()
                End If
            End If
            ' Closed and reset before the Reconcile_Comments group.
            rs.Close()
            rs2.Close()
            rs3.Close()
            rs4.Close()
            rs5.Close()
            strUpdateCmd = String.Empty
            strUpdateCmd2 = String.Empty
            strUpdateCmd3 = String.Empty
            strUpdateCmd4 = String.Empty
            strUpdateCmd5 = String.Empty

            ' Reconcile_Comments table
            command.CommandText = String.Format("SELECT * FROM Reconcile_Comments WHERE AbsRefID={0}", AbsRefID)
            ' Reconcile_Comments uses objRComBuffer; like AuditorComments, it has no blank check.
            commandTable02.CommandText = String.Format("SELECT * FROM Reconcile_Comments_2 WHERE AbsRefID={0}", AbsRefID)
            commandTable03.CommandText = String.Format("SELECT * FROM Reconcile_Comments_3 WHERE AbsRefID={0}", AbsRefID)
            commandTable04.CommandText = String.Format("SELECT * FROM Reconcile_Comments_4 WHERE AbsRefID={0}", AbsRefID)
            commandTable05.CommandText = String.Format("SELECT * FROM Reconcile_Comments_5 WHERE AbsRefID={0}", AbsRefID)

            rs = command.ExecuteReader
            rs2 = commandTable02.ExecuteReader
            rs3 = commandTable03.ExecuteReader
            rs4 = commandTable04.ExecuteReader
            rs5 = commandTable05.ExecuteReader

            ' Skipped entirely if any of the five Reconcile_Comments tables lacks a row.
            If rs.Read AndAlso rs2.Read AndAlso rs3.Read AndAlso rs4.Read AndAlso rs5.Read Then
                'mod res comments
                For colid = 0 To objRComBuffer.Rows.Count - 1
                    FieldName = objRComBuffer.Rows(colid).Item("FieldName").ToString.ToUpper
                    fldAbstract = CInt(objRComBuffer.Rows(colid).Item("FieldAbstractTable"))
                    fieldvalue = IIf(IsDBNull(objRComBuffer.Rows(colid).Item("FieldValue")), String.Empty, objRComBuffer.Rows(colid).Item("FieldValue"))

                    ' Without a blank filter, a blank incoming value that differs from the stored
                    ' one writes an empty string and clears the column.
                    Select Case fldAbstract
                        Case 1
                            oldvalue = IIf(IsDBNull(rs(FieldName)), String.Empty, rs(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd = strUpdateCmd & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If

                        Case 2
                            oldvalue = IIf(IsDBNull(rs2(FieldName)), String.Empty, rs2(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd2 = strUpdateCmd2 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If

                        Case 4
                            oldvalue = IIf(IsDBNull(rs3(FieldName)), String.Empty, rs3(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If

                        Case 8
                            oldvalue = IIf(IsDBNull(rs4(FieldName)), String.Empty, rs4(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd4 = strUpdateCmd4 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If

                        Case 16
                            oldvalue = IIf(IsDBNull(rs5(FieldName)), String.Empty, rs5(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd5 = strUpdateCmd5 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If

                        ' Same fan-out: the base-row comparison governs all five writes.
                        Case 31
                            oldvalue = IIf(IsDBNull(rs(FieldName)), String.Empty, rs(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd = strUpdateCmd & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd2 = strUpdateCmd2 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd4 = strUpdateCmd4 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If


                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd5 = strUpdateCmd5 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If


                    End Select
                Next

                objSaveAudit.Connection = _conAbsPlus

                ' if nothing found, no need to write to database       
                If strUpdateCmd.Length > 0 Then
                    ' Literal-only UPDATEs, so no parameter binding is needed for this group.
                    strUpdateCmd = String.Format("UPDATE Reconcile_Comments SET {0} WHERE AbsRefID = {1}", strUpdateCmd.Substring(0, strUpdateCmd.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd2.Length > 0 Then
                    strUpdateCmd2 = String.Format("UPDATE Reconcile_Comments_2 SET {0} WHERE AbsRefID = {1}", strUpdateCmd2.Substring(0, strUpdateCmd2.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd2
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd3.Length > 0 Then
                    strUpdateCmd3 = String.Format("UPDATE Reconcile_Comments_3 SET {0} WHERE AbsRefID = {1}", strUpdateCmd3.Substring(0, strUpdateCmd3.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd3
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd4.Length > 0 Then
                    strUpdateCmd4 = String.Format("UPDATE Reconcile_Comments_4 SET {0} WHERE AbsRefID = {1}", strUpdateCmd4.Substring(0, strUpdateCmd4.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd4
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd5.Length > 0 Then
                    strUpdateCmd5 = String.Format("UPDATE Reconcile_Comments_5 SET {0} WHERE AbsRefID = {1}", strUpdateCmd5.Substring(0, strUpdateCmd5.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd5
                    objSaveAudit.ExecuteNonQuery()
                End If
            End If
            ' Closed and reset before the Types group.
            rs.Close()
            rs2.Close()
            rs3.Close()
            rs4.Close()
            rs5.Close()
            strUpdateCmd = String.Empty
            strUpdateCmd2 = String.Empty
            strUpdateCmd3 = String.Empty
            strUpdateCmd4 = String.Empty
            strUpdateCmd5 = String.Empty

            ' Types table
            command.CommandText = String.Format("SELECT * FROM Types WHERE AbsRefID={0}", AbsRefID)
            ' Types uses objTypBuffer with the same pattern as Classifications.
            commandTable02.CommandText = String.Format("SELECT * FROM Types_2 WHERE AbsRefID={0}", AbsRefID)
            commandTable03.CommandText = String.Format("SELECT * FROM Types_3 WHERE AbsRefID={0}", AbsRefID)
            commandTable04.CommandText = String.Format("SELECT * FROM Types_4 WHERE AbsRefID={0}", AbsRefID)
            commandTable05.CommandText = String.Format("SELECT * FROM Types_5 WHERE AbsRefID={0}", AbsRefID)
            rs = command.ExecuteReader
            rs2 = commandTable02.ExecuteReader
            rs3 = commandTable03.ExecuteReader
            rs4 = commandTable04.ExecuteReader
            rs5 = commandTable05.ExecuteReader
            ' Skipped entirely if any of the five Types tables lacks a row.
            If rs.Read AndAlso rs2.Read AndAlso rs3.Read AndAlso rs4.Read AndAlso rs5.Read Then
                'mod types
                For colid = 0 To objTypBuffer.Rows.Count - 1
                    FieldName = objTypBuffer.Rows(colid).Item("FieldName").ToString.ToUpper
                    fldAbstract = CInt(objTypBuffer.Rows(colid).Item("FieldAbstractTable"))
                    fieldvalue = IIf(IsDBNull(objTypBuffer.Rows(colid).Item("FieldValue")), String.Empty, objTypBuffer.Rows(colid).Item("FieldValue"))

                    ' Blank incoming values are skipped, so only non-blank changes reach the Types
                    ' tables.
                    If fieldvalue <> String.Empty Then
                        Select Case fldAbstract
                            Case 1
                                oldvalue = IIf(IsDBNull(rs(FieldName)), String.Empty, rs(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd = strUpdateCmd & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            Case 2
                                oldvalue = IIf(IsDBNull(rs2(FieldName)), String.Empty, rs2(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd2 = strUpdateCmd2 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            Case 4
                                oldvalue = IIf(IsDBNull(rs3(FieldName)), String.Empty, rs3(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            Case 8
                                oldvalue = IIf(IsDBNull(rs4(FieldName)), String.Empty, rs4(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd4 = strUpdateCmd4 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            Case 16
                                oldvalue = IIf(IsDBNull(rs5(FieldName)), String.Empty, rs5(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd5 = strUpdateCmd5 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If

                            ' Same fan-out to all five tables driven by one base-row comparison.
                            Case 31
                                oldvalue = IIf(IsDBNull(rs(FieldName)), String.Empty, rs(FieldName))

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd = strUpdateCmd & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                                End If

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd2 = strUpdateCmd2 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                                End If

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                                End If

                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd4 = strUpdateCmd4 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                                End If


                                If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                    strUpdateCmd5 = strUpdateCmd5 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                                End If


                        End Select
                    End If
                Next

                objSaveAudit.Connection = _conAbsPlus

                ' if nothing found, no need to write to database       
                If strUpdateCmd.Length > 0 Then
                    ' Each non-empty builder produces one UPDATE for its table.
                    strUpdateCmd = String.Format("UPDATE Types SET {0} WHERE AbsRefID = {1}", strUpdateCmd.Substring(0, strUpdateCmd.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd2.Length > 0 Then
                    strUpdateCmd2 = String.Format("UPDATE Types_2 SET {0} WHERE AbsRefID = {1}", strUpdateCmd2.Substring(0, strUpdateCmd2.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd2
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd3.Length > 0 Then
                    strUpdateCmd3 = String.Format("UPDATE Types_3 SET {0} WHERE AbsRefID = {1}", strUpdateCmd3.Substring(0, strUpdateCmd3.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd3
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd4.Length > 0 Then
                    strUpdateCmd4 = String.Format("UPDATE Types_4 SET {0} WHERE AbsRefID = {1}", strUpdateCmd4.Substring(0, strUpdateCmd4.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd4
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd5.Length > 0 Then
                    strUpdateCmd5 = String.Format("UPDATE Types_5 SET {0} WHERE AbsRefID = {1}", strUpdateCmd5.Substring(0, strUpdateCmd5.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd5
                    objSaveAudit.ExecuteNonQuery()
                End If
            End If
            ' Closed and reset before the final AuditErrors group.
            rs.Close()
            rs2.Close()
            rs3.Close()
            rs4.Close()
            rs5.Close()
            strUpdateCmd = String.Empty
            strUpdateCmd2 = String.Empty
            strUpdateCmd3 = String.Empty
            strUpdateCmd4 = String.Empty
            strUpdateCmd5 = String.Empty

            ' AuditErrors table
            command.CommandText = String.Format("SELECT * FROM AuditErrors WHERE AbsRefID={0}", AbsRefID)
            ' AuditErrors uses objErrBuffer. Its values are normalized to boolean text, and its
            ' base, _2 and _3 tables are written through parameters.
            commandTable02.CommandText = String.Format("SELECT * FROM AuditErrors_2 WHERE AbsRefID={0}", AbsRefID)
            commandTable03.CommandText = String.Format("SELECT * FROM AuditErrors_3 WHERE AbsRefID={0}", AbsRefID)
            commandTable04.CommandText = String.Format("SELECT * FROM AuditErrors_4 WHERE AbsRefID={0}", AbsRefID)
            commandTable05.CommandText = String.Format("SELECT * FROM AuditErrors_5 WHERE AbsRefID={0}", AbsRefID)
            rs = command.ExecuteReader
            rs2 = commandTable02.ExecuteReader
            rs3 = commandTable03.ExecuteReader
            rs4 = commandTable04.ExecuteReader
            rs5 = commandTable05.ExecuteReader

            ' Skipped entirely if any of the five AuditErrors tables lacks a row.
            If rs.Read AndAlso rs2.Read AndAlso rs3.Read AndAlso rs4.Read AndAlso rs5.Read Then

                ' process column ids
                For colid = 0 To objErrBuffer.Rows.Count - 1
                    FieldName = objErrBuffer.Rows(colid).Item("FieldName").ToString.ToUpper
                    fldAbstract = CInt(objErrBuffer.Rows(colid).Item("FieldAbstractTable"))
                    fieldvalue = IIf(IsDBNull(objErrBuffer.Rows(colid).Item("FieldValue")), String.Empty, objErrBuffer.Rows(colid).Item("FieldValue"))

                    ' Empty, "0" and "False" become "False"; "1" and "True" become "True";
                    ' anything else, such as "X", passes through unchanged. Stored boolean columns
                    ' read back as "True"/"False" text, so an unchanged flag compares equal and is
                    ' not rewritten.
                    If fieldvalue = String.Empty Or fieldvalue = "0" Or fieldvalue = "False" Then
                        fieldvalue = "False"
                    ElseIf fieldvalue = "1" Or fieldvalue = "True" Then
                        fieldvalue = "True"
                    End If


                    Select Case fldAbstract
                        Case 1
                            ' A stored boolean converts to "True" or "False" when assigned to the
                            ' string, matching the normalized incoming text.
                            oldvalue = IIf(IsDBNull(rs(FieldName)), String.Empty, rs(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                ' Sent as a ? marker so ParameterValue can bind "True"/"False" as
                                ' a Boolean. lstParams is empty here because the Audit group's
                                ' execution cleared it.
                                strUpdateCmd = strUpdateCmd & " " & FieldName & " = ?, "
                                lstParams.Add(ParameterValue(fieldvalue.TrimEnd(" ")))
                            End If

                        Case 2
                            oldvalue = IIf(IsDBNull(rs2(FieldName)), String.Empty, rs2(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd2 = strUpdateCmd2 & " " & FieldName & " = ?, "
                                ' A separate list per table keeps each UPDATE's markers and values
                                ' aligned; mixing them would shift values onto the wrong columns.
                                lstParams2.Add(ParameterValue(fieldvalue.TrimEnd(" ")))
                            End If

                        Case 4
                            oldvalue = IIf(IsDBNull(rs3(FieldName)), String.Empty, rs3(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = ?, "
                                ' The _3 table gets its own parameter list for the same reason.
                                lstParams3.Add(ParameterValue(fieldvalue.TrimEnd(" ")))
                            End If

                        Case 8
                            oldvalue = IIf(IsDBNull(rs4(FieldName)), String.Empty, rs4(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                ' The _4 and _5 tables get the normalized text as a quoted
                                ' literal, for example 'True', rather than a parameter.
                                strUpdateCmd4 = strUpdateCmd4 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If

                        Case 16
                            oldvalue = IIf(IsDBNull(rs5(FieldName)), String.Empty, rs5(FieldName))

                            If String.Compare(oldvalue, fieldvalue, True) <> 0 Then
                                strUpdateCmd5 = strUpdateCmd5 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If

                        ' For this code the stored base value is compared with the reference id's
                        ' text instead of the incoming value, and that one comparison gates the
                        ' writes to all five tables.
                        Case 31
                            oldvalue = IIf(IsDBNull(rs(FieldName)), String.Empty, rs(FieldName))

                            ' When the comparison differs, the first four tables get
                            ' CInt(fieldvalue), which throws for "True" or "False" text and so
                            ' rolls back the save.
                            If String.Compare(oldvalue, CStr(AbsRefID), True) <> 0 Then
                                strUpdateCmd = strUpdateCmd & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If

                            If String.Compare(oldvalue, CStr(AbsRefID), True) <> 0 Then
                                strUpdateCmd2 = strUpdateCmd2 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If

                            If String.Compare(oldvalue, CStr(AbsRefID), True) <> 0 Then
                                strUpdateCmd3 = strUpdateCmd3 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If

                            If String.Compare(oldvalue, CStr(AbsRefID), True) <> 0 Then
                                strUpdateCmd4 = strUpdateCmd4 & " " & FieldName & " = " & CInt(fieldvalue) & ", "
                            End If

                            If String.Compare(oldvalue, CStr(AbsRefID), True) <> 0 Then
                                strUpdateCmd5 = strUpdateCmd5 & " " & FieldName & " = '" & fieldvalue.TrimEnd(" ").Replace("'", "''") & "', "
                            End If

                    End Select
                Next

                objSaveAudit.Connection = _conAbsPlus

                ' if nothing found, no need to write to database       
                If strUpdateCmd.Length > 0 Then
                    strUpdateCmd = String.Format("UPDATE AuditErrors SET {0} WHERE AbsRefID = {1}", strUpdateCmd.Substring(0, strUpdateCmd.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd
                    ' Binds lstParams in marker order, executes, then empties the list and the
                    ' command's parameters.
                    ExecuteWithParameters(objSaveAudit, lstParams)
                End If
                If strUpdateCmd2.Length > 0 Then
                    strUpdateCmd2 = String.Format("UPDATE AuditErrors_2 SET {0} WHERE AbsRefID = {1}", strUpdateCmd2.Substring(0, strUpdateCmd2.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd2
                    ' AuditErrors_2 binds its own list; the helper cleared the parameters left by
                    ' the previous call first.
                    ExecuteWithParameters(objSaveAudit, lstParams2)
                End If
                If strUpdateCmd3.Length > 0 Then
                    strUpdateCmd3 = String.Format("UPDATE AuditErrors_3 SET {0} WHERE AbsRefID = {1}", strUpdateCmd3.Substring(0, strUpdateCmd3.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd3
                    ExecuteWithParameters(objSaveAudit, lstParams3)
                End If
                If strUpdateCmd4.Length > 0 Then
                    strUpdateCmd4 = String.Format("UPDATE AuditErrors_4 SET {0} WHERE AbsRefID = {1}", strUpdateCmd4.Substring(0, strUpdateCmd4.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd4
                    ' The _4 and _5 updates contain only literals, and the helper left no
                    ' parameters attached, so they run directly.
                    objSaveAudit.ExecuteNonQuery()
                End If
                If strUpdateCmd5.Length > 0 Then
                    strUpdateCmd5 = String.Format("UPDATE AuditErrors_5 SET {0} WHERE AbsRefID = {1}", strUpdateCmd5.Substring(0, strUpdateCmd5.Length - 2), AbsRefID)
                    objSaveAudit.CommandText = strUpdateCmd5
                    objSaveAudit.ExecuteNonQuery()
                End If
            End If
            ' Last group closed; the builders are cleared just as in the earlier groups.
            rs.Close()
            rs2.Close()
            rs3.Close()
            rs4.Close()
            rs5.Close()
            strUpdateCmd = String.Empty
            strUpdateCmd2 = String.Empty
            strUpdateCmd3 = String.Empty
            strUpdateCmd4 = String.Empty
            strUpdateCmd5 = String.Empty

            ' if we got to this point then there were no failures, commit transaction
            trans.Commit()
            ' Reached only when all seven groups finished without an exception, including groups
            ' that were skipped for lacking rows. The existing reference id is the result.
            Return AbsRefID

        Catch ex As Exception

            ' notify of failure
            trans.Rollback()
            ' Any exception in any group rolls back every update made in this call. The user sees
            ' a message box and the error is rethrown to the caller.
            MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Throw with no argument rethrows the original exception with its stack trace, after
            ' the rollback and the message.
            Throw
        Finally
            ' close open objects
            rs.Close()
            ' rs was assigned by the existence check, so unlike the sibling readers it is never
            ' Nothing here; the others may be Nothing if a failure came before they were opened.
            If rs2 IsNot Nothing Then rs2.Close()
            If rs3 IsNot Nothing Then rs3.Close()
            If rs4 IsNot Nothing Then rs4.Close()
            If rs5 IsNot Nothing Then rs5.Close()
            ' Runs on both success and failure; the commands are disposed after their readers are
            ' closed.
            command.Dispose()
            commandTable02.Dispose()
            commandTable03.Dispose()
            commandTable04.Dispose()
            commandTable05.Dispose()
            objSaveAudit.Dispose()
        End Try


    End Function

    ''' <summary>
    ''' Turns text that Boolean.TryParse accepts ("True" or "false" in any case, with surrounding
    ''' whitespace allowed) into a Boolean, so OleDb binds a boolean parameter. Anything else,
    ''' including "1" and "0", is returned as the original string.
    ''' </summary>
    Private Shared Function ParameterValue(ByVal value As String) As Object
        Dim bValue As Boolean
        ' For example, "True" yields the Boolean True, while "Yes" fails to parse and falls
        ' through to the string return.
        If Boolean.TryParse(value, bValue) Then
            Return bValue
        End If
        Return value
    End Function

    ''' <summary>
    ''' Binds the values to the command's ? markers by position, since OleDb ignores parameter
    ''' names, then runs it as a non-query. Afterwards both the command's parameters and the
    ''' caller's list are empty, so the same command and list can be reused for the next UPDATE.
    ''' </summary>
    Private Sub ExecuteWithParameters(ByVal cmd As OleDbCommand, ByVal values As List(Of Object))
        ' Removes any parameters left on the shared command so only this statement's values are
        ' bound.
        cmd.Parameters.Clear()
        For Each value As Object In values
            ' Each value is added in list order to match the left-to-right order of the ? markers
            ' in CommandText; a count mismatch makes execution fail.
            cmd.Parameters.AddWithValue("?", value)
        Next
        cmd.ExecuteNonQuery()
        ' Clearing afterwards lets later literal-only UPDATEs run on the same command with no
        ' stray parameters attached.
        cmd.Parameters.Clear()
        ' Empties the caller's list, which the method relies on when lstParams is reused by the
        ' AuditErrors group after the Audit group.
        values.Clear()
    End Sub
#End Region

End Class
