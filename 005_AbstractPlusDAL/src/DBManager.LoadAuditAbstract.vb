' Loads one abstract record, chosen by its reference ID, from eight groups of database tables into
' eight caller-supplied field-layout DataTables, writing each layout row's FieldValue and, for
' some rows, FieldProtected. Each group is stored as five tables: a base table plus siblings
' suffixed _2 to _5. The five commands are reused for every group, each opening one reader per
' table, and a layout row's FieldAbstractTable code picks which reader supplies its column. Groups
' are processed strictly one after another, and all five readers are closed before the commands
' are pointed at the next group. Errors go to the caller, and the Finally block closes the readers
' and disposes the commands.
Imports System.Security.Cryptography
Imports AbstractPlus.EDITS50Wrapper
Imports System.Windows.Forms

Partial Public Class DBManager

#Region "Method -- Audit and Audit Error Functions"

    ''' <summary>
    ''' Every buffer needs FieldName and FieldAbstractTable columns and a writable FieldValue;
    ''' objBuffer and objAuditbuffer also need FieldProtected. The tables are changed in place
    ''' through their rows, so the results do not depend on ByRef. The function only ever returns
    ''' True; a missing column, a bad code or a database error surfaces as an exception instead.
    ''' Buffers are filled in the order objBuffer, objAuditbuffer, objACommbuffer, objClsbuffer,
    ''' objDisbuffer, objRCommbuffer, objTypbuffer, objErrbuffer, so an exception midway leaves
    ''' earlier buffers updated and later ones untouched.
    ''' </summary>
    Public Function LoadAuditAbstract(ByVal lAbsRefID As Long, ByRef objBuffer As DataTable, ByRef objAuditbuffer As DataTable, ByRef objACommbuffer As DataTable, ByRef objRCommbuffer As DataTable, ByRef objClsbuffer As DataTable _
                                      , ByRef objDisbuffer As DataTable, ByRef objTypbuffer As DataTable, ByRef objErrbuffer As DataTable) As Boolean

        ' One loop index is reused by each group's loop in turn.
        Dim i As Integer
        ' Shared by every loop below and reset only inside the Types and AuditErrors loops. In all
        ' other loops, a row whose FieldAbstractTable code matches no case inherits the value of
        ' whichever row was processed just before it, even a row of another buffer.
        Dim strFieldValue As String = String.Empty
        Dim strAggrOper As String = String.Empty
        Dim strFieldName As String
        ' Holds the layout row's table code: 1, 2, 4, 8 and 16 select the base table and the _2,
        ' _3, _4 and _5 tables, and 31 also reads from the base table.
        Dim iFieldTable As Integer

        ' The ID is a Long concatenated into the SQL text, so the WHERE clause always contains a
        ' plain integer literal. All five commands share the connection _conAbsPlus, which must
        ' already be open for ExecuteReader to succeed.
        Dim cmdMain As New OleDbCommand("SELECT * FROM Abstracts WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        ' The _2 to _5 tables are queried with the same ID, and the Abstracts loop only runs when
        ' each of them also has a row for it.
        Dim cmdMain2 As New OleDbCommand("SELECT * FROM Abstracts_2 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim cmdMain3 As New OleDbCommand("SELECT * FROM Abstracts_3 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim cmdMain4 As New OleDbCommand("SELECT * FROM Abstracts_4 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim cmdMain5 As New OleDbCommand("SELECT * FROM Abstracts_5 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)

        ' All five readers stay open together on one connection while the field loop runs, because
        ' consecutive layout rows may pull from any of them in any order.
        Dim drT As OleDbDataReader = cmdMain.ExecuteReader
        Dim drT2 As OleDbDataReader = cmdMain2.ExecuteReader
        Dim drT3 As OleDbDataReader = cmdMain3.ExecuteReader
        Dim drT4 As OleDbDataReader = cmdMain4.ExecuteReader
        Dim drT5 As OleDbDataReader = cmdMain5.ExecuteReader

        ' Everything from here on is covered by the Finally, which closes whatever readers drT to
        ' drT5 refer to at that moment.
        Try


            ' Only the first row of each table is used. AndAlso stops at the first table without a
            ' matching row, so later readers are not advanced. In that case objBuffer is left
            ' exactly as passed in, with no values cleared, unlike the later groups, which blank
            ' their buffers when the base row is missing.
            If drT.Read AndAlso drT2.Read AndAlso drT3.Read AndAlso drT4.Read AndAlso drT5.Read Then
                ' Each layout row names one column, and its value is looked up by name in the
                ' reader chosen by the row's table code; an empty buffer simply skips the loop.
                For i = 0 To objBuffer.Rows.Count - 1
                    ' FieldName is read as Object and assigned to a String, so it must not be
                    ' DBNull. The OleDb reader resolves the name case-sensitively first and then
                    ' case-insensitively.
                    strFieldName = objBuffer.Rows(i).Item("FieldName")
                    ' CInt converts the stored code; a DBNull or non-numeric code throws and
                    ' aborts the whole load.
                    iFieldTable = CInt(objBuffer.Rows(i).Item("FieldAbstractTable"))
                    ' Dispatch is by exact value, so a code such as 3 matches no case and leaves
                    ' strFieldValue as it was.
                    Select Case iFieldTable
                        Case 1
                            ' IIf evaluates both branches, so the column is read even when it is
                            ' DBNull. A null becomes an empty string; any other value is
                            ' implicitly converted to String. A FieldName that is not a column of
                            ' the chosen table throws IndexOutOfRangeException.
                            strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                        Case 2
                            ' Code 2 reads from the _2 table, which also carries the per-field
                            ' flag columns checked by the nested Select below.
                            strFieldValue = IIf(IsDBNull(drT2.Item(strFieldName)), String.Empty, drT2.Item(strFieldName))
                            ' ToUpper makes the CSSSF match case-insensitive, so a layout name
                            ' such as csssf7 still gets its FieldProtected set. Names outside
                            ' CSSSF1 to CSSSF25 leave FieldProtected untouched.
                            Select Case strFieldName.ToUpper
                                Case "CSSSF1"
                                    ' Each CSSSFn field takes its protection from the CSSSFnFlag
                                    ' column of the same _2 row. A DBNull flag becomes False. CStr
                                    ' then CBool accepts either a Boolean column or text such as
                                    ' True, False or a number, where any nonzero number gives True
                                    ' and other text throws InvalidCastException. Example: CSSSF3
                                    ' = 010 with CSSSF3Flag True yields FieldValue 010 and
                                    ' FieldProtected True; with a null flag, FieldProtected
                                    ' becomes False.
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF1Flag")), False, drT2.Item("CSSSF1Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        ' The flag is written in both outcomes, so a True left in
                                        ' the row from any earlier use is overwritten with False
                                        ' here.
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF2"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF2Flag")), False, drT2.Item("CSSSF2Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF3"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF3Flag")), False, drT2.Item("CSSSF3Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF4"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF4Flag")), False, drT2.Item("CSSSF4Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF5"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF5Flag")), False, drT2.Item("CSSSF5Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF6"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF6Flag")), False, drT2.Item("CSSSF6Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF7"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF7Flag")), False, drT2.Item("CSSSF7Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF8"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF8Flag")), False, drT2.Item("CSSSF8Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF9"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF9Flag")), False, drT2.Item("CSSSF9Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                ' CSSSF10 and above follow the same pattern. Select Case compares
                                ' whole strings, so CSSSF1 never matches CSSSF10 or CSSSF11.
                                Case "CSSSF10"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF10Flag")), False, drT2.Item("CSSSF10Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF11"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF11Flag")), False, drT2.Item("CSSSF11Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF12"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF12Flag")), False, drT2.Item("CSSSF12Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF13"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF13Flag")), False, drT2.Item("CSSSF13Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF14"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF14Flag")), False, drT2.Item("CSSSF14Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF15"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF15Flag")), False, drT2.Item("CSSSF15Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF16"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF16Flag")), False, drT2.Item("CSSSF16Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF17"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF17Flag")), False, drT2.Item("CSSSF17Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF18"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF18Flag")), False, drT2.Item("CSSSF18Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF19"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF19Flag")), False, drT2.Item("CSSSF19Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF20"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF20Flag")), False, drT2.Item("CSSSF20Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF21"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF21Flag")), False, drT2.Item("CSSSF21Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF22"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF22Flag")), False, drT2.Item("CSSSF22Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF23"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF23Flag")), False, drT2.Item("CSSSF23Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF24"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF24Flag")), False, drT2.Item("CSSSF24Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF25"
                                    If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF25Flag")), False, drT2.Item("CSSSF25Flag")))) Then
                                        objBuffer.Rows(i).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows(i).Item("FieldProtected") = False
                                    End If
                            End Select

                        ' Codes 4, 8 and 16 map to the _3, _4 and _5 readers. None of them apply
                        ' the flag logic, which runs only for code 2 fields named CSSSF1 to
                        ' CSSSF25.
                        Case 4
                            strFieldValue = IIf(IsDBNull(drT3.Item(strFieldName)), String.Empty, drT3.Item(strFieldName))
                        Case 8
                            strFieldValue = IIf(IsDBNull(drT4.Item(strFieldName)), String.Empty, drT4.Item(strFieldName))
                        Case 16
                            strFieldValue = IIf(IsDBNull(drT5.Item(strFieldName)), String.Empty, drT5.Item(strFieldName))
                        ' Code 31 reads the base table exactly as code 1 does. A code outside 1,
                        ' 2, 4, 8, 16 and 31 matches no case, and strFieldValue keeps the previous
                        ' row's value.
                        Case 31
                            strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                    End Select
                    ' Convert date time fields to NAACCR date time fomrat('YYYYMMDD')
                    Select Case strFieldName.ToUpper
                        ' The match is on field name only, whichever table supplied the value, and
                        ' happens only in the Abstracts and Audit groups; the other groups keep
                        ' these names' values unconverted.
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            ' Skipping empty text keeps a null date as an empty FieldValue instead
                            ' of handing an empty string to the converter.
                            If Not strFieldValue = String.Empty Then
                                strFieldValue = ConvertDateFormatToNAACCRFormat(strFieldValue)
                            End If
                    End Select
                    ' Every row is written, so each layout row reflects the current abstract, with
                    ' empty strings for null columns.
                    objBuffer.Rows(i).Item("FieldValue") = strFieldValue
                Next i
            End If

            ' The readers are closed before the commands are re-pointed, because the same commands
            ' and connection are executed again next. The Finally later closes these readers a
            ' second time only if the variables still point at them, and closing an already closed
            ' reader has no effect.
            drT.Close() : drT2.Close() : drT3.Close() : drT4.Close() : drT5.Close()

            ' The Audit group uses the same table-code mapping, CSSSF flags and date handling as
            ' Abstracts, but fills objAuditbuffer.
            cmdMain.CommandText = "SELECT * FROM Audit WHERE AbsRefID = " & lAbsRefID
            cmdMain2.CommandText = "SELECT * FROM  Audit_2 WHERE AbsRefID = " & lAbsRefID
            cmdMain3.CommandText = "SELECT * FROM Audit_3 WHERE AbsRefID = " & lAbsRefID
            cmdMain4.CommandText = "SELECT * FROM Audit_4 WHERE AbsRefID = " & lAbsRefID
            cmdMain5.CommandText = "SELECT * FROM Audit_5 WHERE AbsRefID = " & lAbsRefID

            ' Reassigning drT to drT5 replaces the closed Abstracts readers; from now on the
            ' Finally acts on these Audit readers.
            drT = cmdMain.ExecuteReader
            drT2 = cmdMain2.ExecuteReader
            drT3 = cmdMain3.ExecuteReader
            drT4 = cmdMain4.ExecuteReader
            drT5 = cmdMain5.ExecuteReader


            ' Unlike the Abstracts block, the base row and the sibling rows are tested separately.
            ' With no base row, the audit buffer is blanked in the Else below. With a base row but
            ' any sibling row missing, objAuditbuffer is left untouched.
            If drT.Read Then
                ' AndAlso short-circuits, so if Audit_2 has no row, the _3 to _5 readers are never
                ' advanced; they are closed right after this block anyway.
                If drT2.Read AndAlso drT3.Read AndAlso drT4.Read AndAlso drT5.Read Then
                    ' Each row is looked up as in the Abstracts loop, so every FieldName must
                    ' exist as a column in whichever Audit table its code selects.
                    For i = 0 To objAuditbuffer.Rows.Count - 1
                        strFieldName = objAuditbuffer.Rows(i).Item("FieldName")
                        ' As before, a DBNull or non-numeric code aborts the load with an
                        ' exception.
                        iFieldTable = CInt(objAuditbuffer.Rows(i).Item("FieldAbstractTable"))
                        Select Case iFieldTable
                            Case 1
                                strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                            Case 2
                                strFieldValue = IIf(IsDBNull(drT2.Item(strFieldName)), String.Empty, drT2.Item(strFieldName))
                                ' CSSSF names are again matched case-insensitively, and the flag
                                ' comes from the Audit_2 row, not from the abstract's _2 row.
                                Select Case strFieldName.ToUpper
                                    Case "CSSSF1"
                                        ' Same rule as for the abstract: a null flag becomes
                                        ' False, a numeric or Boolean-text flag is converted, and
                                        ' both outcomes are written.
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF1Flag")), False, drT2.Item("CSSSF1Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF2"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF2Flag")), False, drT2.Item("CSSSF2Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF3"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF3Flag")), False, drT2.Item("CSSSF3Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF4"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF4Flag")), False, drT2.Item("CSSSF4Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF5"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF5Flag")), False, drT2.Item("CSSSF5Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF6"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF6Flag")), False, drT2.Item("CSSSF6Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF7"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF7Flag")), False, drT2.Item("CSSSF7Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF8"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF8Flag")), False, drT2.Item("CSSSF8Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF9"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF9Flag")), False, drT2.Item("CSSSF9Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF10"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF10Flag")), False, drT2.Item("CSSSF10Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF11"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF11Flag")), False, drT2.Item("CSSSF11Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF12"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF12Flag")), False, drT2.Item("CSSSF12Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF13"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF13Flag")), False, drT2.Item("CSSSF13Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF14"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF14Flag")), False, drT2.Item("CSSSF14Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF15"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF15Flag")), False, drT2.Item("CSSSF15Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF16"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF16Flag")), False, drT2.Item("CSSSF16Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF17"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF17Flag")), False, drT2.Item("CSSSF17Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF18"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF18Flag")), False, drT2.Item("CSSSF18Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF19"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF19Flag")), False, drT2.Item("CSSSF19Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF20"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF20Flag")), False, drT2.Item("CSSSF20Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF21"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF21Flag")), False, drT2.Item("CSSSF21Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF22"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF22Flag")), False, drT2.Item("CSSSF22Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF23"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF23Flag")), False, drT2.Item("CSSSF23Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF24"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF24Flag")), False, drT2.Item("CSSSF24Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF25"
                                        If CBool(CStr(IIf(IsDBNull(drT2.Item("CSSSF25Flag")), False, drT2.Item("CSSSF25Flag")))) Then
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                                        End If
                                End Select
                            Case 4
                                strFieldValue = IIf(IsDBNull(drT3.Item(strFieldName)), String.Empty, drT3.Item(strFieldName))
                            Case 8
                                strFieldValue = IIf(IsDBNull(drT4.Item(strFieldName)), String.Empty, drT4.Item(strFieldName))
                            Case 16
                                strFieldValue = IIf(IsDBNull(drT5.Item(strFieldName)), String.Empty, drT5.Item(strFieldName))
                            ' Code 31 again reads the base Audit row. For the first audit row, an
                            ' unmatched code keeps the value left by the last objBuffer row.
                            Case 31
                                strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                        End Select
                        ' Convert date time fields to NAACCR date time fomrat('YYYYMMDD')
                        Select Case strFieldName.ToUpper
                            ' The same date conversion as for the abstract, applied to audit
                            ' fields with these names and skipped for empty values.
                            Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                                If Not strFieldValue = String.Empty Then
                                    strFieldValue = ConvertDateFormatToNAACCRFormat(strFieldValue)
                                End If
                        End Select
                        ' Written for every row, including empty strings from null columns.
                        objAuditbuffer.Rows(i).Item("FieldValue") = strFieldValue
                    Next i
                End If
            Else
                ' With no Audit row for this ID, every FieldValue is blanked, so no value from a
                ' previous load stays in the buffer.
                For i = 0 To objAuditbuffer.Rows.Count - 1
                    objAuditbuffer.Rows(i).Item("FieldValue") = String.Empty
                    ' FieldName is read as Object here, so ToUpper is resolved at run time through
                    ' late binding.
                    Select Case objAuditbuffer.Rows(i).Item("FieldName").ToUpper
                        ' Only the 25 CSSSF rows have FieldProtected reset to False here; every
                        ' other row keeps the FieldProtected it already had.
                        Case "CSSSF1", "CSSSF2", "CSSSF3", "CSSSF4", "CSSSF5", "CSSSF6", "CSSSF7", "CSSSF8", "CSSSF9", "CSSSF10", "CSSSF11", "CSSSF12", "CSSSF13", "CSSSF14", "CSSSF15", "CSSSF16", "CSSSF17", "CSSSF18", "CSSSF19", "CSSSF20", "CSSSF21", "CSSSF22", "CSSSF23", "CSSSF24", "CSSSF25"
                            objAuditbuffer.Rows(i).Item("FieldProtected") = False
                    End Select
                Next i
            End If

            ' Closing is required before the same five commands are executed for the next group.
            drT.Close() : drT2.Close() : drT3.Close() : drT4.Close() : drT5.Close()

            ' The auditor comments group uses the same five-table layout, but its rows get no flag
            ' or date handling.
            cmdMain.CommandText = "SELECT * FROM AuditorComments WHERE AbsRefID = " & lAbsRefID
            ' Each query returns every column, but only the columns named in the layout are read.
            cmdMain2.CommandText = "SELECT * FROM  AuditorComments_2 WHERE AbsRefID = " & lAbsRefID
            cmdMain3.CommandText = "SELECT * FROM AuditorComments_3 WHERE AbsRefID = " & lAbsRefID
            cmdMain4.CommandText = "SELECT * FROM AuditorComments_4 WHERE AbsRefID = " & lAbsRefID
            cmdMain5.CommandText = "SELECT * FROM AuditorComments_5 WHERE AbsRefID = " & lAbsRefID

            drT = cmdMain.ExecuteReader
            drT2 = cmdMain2.ExecuteReader
            drT3 = cmdMain3.ExecuteReader
            drT4 = cmdMain4.ExecuteReader
            drT5 = cmdMain5.ExecuteReader


            ' Same rule as Audit: no base row blanks objACommbuffer, while a base row with a
            ' missing sibling row leaves it unchanged.
            If drT.Read Then
                If drT2.Read AndAlso drT3.Read AndAlso drT4.Read AndAlso drT5.Read Then
                    For i = 0 To objACommbuffer.Rows.Count - 1
                        strFieldName = objACommbuffer.Rows(i).Item("FieldName")
                        iFieldTable = CInt(objACommbuffer.Rows(i).Item("FieldAbstractTable"))
                        Select Case iFieldTable
                            Case 1
                                strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                            Case 2
                                ' Code 2 is a plain read here, and FieldProtected is never
                                ' touched, so this buffer does not need that column.
                                strFieldValue = IIf(IsDBNull(drT2.Item(strFieldName)), String.Empty, drT2.Item(strFieldName))
                            Case 4
                                strFieldValue = IIf(IsDBNull(drT3.Item(strFieldName)), String.Empty, drT3.Item(strFieldName))
                            Case 8
                                strFieldValue = IIf(IsDBNull(drT4.Item(strFieldName)), String.Empty, drT4.Item(strFieldName))
                            Case 16
                                strFieldValue = IIf(IsDBNull(drT5.Item(strFieldName)), String.Empty, drT5.Item(strFieldName))
                            Case 31
                                ' As before, 31 means the base table, and other codes keep the
                                ' previous strFieldValue.
                                strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                        End Select
                        ' Values are stored as read, with nulls already turned into empty strings.
                        objACommbuffer.Rows(i).Item("FieldValue") = strFieldValue
                    Next i
                End If
            Else
                ' Only FieldValue is blanked; any other layout columns keep their contents.
                For i = 0 To objACommbuffer.Rows.Count - 1
                    objACommbuffer.Rows(i).Item("FieldValue") = String.Empty
                Next i
            End If

            ' Closed before the Classifications queries reuse the commands.
            drT.Close() : drT2.Close() : drT3.Close() : drT4.Close() : drT5.Close()

            ' Classifications follows the same pattern and fills objClsbuffer with plain values.
            cmdMain.CommandText = "SELECT * FROM Classifications WHERE AbsRefID = " & lAbsRefID
            cmdMain2.CommandText = "SELECT * FROM  Classifications_2 WHERE AbsRefID = " & lAbsRefID
            cmdMain3.CommandText = "SELECT * FROM Classifications_3 WHERE AbsRefID = " & lAbsRefID
            cmdMain4.CommandText = "SELECT * FROM Classifications_4 WHERE AbsRefID = " & lAbsRefID
            cmdMain5.CommandText = "SELECT * FROM Classifications_5 WHERE AbsRefID = " & lAbsRefID

            drT = cmdMain.ExecuteReader
            drT2 = cmdMain2.ExecuteReader
            drT3 = cmdMain3.ExecuteReader
            drT4 = cmdMain4.ExecuteReader
            drT5 = cmdMain5.ExecuteReader

            ' No base row blanks objClsbuffer; a base row without all four sibling rows leaves it
            ' as it was.
            If drT.Read Then
                If drT2.Read AndAlso drT3.Read AndAlso drT4.Read AndAlso drT5.Read Then
                    For i = 0 To objClsbuffer.Rows.Count - 1
                        strFieldName = objClsbuffer.Rows(i).Item("FieldName")
                        iFieldTable = CInt(objClsbuffer.Rows(i).Item("FieldAbstractTable"))
                        Select Case iFieldTable
                            Case 1
                                ' A FieldName missing from the Classifications table its code
                                ' selects throws here and ends the load.
                                strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                            Case 2
                                strFieldValue = IIf(IsDBNull(drT2.Item(strFieldName)), String.Empty, drT2.Item(strFieldName))
                            Case 4
                                strFieldValue = IIf(IsDBNull(drT3.Item(strFieldName)), String.Empty, drT3.Item(strFieldName))
                            Case 8
                                strFieldValue = IIf(IsDBNull(drT4.Item(strFieldName)), String.Empty, drT4.Item(strFieldName))
                            Case 16
                                strFieldValue = IIf(IsDBNull(drT5.Item(strFieldName)), String.Empty, drT5.Item(strFieldName))
                            Case 31
                                strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                        End Select
                        ' Unmatched codes keep the value of the previous row, which for the first
                        ' row may come from the auditor comments buffer.
                        objClsbuffer.Rows(i).Item("FieldValue") = strFieldValue
                    Next i
                End If
            Else
                For i = 0 To objClsbuffer.Rows.Count - 1
                    objClsbuffer.Rows(i).Item("FieldValue") = String.Empty
                Next i
            End If

            ' Closed before the discrepancy queries reuse the commands.
            drT.Close() : drT2.Close() : drT3.Close() : drT4.Close() : drT5.Close()

            ' These queries fill objDisbuffer, which is handled before objRCommbuffer even though
            ' the parameter list puts the reconcile buffer earlier.
            cmdMain.CommandText = "SELECT * FROM Discrepancys  WHERE AbsRefID = " & lAbsRefID
            cmdMain2.CommandText = "SELECT * FROM  Discrepancys_2 WHERE AbsRefID = " & lAbsRefID
            cmdMain3.CommandText = "SELECT * FROM Discrepancys_3 WHERE AbsRefID = " & lAbsRefID
            cmdMain4.CommandText = "SELECT * FROM Discrepancys_4 WHERE AbsRefID = " & lAbsRefID
            cmdMain5.CommandText = "SELECT * FROM Discrepancys_5 WHERE AbsRefID = " & lAbsRefID
            drT = cmdMain.ExecuteReader
            drT2 = cmdMain2.ExecuteReader
            drT3 = cmdMain3.ExecuteReader
            drT4 = cmdMain4.ExecuteReader
            drT5 = cmdMain5.ExecuteReader

            ' The same two-level test: no base row blanks objDisbuffer, and a missing sibling row
            ' leaves it unchanged.
            If drT.Read Then
                If drT2.Read AndAlso drT3.Read AndAlso drT4.Read AndAlso drT5.Read Then
                    For i = 0 To objDisbuffer.Rows.Count - 1
                        strFieldName = objDisbuffer.Rows(i).Item("FieldName")
                        iFieldTable = CInt(objDisbuffer.Rows(i).Item("FieldAbstractTable"))
                        Select Case iFieldTable
                            Case 1
                                strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                            Case 2
                                strFieldValue = IIf(IsDBNull(drT2.Item(strFieldName)), String.Empty, drT2.Item(strFieldName))
                            Case 4
                                strFieldValue = IIf(IsDBNull(drT3.Item(strFieldName)), String.Empty, drT3.Item(strFieldName))
                            Case 8
                                strFieldValue = IIf(IsDBNull(drT4.Item(strFieldName)), String.Empty, drT4.Item(strFieldName))
                            Case 16
                                strFieldValue = IIf(IsDBNull(drT5.Item(strFieldName)), String.Empty, drT5.Item(strFieldName))
                            Case 31
                                strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                        End Select
                        ' Written even when empty, so the buffer mirrors the current discrepancy
                        ' row.
                        objDisbuffer.Rows(i).Item("FieldValue") = strFieldValue
                    Next i
                End If
            Else
                For i = 0 To objDisbuffer.Rows.Count - 1
                    objDisbuffer.Rows(i).Item("FieldValue") = String.Empty
                Next i
            End If

            ' Closed before the reconcile comment queries reuse the commands.
            drT.Close() : drT2.Close() : drT3.Close() : drT4.Close() : drT5.Close()

            ' Reconcile comments are loaded sixth and fill objRCommbuffer, with no flag or date
            ' handling.
            cmdMain.CommandText = "SELECT * FROM Reconcile_Comments WHERE AbsRefID = " & lAbsRefID
            cmdMain2.CommandText = "SELECT * FROM  Reconcile_Comments_2  WHERE AbsRefID = " & lAbsRefID
            cmdMain3.CommandText = "SELECT * FROM  Reconcile_Comments_3 WHERE AbsRefID = " & lAbsRefID
            cmdMain4.CommandText = "SELECT * FROM  Reconcile_Comments_4 WHERE AbsRefID = " & lAbsRefID
            cmdMain5.CommandText = "SELECT * FROM  Reconcile_Comments_5 WHERE AbsRefID = " & lAbsRefID


            drT = cmdMain.ExecuteReader
            drT2 = cmdMain2.ExecuteReader
            drT3 = cmdMain3.ExecuteReader
            drT4 = cmdMain4.ExecuteReader
            drT5 = cmdMain5.ExecuteReader

            ' No base row blanks objRCommbuffer, and a missing sibling row leaves it unchanged.
            If drT.Read Then
                If drT2.Read AndAlso drT3.Read AndAlso drT4.Read AndAlso drT5.Read Then
                    For i = 0 To objRCommbuffer.Rows.Count - 1
                        strFieldName = objRCommbuffer.Rows(i).Item("FieldName")
                        iFieldTable = CInt(objRCommbuffer.Rows(i).Item("FieldAbstractTable"))
                        Select Case iFieldTable
                            Case 1
                                strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                            Case 2
                                strFieldValue = IIf(IsDBNull(drT2.Item(strFieldName)), String.Empty, drT2.Item(strFieldName))
                            Case 4
                                strFieldValue = IIf(IsDBNull(drT3.Item(strFieldName)), String.Empty, drT3.Item(strFieldName))
                            Case 8
                                strFieldValue = IIf(IsDBNull(drT4.Item(strFieldName)), String.Empty, drT4.Item(strFieldName))
                            Case 16
                                strFieldValue = IIf(IsDBNull(drT5.Item(strFieldName)), String.Empty, drT5.Item(strFieldName))
                            Case 31
                                strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                        End Select
                        ' Unmatched codes keep the value of the previous row, which may come from
                        ' the discrepancy buffer.
                        objRCommbuffer.Rows(i).Item("FieldValue") = strFieldValue
                    Next i
                End If
            Else
                For i = 0 To objRCommbuffer.Rows.Count - 1
                    objRCommbuffer.Rows(i).Item("FieldValue") = String.Empty
                Next i
            End If

            ' Closed before the Types queries reuse the commands.
            drT.Close() : drT2.Close() : drT3.Close() : drT4.Close() : drT5.Close()

            ' The Types group fills objTypbuffer.
            cmdMain.CommandText = "SELECT * FROM Types  WHERE AbsRefID = " & lAbsRefID
            cmdMain2.CommandText = "SELECT * FROM Types_2 WHERE AbsRefID = " & lAbsRefID
            cmdMain3.CommandText = "SELECT * FROM Types_3 WHERE AbsRefID = " & lAbsRefID
            cmdMain4.CommandText = "SELECT * FROM Types_4 WHERE AbsRefID = " & lAbsRefID
            cmdMain5.CommandText = "SELECT * FROM Types_5 WHERE AbsRefID = " & lAbsRefID
            drT = cmdMain.ExecuteReader
            drT2 = cmdMain2.ExecuteReader
            drT3 = cmdMain3.ExecuteReader
            drT4 = cmdMain4.ExecuteReader
            drT5 = cmdMain5.ExecuteReader

            ' The same two-level test as the earlier groups: no base row blanks the buffer, and a
            ' missing sibling row leaves it untouched.
            If drT.Read Then
                If drT2.Read AndAlso drT3.Read AndAlso drT4.Read AndAlso drT5.Read Then
                    For i = 0 To objTypbuffer.Rows.Count - 1
                        strFieldName = objTypbuffer.Rows(i).Item("FieldName")
                        iFieldTable = CInt(objTypbuffer.Rows(i).Item("FieldAbstractTable"))
                        ' This loop resets strFieldValue for each row, so here a code outside the
                        ' listed cases gives an empty FieldValue instead of the previous row's
                        ' value.
                        strFieldValue = String.Empty
                        Select Case iFieldTable
                            Case 1
                                strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                            Case 2
                                strFieldValue = IIf(IsDBNull(drT2.Item(strFieldName)), String.Empty, drT2.Item(strFieldName))
                            Case 4
                                strFieldValue = IIf(IsDBNull(drT3.Item(strFieldName)), String.Empty, drT3.Item(strFieldName))
                            Case 8
                                strFieldValue = IIf(IsDBNull(drT4.Item(strFieldName)), String.Empty, drT4.Item(strFieldName))
                            Case 16
                                strFieldValue = IIf(IsDBNull(drT5.Item(strFieldName)), String.Empty, drT5.Item(strFieldName))
                            Case 31
                                strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                        End Select
                        ' An empty FieldValue here means either a null column or an unmatched
                        ' table code.
                        objTypbuffer.Rows(i).Item("FieldValue") = strFieldValue
                    Next i
                End If
            Else
                For i = 0 To objTypbuffer.Rows.Count - 1
                    objTypbuffer.Rows(i).Item("FieldValue") = String.Empty
                Next i
            End If

            ' Closed before the final group reuses the commands.
            drT.Close() : drT2.Close() : drT3.Close() : drT4.Close() : drT5.Close()

            ' AuditErrors is the last group. Its readers are not closed in the main flow; the
            ' Finally closes them.
            cmdMain.CommandText = "SELECT * FROM AuditErrors  WHERE AbsRefID = " & lAbsRefID
            cmdMain2.CommandText = "SELECT * FROM AuditErrors_2 WHERE AbsRefID = " & lAbsRefID
            cmdMain3.CommandText = "SELECT * FROM AuditErrors_3 WHERE AbsRefID = " & lAbsRefID
            cmdMain4.CommandText = "SELECT * FROM AuditErrors_4 WHERE AbsRefID = " & lAbsRefID
            cmdMain5.CommandText = "SELECT * FROM AuditErrors_5 WHERE AbsRefID = " & lAbsRefID
            drT = cmdMain.ExecuteReader
            drT2 = cmdMain2.ExecuteReader
            drT3 = cmdMain3.ExecuteReader
            drT4 = cmdMain4.ExecuteReader
            drT5 = cmdMain5.ExecuteReader

            ' No base row blanks objErrbuffer, and a missing sibling row leaves it unchanged.
            If drT.Read Then
                If drT2.Read AndAlso drT3.Read AndAlso drT4.Read AndAlso drT5.Read Then
                    For i = 0 To objErrbuffer.Rows.Count - 1
                        strFieldName = objErrbuffer.Rows(i).Item("FieldName")
                        iFieldTable = CInt(objErrbuffer.Rows(i).Item("FieldAbstractTable"))
                        ' Reset per row, as in the Types loop, so unmatched codes yield an empty
                        ' value.
                        strFieldValue = String.Empty
                        Select Case iFieldTable
                            Case 1
                                strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                            Case 2
                                strFieldValue = IIf(IsDBNull(drT2.Item(strFieldName)), String.Empty, drT2.Item(strFieldName))
                            Case 4
                                strFieldValue = IIf(IsDBNull(drT3.Item(strFieldName)), String.Empty, drT3.Item(strFieldName))
                            Case 8
                                strFieldValue = IIf(IsDBNull(drT4.Item(strFieldName)), String.Empty, drT4.Item(strFieldName))
                            Case 16
                                strFieldValue = IIf(IsDBNull(drT5.Item(strFieldName)), String.Empty, drT5.Item(strFieldName))
                            Case 31
                                strFieldValue = IIf(IsDBNull(drT.Item(strFieldName)), String.Empty, drT.Item(strFieldName))
                        End Select
                        ' Values are stored as read, with nulls as empty strings.
                        objErrbuffer.Rows(i).Item("FieldValue") = strFieldValue
                    Next i
                End If
            Else
                For i = 0 To objErrbuffer.Rows.Count - 1
                    objErrbuffer.Rows(i).Item("FieldValue") = String.Empty
                Next i
            End If


            ' Reached only when every group has completed; no path returns False.
            Return True

        Catch ex As Exception
            ' Any failure reaches the caller after the Finally runs, and buffers filled by earlier
            ' groups keep their new values.
            Throw ex
        Finally
            ' Close acts on whatever each variable refers to at this moment: the AuditErrors
            ' readers on success, or the readers of the group that failed. Closing a reader that
            ' is already closed has no effect.
            drT.Close() : drT2.Close() : drT3.Close() : drT4.Close() : drT5.Close()

            ' Only the five command objects are released here; the shared connection _conAbsPlus
            ' is not closed.
            cmdMain.Dispose()
            cmdMain2.Dispose()
            cmdMain3.Dispose()
            cmdMain4.Dispose()
            cmdMain5.Dispose()
        End Try
    End Function

#End Region


End Class
