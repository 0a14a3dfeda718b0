' Loads one abstract, identified by AbsRefID, into eight caller-supplied field tables. It reads
' each record group from six parallel database tables that share the AbsRefID key. For each buffer
' row, FieldName names a column and FieldAbstractTable selects which of the six open readers holds
' it; the value, or String.Empty for a database null, is written into FieldValue. The same six
' command objects and reader variables are reused for eight groups in a fixed sequence: Abstracts,
' Audit, AuditorComments, Classifications, Discrepancys, Reconcile_Comments, Types and
' AuditErrors. Each group's readers are closed before the commands get new text. The Abstracts and
' Audit groups also set FieldProtected on the CSSSF1 to CSSSF25 fields from matching flag columns,
' and pass three date fields through ConvertDateFormatToNAACCRFormat.
Option Explicit On
Imports System.Data.OleDb
Imports AbstractPlus.Entities
Imports XMLExchangePlus
Imports AbstractPlus.Logger
Imports EDITS50Class

Partial Public Class DataManager

#Region "Variable Declarations"


#End Region
#Region "Constructor"
#End Region
#Region "Load Methods"
    ''' <summary>
    ''' Each DataTable argument is a list of field definitions, not data rows. Every row must carry
    ''' FieldName and FieldAbstractTable, plus FieldValue, which this method overwrites. Rows for
    ''' CSSSF fields in the Abstracts and Audit buffers also need FieldProtected. The tables are
    ''' modified in place, so the caller sees the results through the same objects. The method
    ''' returns True or throws; the class connection _conAbsPlus must already be open, because
    ''' ExecuteReader fails on a closed connection.
    ''' </summary>
    Public Function LoadAuditAbstract(ByVal lAbsRefID As Long, ByRef objBuffer As DataTable, ByRef objAuditbuffer As DataTable, ByRef objACommbuffer As DataTable, ByRef objRCommbuffer As DataTable, ByRef objClsbuffer As DataTable, ByRef objDisbuffer As DataTable, ByRef objTypbuffer As DataTable, ByRef objErrbuffer As DataTable) As Boolean
        Dim lCount As Integer
        ' Shared by all eight loops and never cleared between groups. Only the Types and
        ' AuditErrors loops reset it at the start of each row; the other loops assign it only
        ' inside a matching Case arm.
        Dim sFieldData As String = String.Empty
        Dim sSanitizedFieldData As String = String.Empty
        Dim sFieldName As String
        Dim iTable As Integer
        Dim sTypeUpper As String
        ' The ID is concatenated into the SQL as numeric text, so an lAbsRefID of 42 produces
        ' "SELECT * FROM Abstracts WHERE AbsRefID = 42". The six commands start on Abstracts
        ' through Abstracts_6 and are later re-pointed to the other groups by changing only
        ' CommandText.
        Dim ocmdAbs As New OleDbCommand("SELECT * FROM Abstracts WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim ocmdAbs2 As New OleDbCommand("SELECT * FROM Abstracts_2 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim ocmdAbs3 As New OleDbCommand("SELECT * FROM Abstracts_3 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim ocmdAbs4 As New OleDbCommand("SELECT * FROM Abstracts_4 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim ocmdAbs5 As New OleDbCommand("SELECT * FROM Abstracts_5 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim ocmdAbs6 As New OleDbCommand("SELECT * FROM Abstracts_6 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        ' All six readers are open at the same time on the one connection, because a single field
        ' list mixes columns from all six tables. These calls come before the Try block, so the
        ' logging in the Catch and the cleanup in the Finally cover only the work that follows
        ' them.
        Dim oreaAbs As OleDbDataReader = ocmdAbs.ExecuteReader
        Dim oreaAbs2 As OleDbDataReader = ocmdAbs2.ExecuteReader
        Dim oreaAbs3 As OleDbDataReader = ocmdAbs3.ExecuteReader
        Dim oreaAbs4 As OleDbDataReader = ocmdAbs4.ExecuteReader
        Dim oreaAbs5 As OleDbDataReader = ocmdAbs5.ExecuteReader
        Dim oreaAbs6 As OleDbDataReader = ocmdAbs6.ExecuteReader
        ' Everything from here on is covered by one handler. Any failure in any group is logged
        ' under the method's name and rethrown, and the readers and commands are released in
        ' Finally.
        Try
            ' All six tables must return a row; AndAlso stops at the first Read that returns False
            ' and does not advance the later readers. In that case objBuffer is left exactly as
            ' the caller passed it, with nothing blanked. Only the first row each reader returns
            ' is used, even if the key matches more than one.
            If oreaAbs.Read AndAlso oreaAbs2.Read AndAlso oreaAbs3.Read AndAlso oreaAbs4.Read AndAlso oreaAbs5.Read AndAlso oreaAbs6.Read Then
                ' Walks the field list by index; an empty buffer simply skips the loop. The
                ' buffer's row order decides the order in which columns are read, which does not
                ' matter here because every reader is already positioned on its single row.
                For lCount = 0 To objBuffer.Rows.Count - 1
                    sFieldName = objBuffer.Rows.Item(lCount).Item("FieldName")
                    ' FieldAbstractTable is a code, not a position. The values 1, 2, 4, 8, 16 and
                    ' 32 pick readers one to six in order. For example, a row with 8 reads its
                    ' column from oreaAbs4, that is, the Abstracts_4 row for this ID.
                    iTable = objBuffer.Rows.Item(lCount).Item("FieldAbstractTable")
                    Select Case iTable
                        Case 1
                            ' IIf evaluates both branches, so the column is fetched twice. A
                            ' DBNull becomes String.Empty; any other value is converted to String
                            ' by the implicit assignment. A FieldName that the selected table does
                            ' not have makes the reader indexer throw, and the Catch logs and
                            ' rethrows that exception.
                            sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                        Case 2
                            sFieldData = IIf(IsDBNull(oreaAbs2(sFieldName)), String.Empty, oreaAbs2(sFieldName))

                            ' Only fields whose code selects table 2 get this check. The
                            ' comparison goes through ToUpper, so a buffer name such as "csssf3"
                            ' still matches "CSSSF3". Each CSSSFn field takes its protected state
                            ' from the sibling column CSSSFnFlag in the same Abstracts_2 row.
                            Select Case sFieldName.ToUpper()
                                Case "CSSSF1"
                                    ' The flag goes through text on its way to Boolean. A null
                                    ' becomes False, then "False", then false. A stored True gives
                                    ' "True" and a stored -1 gives "-1", both true; a stored 0
                                    ' gives "0", which is false. FieldProtected is written on
                                    ' every load, so a row that an earlier load marked protected
                                    ' is reset when its flag is now clear.
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF1Flag")), False, oreaAbs2("CSSSF1Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                ' CSSSF2 through CSSSF25 repeat the same pattern, and each arm
                                ' reads only its own numbered flag column. A new field of this
                                ' family needs its own arm here, another in the Audit block, and
                                ' an entry in the Audit blanking list.
                                Case "CSSSF2"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF2Flag")), False, oreaAbs2("CSSSF2Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF3"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF3Flag")), False, oreaAbs2("CSSSF3Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF4"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF4Flag")), False, oreaAbs2("CSSSF4Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF5"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF5Flag")), False, oreaAbs2("CSSSF5Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF6"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF6Flag")), False, oreaAbs2("CSSSF6Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF7"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF7Flag")), False, oreaAbs2("CSSSF7Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF8"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF8Flag")), False, oreaAbs2("CSSSF8Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF9"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF9Flag")), False, oreaAbs2("CSSSF9Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF10"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF10Flag")), False, oreaAbs2("CSSSF10Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF11"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF11Flag")), False, oreaAbs2("CSSSF11Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF12"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF12Flag")), False, oreaAbs2("CSSSF12Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF13"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF13Flag")), False, oreaAbs2("CSSSF13Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF14"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF14Flag")), False, oreaAbs2("CSSSF14Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF15"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF15Flag")), False, oreaAbs2("CSSSF15Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF16"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF16Flag")), False, oreaAbs2("CSSSF16Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF17"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF17Flag")), False, oreaAbs2("CSSSF17Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF18"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF18Flag")), False, oreaAbs2("CSSSF18Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF19"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF19Flag")), False, oreaAbs2("CSSSF19Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF20"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF20Flag")), False, oreaAbs2("CSSSF20Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF21"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF21Flag")), False, oreaAbs2("CSSSF21Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF22"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF22Flag")), False, oreaAbs2("CSSSF22Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF23"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF23Flag")), False, oreaAbs2("CSSSF23Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF24"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF24Flag")), False, oreaAbs2("CSSSF24Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                                Case "CSSSF25"
                                    If CStr(IIf(IsDBNull(oreaAbs2("CSSSF25Flag")), False, oreaAbs2("CSSSF25Flag"))) Then
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                    Else
                                        objBuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                    End If
                            End Select
                        ' Tables three to six carry no protection flags, so fields coded 4, 8, 16
                        ' or 32 only receive a value and their FieldProtected column is not
                        ' touched.
                        Case 4
                            sFieldData = IIf(IsDBNull(oreaAbs3(sFieldName)), String.Empty, oreaAbs3(sFieldName))
                        Case 8
                            sFieldData = IIf(IsDBNull(oreaAbs4(sFieldName)), String.Empty, oreaAbs4(sFieldName))
                        Case 16
                            sFieldData = IIf(IsDBNull(oreaAbs5(sFieldName)), String.Empty, oreaAbs5(sFieldName))
                        Case 32
                            sFieldData = IIf(IsDBNull(oreaAbs6(sFieldName)), String.Empty, oreaAbs6(sFieldName))
                        ' Code 31 reads from the same first-table reader as code 1, so both codes
                        ' yield the Abstracts column of that name.
                        Case 31
                            sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                    End Select

                    ' This check runs for every field, whatever its table code, so a date column
                    ' moved to another table keeps its conversion. Only a non-empty value is
                    ' converted; a null or blank date stays String.Empty and never reaches
                    ' ConvertDateFormatToNAACCRFormat.
                    Select Case sFieldName.ToUpper()
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If sFieldData <> String.Empty Then
                                sFieldData = ConvertDateFormatToNAACCRFormat(sFieldData)
                            End If
                    End Select


                    ' The result goes back into the caller's table. A field with a table-2 CSSSF
                    ' name gets both its value and its protection set in the same pass.
                    objBuffer.Rows.Item(lCount).Item("FieldValue") = sFieldData
                Next
            End If

            ' The Abstracts readers must be closed before their commands run again. Each
            ' OleDbCommand is reused with new CommandText, and a command cannot execute while its
            ' own reader is still open.
            oreaAbs.Close()
            oreaAbs2.Close()
            oreaAbs3.Close()
            oreaAbs4.Close()
            oreaAbs5.Close()
            oreaAbs6.Close()

            ' The Audit group mirrors the Abstracts layout: six tables, Audit through Audit_6,
            ' keyed by the same AbsRefID and read through the same six command objects.
            ocmdAbs.CommandText = "SELECT * FROM Audit WHERE AbsRefID = " & lAbsRefID
            ocmdAbs2.CommandText = "SELECT * FROM Audit_2 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs3.CommandText = "SELECT * FROM Audit_3 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs4.CommandText = "SELECT * FROM Audit_4 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs5.CommandText = "SELECT * FROM Audit_5 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs6.CommandText = "SELECT * FROM Audit_6 WHERE AbsRefID = " & lAbsRefID

            ' Reassigning the reader variables means that later Close calls, including those in
            ' Finally, act on these new readers; the Abstracts readers were already closed above.
            oreaAbs = ocmdAbs.ExecuteReader()
            oreaAbs2 = ocmdAbs2.ExecuteReader()
            oreaAbs3 = ocmdAbs3.ExecuteReader()
            oreaAbs4 = ocmdAbs4.ExecuteReader()
            oreaAbs5 = ocmdAbs5.ExecuteReader()
            oreaAbs6 = ocmdAbs6.ExecuteReader()

            ' Unlike the Abstracts group, the missing-record case is split. When Audit has no row
            ' for this ID, the Else branch blanks the buffer. When Audit has a row but any of
            ' Audit_2 to Audit_6 does not, objAuditbuffer is left unchanged.
            If oreaAbs.Read Then
                If oreaAbs2.Read AndAlso oreaAbs3.Read AndAlso oreaAbs4.Read AndAlso oreaAbs5.Read AndAlso oreaAbs6.Read Then
                    ' This is the same per-field dispatch as the Abstracts loop, reading from the
                    ' Audit tables and writing into objAuditbuffer.
                    For lCount = 0 To objAuditbuffer.Rows.Count - 1
                        sFieldName = objAuditbuffer.Rows.Item(lCount).Item("FieldName")
                        iTable = objAuditbuffer.Rows.Item(lCount).Item("FieldAbstractTable")
                        Select Case iTable
                            Case 1
                                sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                            Case 2
                                sFieldData = IIf(IsDBNull(oreaAbs2(sFieldName)), String.Empty, oreaAbs2(sFieldName))

                                ' Audit_2 has its own CSSSFnFlag columns, so a field's audit-side
                                ' protection comes from the audit record and is set independently
                                ' of the abstract's.
                                Select Case sFieldName.ToUpper()
                                    Case "CSSSF1"
                                        ' The flag conversion is the same as in the Abstracts
                                        ' block: a null counts as False, and the resulting text
                                        ' must be convertible to Boolean.
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF1Flag")), False, oreaAbs2("CSSSF1Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF2"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF2Flag")), False, oreaAbs2("CSSSF2Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF3"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF3Flag")), False, oreaAbs2("CSSSF3Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF4"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF4Flag")), False, oreaAbs2("CSSSF4Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF5"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF5Flag")), False, oreaAbs2("CSSSF5Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF6"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF6Flag")), False, oreaAbs2("CSSSF6Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF7"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF7Flag")), False, oreaAbs2("CSSSF7Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF8"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF8Flag")), False, oreaAbs2("CSSSF8Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF9"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF9Flag")), False, oreaAbs2("CSSSF9Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF10"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF10Flag")), False, oreaAbs2("CSSSF10Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF11"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF11Flag")), False, oreaAbs2("CSSSF11Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF12"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF12Flag")), False, oreaAbs2("CSSSF12Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF13"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF13Flag")), False, oreaAbs2("CSSSF13Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF14"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF14Flag")), False, oreaAbs2("CSSSF14Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF15"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF15Flag")), False, oreaAbs2("CSSSF15Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF16"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF16Flag")), False, oreaAbs2("CSSSF16Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF17"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF17Flag")), False, oreaAbs2("CSSSF17Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF18"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF18Flag")), False, oreaAbs2("CSSSF18Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF19"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF19Flag")), False, oreaAbs2("CSSSF19Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF20"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF20Flag")), False, oreaAbs2("CSSSF20Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF21"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF21Flag")), False, oreaAbs2("CSSSF21Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF22"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF22Flag")), False, oreaAbs2("CSSSF22Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF23"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF23Flag")), False, oreaAbs2("CSSSF23Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF24"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF24Flag")), False, oreaAbs2("CSSSF24Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                    Case "CSSSF25"
                                        If CStr(IIf(IsDBNull(oreaAbs2("CSSSF25Flag")), False, oreaAbs2("CSSSF25Flag"))) Then
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = True
                                        Else
                                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                                        End If
                                End Select
                            ' Audit fields coded 4 to 32 take a value only, just as in the
                            ' Abstracts loop.
                            Case 4
                                sFieldData = IIf(IsDBNull(oreaAbs3(sFieldName)), String.Empty, oreaAbs3(sFieldName))
                            Case 8
                                sFieldData = IIf(IsDBNull(oreaAbs4(sFieldName)), String.Empty, oreaAbs4(sFieldName))
                            Case 16
                                sFieldData = IIf(IsDBNull(oreaAbs5(sFieldName)), String.Empty, oreaAbs5(sFieldName))
                            Case 32
                                sFieldData = IIf(IsDBNull(oreaAbs6(sFieldName)), String.Empty, oreaAbs6(sFieldName))
                            ' Code 31 again maps to the first table, here Audit.
                            Case 31
                                sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                        End Select

                        ' The Audit copies of the three date fields go through the same
                        ' conversion, so the audit buffer holds these dates in the same form as
                        ' objBuffer.
                        Select Case sFieldName.ToUpper()
                            Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                                If sFieldData <> String.Empty Then
                                    sFieldData = ConvertDateFormatToNAACCRFormat(sFieldData)
                                End If
                        End Select

                        ' The value is stored after any date conversion, so FieldValue never holds
                        ' the raw form of those three fields.
                        objAuditbuffer.Rows.Item(lCount).Item("FieldValue") = sFieldData
                    Next
                End If
            Else
                ' With no Audit row, every field is blanked and the 25 CSSSF fields are marked
                ' unprotected, replacing whatever objAuditbuffer held before the call.
                For lCount = 0 To objAuditbuffer.Rows.Count - 1
                    objAuditbuffer.Rows.Item(lCount).Item("FieldValue") = String.Empty
                    ' FieldName is read as Object and ToUpper is resolved late-bound at run time,
                    ' which compiles only while Option Strict is off. The upper-casing makes the
                    ' match case-insensitive, as in the loops above.
                    Select Case objAuditbuffer.Rows.Item(lCount).Item("FieldName").ToUpper
                        ' This list names the same 25 fields as the Case arms above; rows with
                        ' other names keep their existing FieldProtected value.
                        Case "CSSSF1", "CSSSF2", "CSSSF3", "CSSSF4", "CSSSF5", "CSSSF6", "CSSSF7", "CSSSF8", "CSSSF9", "CSSSF10", "CSSSF11", "CSSSF12", "CSSSF13", "CSSSF14", "CSSSF15", "CSSSF16", "CSSSF17", "CSSSF18", "CSSSF19", "CSSSF20", "CSSSF21", "CSSSF22", "CSSSF23", "CSSSF24", "CSSSF25"
                            objAuditbuffer.Rows.Item(lCount).Item("FieldProtected") = False
                    End Select
                Next
            End If

            ' The Audit readers are closed before the commands are re-pointed, for the same reason
            ' as after the Abstracts group.
            oreaAbs.Close()
            oreaAbs2.Close()
            oreaAbs3.Close()
            oreaAbs4.Close()
            oreaAbs5.Close()
            oreaAbs6.Close()

            ' AuditorComments fills objACommbuffer. This group and all later ones only copy
            ' values: no protection flags and no date conversion.
            ocmdAbs.CommandText = "SELECT * FROM AuditorComments WHERE AbsRefID = " & lAbsRefID
            ocmdAbs2.CommandText = "SELECT * FROM  AuditorComments_2 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs3.CommandText = "SELECT * FROM AuditorComments_3 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs4.CommandText = "SELECT * FROM AuditorComments_4 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs5.CommandText = "SELECT * FROM AuditorComments_5 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs6.CommandText = "SELECT * FROM AuditorComments_6 WHERE AbsRefID = " & lAbsRefID

            ' The readers are executed in the same order as before, one per table of the group.
            oreaAbs = ocmdAbs.ExecuteReader()
            oreaAbs2 = ocmdAbs2.ExecuteReader()
            oreaAbs3 = ocmdAbs3.ExecuteReader()
            oreaAbs4 = ocmdAbs4.ExecuteReader()
            oreaAbs5 = ocmdAbs5.ExecuteReader()
            oreaAbs6 = ocmdAbs6.ExecuteReader()

            ' If AuditorComments has no row for this ID, every FieldValue is blanked. If the first
            ' table has a row but any of the other five does not, the buffer is left untouched.
            If oreaAbs.Read Then
                If oreaAbs2.Read AndAlso oreaAbs3.Read AndAlso oreaAbs4.Read AndAlso oreaAbs5.Read AndAlso oreaAbs6.Read Then
                    ' Looping over the comment buffer's own field list, so its row count is
                    ' independent of the other buffers.
                    For lCount = 0 To objACommbuffer.Rows.Count - 1
                        sFieldName = objACommbuffer.Rows.Item(lCount).Item("FieldName")
                        iTable = objACommbuffer.Rows.Item(lCount).Item("FieldAbstractTable")
                        ' This is the same six-way code dispatch. Table-2 fields in this group get
                        ' no CSSSF handling even if a name matches that pattern.
                        Select Case iTable
                            Case 1
                                sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                            Case 2
                                sFieldData = IIf(IsDBNull(oreaAbs2(sFieldName)), String.Empty, oreaAbs2(sFieldName))
                            Case 4
                                sFieldData = IIf(IsDBNull(oreaAbs3(sFieldName)), String.Empty, oreaAbs3(sFieldName))
                            Case 8
                                sFieldData = IIf(IsDBNull(oreaAbs4(sFieldName)), String.Empty, oreaAbs4(sFieldName))
                            Case 16
                                sFieldData = IIf(IsDBNull(oreaAbs5(sFieldName)), String.Empty, oreaAbs5(sFieldName))
                            Case 32
                                sFieldData = IIf(IsDBNull(oreaAbs6(sFieldName)), String.Empty, oreaAbs6(sFieldName))
                            ' Code 31 maps to the first table, AuditorComments, as in every group.
                            Case 31
                                sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                        End Select
                        ' Each value is stored as it comes from the database, or as String.Empty
                        ' for a null.
                        objACommbuffer.Rows.Item(lCount).Item("FieldValue") = sFieldData
                    Next
                End If
            Else
                ' Blanking keeps values left over from a previous abstract from showing for an ID
                ' with no comments record.
                For lCount = 0 To objACommbuffer.Rows.Count - 1
                    objACommbuffer.Rows.Item(lCount).Item("FieldValue") = String.Empty
                Next
            End If

            ' The comments readers are released before the Classifications queries reuse the
            ' commands.
            oreaAbs.Close()
            oreaAbs2.Close()
            oreaAbs3.Close()
            oreaAbs4.Close()
            oreaAbs5.Close()
            oreaAbs6.Close()

            ' The Classifications tables fill objClsbuffer, using the same six-table pattern and
            ' plain value copying.
            ocmdAbs.CommandText = "SELECT * FROM Classifications WHERE AbsRefID = " & lAbsRefID
            ocmdAbs2.CommandText = "SELECT * FROM  Classifications_2 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs3.CommandText = "SELECT * FROM Classifications_3 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs4.CommandText = "SELECT * FROM Classifications_4 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs5.CommandText = "SELECT * FROM Classifications_5 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs6.CommandText = "SELECT * FROM Classifications_6 WHERE AbsRefID = " & lAbsRefID

            ' The six Classifications readers are again open together, so a field from any of the
            ' six tables can be looked up in one pass.
            oreaAbs = ocmdAbs.ExecuteReader()
            oreaAbs2 = ocmdAbs2.ExecuteReader()
            oreaAbs3 = ocmdAbs3.ExecuteReader()
            oreaAbs4 = ocmdAbs4.ExecuteReader()
            oreaAbs5 = ocmdAbs5.ExecuteReader()
            oreaAbs6 = ocmdAbs6.ExecuteReader()

            ' A missing Classifications row blanks the buffer; a partial set of rows leaves it
            ' unchanged.
            If oreaAbs.Read Then
                If oreaAbs2.Read AndAlso oreaAbs3.Read AndAlso oreaAbs4.Read AndAlso oreaAbs5.Read AndAlso oreaAbs6.Read Then
                    ' Values are resolved per field definition, so the buffer decides which
                    ' columns are fetched and in what order.
                    For lCount = 0 To objClsbuffer.Rows.Count - 1
                        sFieldName = objClsbuffer.Rows.Item(lCount).Item("FieldName")
                        iTable = objClsbuffer.Rows.Item(lCount).Item("FieldAbstractTable")
                        Select Case iTable
                            Case 1
                                sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                            Case 2
                                sFieldData = IIf(IsDBNull(oreaAbs2(sFieldName)), String.Empty, oreaAbs2(sFieldName))
                            Case 4
                                sFieldData = IIf(IsDBNull(oreaAbs3(sFieldName)), String.Empty, oreaAbs3(sFieldName))
                            Case 8
                                sFieldData = IIf(IsDBNull(oreaAbs4(sFieldName)), String.Empty, oreaAbs4(sFieldName))
                            Case 16
                                sFieldData = IIf(IsDBNull(oreaAbs5(sFieldName)), String.Empty, oreaAbs5(sFieldName))
                            Case 32
                                sFieldData = IIf(IsDBNull(oreaAbs6(sFieldName)), String.Empty, oreaAbs6(sFieldName))
                            Case 31
                                sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                        End Select
                        ' The converted text replaces FieldValue in objClsbuffer.
                        objClsbuffer.Rows.Item(lCount).Item("FieldValue") = sFieldData
                    Next
                End If
            Else
                ' This runs only when Classifications itself has no row for the ID.
                For lCount = 0 To objClsbuffer.Rows.Count - 1
                    objClsbuffer.Rows.Item(lCount).Item("FieldValue") = String.Empty
                Next
            End If

            ' The Classifications readers are closed so the Discrepancys queries can run on the
            ' same command objects.
            oreaAbs.Close()
            oreaAbs2.Close()
            oreaAbs3.Close()
            oreaAbs4.Close()
            oreaAbs5.Close()
            oreaAbs6.Close()

            ' The Discrepancys tables fill objDisbuffer. The SQL text tolerates the extra spaces
            ' in these and the following command strings.
            ocmdAbs.CommandText = "SELECT * FROM Discrepancys  WHERE AbsRefID = " & lAbsRefID
            ocmdAbs2.CommandText = "SELECT * FROM  Discrepancys_2 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs3.CommandText = "SELECT * FROM Discrepancys_3 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs4.CommandText = "SELECT * FROM Discrepancys_4 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs5.CommandText = "SELECT * FROM Discrepancys_5 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs6.CommandText = "SELECT * FROM Discrepancys_6 WHERE AbsRefID = " & lAbsRefID

            ' Each reader again pairs with one table of the group, from Discrepancys to
            ' Discrepancys_6.
            oreaAbs = ocmdAbs.ExecuteReader()
            oreaAbs2 = ocmdAbs2.ExecuteReader()
            oreaAbs3 = ocmdAbs3.ExecuteReader()
            oreaAbs4 = ocmdAbs4.ExecuteReader()
            oreaAbs5 = ocmdAbs5.ExecuteReader()
            oreaAbs6 = ocmdAbs6.ExecuteReader()

            ' If the first Discrepancys table has no row, the buffer is blanked; otherwise all six
            ' tables must have a row before any field is filled.
            If oreaAbs.Read Then
                If oreaAbs2.Read AndAlso oreaAbs3.Read AndAlso oreaAbs4.Read AndAlso oreaAbs5.Read AndAlso oreaAbs6.Read Then
                    ' This is the same per-field read as the groups above, with no special cases.
                    For lCount = 0 To objDisbuffer.Rows.Count - 1
                        sFieldName = objDisbuffer.Rows.Item(lCount).Item("FieldName")
                        iTable = objDisbuffer.Rows.Item(lCount).Item("FieldAbstractTable")
                        Select Case iTable
                            Case 1
                                sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                            Case 2
                                sFieldData = IIf(IsDBNull(oreaAbs2(sFieldName)), String.Empty, oreaAbs2(sFieldName))
                            Case 4
                                sFieldData = IIf(IsDBNull(oreaAbs3(sFieldName)), String.Empty, oreaAbs3(sFieldName))
                            Case 8
                                sFieldData = IIf(IsDBNull(oreaAbs4(sFieldName)), String.Empty, oreaAbs4(sFieldName))
                            Case 16
                                sFieldData = IIf(IsDBNull(oreaAbs5(sFieldName)), String.Empty, oreaAbs5(sFieldName))
                            Case 32
                                sFieldData = IIf(IsDBNull(oreaAbs6(sFieldName)), String.Empty, oreaAbs6(sFieldName))
                            Case 31
                                sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                        End Select
                        ' The value goes to objDisbuffer, keyed by the field's row position.
                        objDisbuffer.Rows.Item(lCount).Item("FieldValue") = sFieldData
                    Next
                End If
            Else
                ' Clears every discrepancy value for an ID that has no Discrepancys row.
                For lCount = 0 To objDisbuffer.Rows.Count - 1
                    objDisbuffer.Rows.Item(lCount).Item("FieldValue") = String.Empty
                Next
            End If

            ' The Discrepancys readers are released before the commands move to
            ' Reconcile_Comments.
            oreaAbs.Close()
            oreaAbs2.Close()
            oreaAbs3.Close()
            oreaAbs4.Close()
            oreaAbs5.Close()
            oreaAbs6.Close()

            ' Reconcile_Comments is loaded sixth, although objRCommbuffer is the fifth buffer
            ' parameter; the loading order follows these blocks, not the parameter list.
            ocmdAbs.CommandText = "SELECT * FROM Reconcile_Comments WHERE AbsRefID = " & lAbsRefID
            ocmdAbs2.CommandText = "SELECT * FROM  Reconcile_Comments_2  WHERE AbsRefID = " & lAbsRefID
            ocmdAbs3.CommandText = "SELECT * FROM  Reconcile_Comments_3 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs4.CommandText = "SELECT * FROM  Reconcile_Comments_4 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs5.CommandText = "SELECT * FROM  Reconcile_Comments_5 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs6.CommandText = "SELECT * FROM  Reconcile_Comments_6 WHERE AbsRefID = " & lAbsRefID


            ' The readers are re-executed against the Reconcile_Comments tables.
            oreaAbs = ocmdAbs.ExecuteReader()
            oreaAbs2 = ocmdAbs2.ExecuteReader()
            oreaAbs3 = ocmdAbs3.ExecuteReader()
            oreaAbs4 = ocmdAbs4.ExecuteReader()
            oreaAbs5 = ocmdAbs5.ExecuteReader()
            oreaAbs6 = ocmdAbs6.ExecuteReader()

            ' As in the other comment groups, a missing first-table row blanks the buffer and a
            ' partial set of rows leaves it unchanged.
            If oreaAbs.Read Then
                If oreaAbs2.Read AndAlso oreaAbs3.Read AndAlso oreaAbs4.Read AndAlso oreaAbs5.Read AndAlso oreaAbs6.Read Then
                    ' The reconcile-comment fields are resolved through the same table codes as
                    ' every other group.
                    For lCount = 0 To objRCommbuffer.Rows.Count - 1
                        sFieldName = objRCommbuffer.Rows.Item(lCount).Item("FieldName")
                        iTable = objRCommbuffer.Rows.Item(lCount).Item("FieldAbstractTable")
                        Select Case iTable
                            Case 1
                                sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                            Case 2
                                sFieldData = IIf(IsDBNull(oreaAbs2(sFieldName)), String.Empty, oreaAbs2(sFieldName))
                            Case 4
                                sFieldData = IIf(IsDBNull(oreaAbs3(sFieldName)), String.Empty, oreaAbs3(sFieldName))
                            Case 8
                                sFieldData = IIf(IsDBNull(oreaAbs4(sFieldName)), String.Empty, oreaAbs4(sFieldName))
                            Case 16
                                sFieldData = IIf(IsDBNull(oreaAbs5(sFieldName)), String.Empty, oreaAbs5(sFieldName))
                            Case 32
                                sFieldData = IIf(IsDBNull(oreaAbs6(sFieldName)), String.Empty, oreaAbs6(sFieldName))
                            Case 31
                                sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                        End Select
                        ' The value is written into objRCommbuffer.
                        objRCommbuffer.Rows.Item(lCount).Item("FieldValue") = sFieldData
                    Next
                End If
            Else
                ' This runs only when Reconcile_Comments has no row for this AbsRefID.
                For lCount = 0 To objRCommbuffer.Rows.Count - 1
                    objRCommbuffer.Rows.Item(lCount).Item("FieldValue") = String.Empty
                Next
            End If

            ' The Reconcile_Comments readers are closed ahead of the Types queries.
            oreaAbs.Close()
            oreaAbs2.Close()
            oreaAbs3.Close()
            oreaAbs4.Close()
            oreaAbs5.Close()
            oreaAbs6.Close()

            ' The Types tables fill objTypbuffer, with the same six-table layout as the other
            ' groups.
            ocmdAbs.CommandText = "SELECT * FROM Types  WHERE AbsRefID = " & lAbsRefID
            ocmdAbs2.CommandText = "SELECT * FROM Types_2 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs3.CommandText = "SELECT * FROM Types_3 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs4.CommandText = "SELECT * FROM Types_4 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs5.CommandText = "SELECT * FROM Types_5 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs6.CommandText = "SELECT * FROM Types_6 WHERE AbsRefID = " & lAbsRefID

            ' Six new readers for the Types group replace the closed ones.
            oreaAbs = ocmdAbs.ExecuteReader()
            oreaAbs2 = ocmdAbs2.ExecuteReader()
            oreaAbs3 = ocmdAbs3.ExecuteReader()
            oreaAbs4 = ocmdAbs4.ExecuteReader()
            oreaAbs5 = ocmdAbs5.ExecuteReader()
            oreaAbs6 = ocmdAbs6.ExecuteReader()

            ' A missing Types row blanks every field; a first-table row without matching rows in
            ' the other five leaves the buffer untouched.
            If oreaAbs.Read Then
                If oreaAbs2.Read AndAlso oreaAbs3.Read AndAlso oreaAbs4.Read AndAlso oreaAbs5.Read AndAlso oreaAbs6.Read Then
                    ' Iterates the type field list; an empty objTypbuffer skips straight to
                    ' closing the readers.
                    For lCount = 0 To objTypbuffer.Rows.Count - 1
                        sFieldName = objTypbuffer.Rows.Item(lCount).Item("FieldName")
                        iTable = objTypbuffer.Rows.Item(lCount).Item("FieldAbstractTable")
                        ' Reset for every row here, so a row whose FieldAbstractTable matches no
                        ' Case gets String.Empty instead of the previous row's value.
                        sFieldData = String.Empty
                        Select Case iTable
                            Case 1
                                sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                            Case 2
                                sFieldData = IIf(IsDBNull(oreaAbs2(sFieldName)), String.Empty, oreaAbs2(sFieldName))
                            Case 4
                                sFieldData = IIf(IsDBNull(oreaAbs3(sFieldName)), String.Empty, oreaAbs3(sFieldName))
                            Case 8
                                sFieldData = IIf(IsDBNull(oreaAbs4(sFieldName)), String.Empty, oreaAbs4(sFieldName))
                            Case 16
                                sFieldData = IIf(IsDBNull(oreaAbs5(sFieldName)), String.Empty, oreaAbs5(sFieldName))
                            Case 32
                                sFieldData = IIf(IsDBNull(oreaAbs6(sFieldName)), String.Empty, oreaAbs6(sFieldName))
                            Case 31
                                sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                        End Select
                        ' Stores either the column text or the empty string set just above.
                        objTypbuffer.Rows.Item(lCount).Item("FieldValue") = sFieldData
                    Next
                End If
            Else
                ' The Else branch clears all type values when the Types table has no record for
                ' this ID.
                For lCount = 0 To objTypbuffer.Rows.Count - 1
                    objTypbuffer.Rows.Item(lCount).Item("FieldValue") = String.Empty
                Next
            End If

            ' The Types readers are closed before the last group reuses the commands.
            oreaAbs.Close()
            oreaAbs2.Close()
            oreaAbs3.Close()
            oreaAbs4.Close()
            oreaAbs5.Close()
            oreaAbs6.Close()

            ' AuditErrors fills objErrbuffer and is the final group. Its readers stay open after
            ' the loop and are closed only by the Finally block.
            ocmdAbs.CommandText = "SELECT * FROM AuditErrors  WHERE AbsRefID = " & lAbsRefID
            ocmdAbs2.CommandText = "SELECT * FROM AuditErrors_2 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs3.CommandText = "SELECT * FROM AuditErrors_3 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs4.CommandText = "SELECT * FROM AuditErrors_4 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs5.CommandText = "SELECT * FROM AuditErrors_5 WHERE AbsRefID = " & lAbsRefID
            ocmdAbs6.CommandText = "SELECT * FROM AuditErrors_6 WHERE AbsRefID = " & lAbsRefID

            ' These readers stay assigned to the variables until the Finally block runs.
            oreaAbs = ocmdAbs.ExecuteReader()
            oreaAbs2 = ocmdAbs2.ExecuteReader()
            oreaAbs3 = ocmdAbs3.ExecuteReader()
            oreaAbs4 = ocmdAbs4.ExecuteReader()
            oreaAbs5 = ocmdAbs5.ExecuteReader()
            oreaAbs6 = ocmdAbs6.ExecuteReader()

            ' Same rule as the other groups: no first-table row blanks the buffer; a partial set
            ' of rows leaves it unchanged.
            If oreaAbs.Read Then
                If oreaAbs2.Read AndAlso oreaAbs3.Read AndAlso oreaAbs4.Read AndAlso oreaAbs5.Read AndAlso oreaAbs6.Read Then
                    ' The error fields are read with the same dispatch, resetting sFieldData per
                    ' row as in the Types loop.
                    For lCount = 0 To objErrbuffer.Rows.Count - 1
                        sFieldName = objErrbuffer.Rows.Item(lCount).Item("FieldName")
                        iTable = objErrbuffer.Rows.Item(lCount).Item("FieldAbstractTable")
                        ' This gives unmatched table codes an empty value, as in the Types group.
                        sFieldData = String.Empty
                        Select Case iTable
                            Case 1
                                sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                            Case 2
                                sFieldData = IIf(IsDBNull(oreaAbs2(sFieldName)), String.Empty, oreaAbs2(sFieldName))
                            Case 4
                                sFieldData = IIf(IsDBNull(oreaAbs3(sFieldName)), String.Empty, oreaAbs3(sFieldName))
                            Case 8
                                sFieldData = IIf(IsDBNull(oreaAbs4(sFieldName)), String.Empty, oreaAbs4(sFieldName))
                            Case 16
                                sFieldData = IIf(IsDBNull(oreaAbs5(sFieldName)), String.Empty, oreaAbs5(sFieldName))
                            Case 32
                                sFieldData = IIf(IsDBNull(oreaAbs6(sFieldName)), String.Empty, oreaAbs6(sFieldName))
                            Case 31
                                sFieldData = IIf(IsDBNull(oreaAbs(sFieldName)), String.Empty, oreaAbs(sFieldName))
                        End Select
                        ' The error field value is stored in objErrbuffer.
                        objErrbuffer.Rows.Item(lCount).Item("FieldValue") = sFieldData
                    Next
                End If
            Else
                ' This runs only when AuditErrors has no row for the ID.
                For lCount = 0 To objErrbuffer.Rows.Count - 1
                    objErrbuffer.Rows.Item(lCount).Item("FieldValue") = String.Empty
                Next
            End If

            ' Reached after all eight groups, whether or not any rows were found. There is no path
            ' that returns False, so the Boolean only separates a completed load from an
            ' exception.
            Return True

        Catch ex As Exception
            ' The fixed source text names this method in the log, and True is passed through to
            ' Log.Write together with the exception message.
            Log.Write("AbstractPlus.DAL\DataManager.LoadAuditAbstract", ex.Message, True)
            ' Rethrowing after logging means callers still see every failure; the Finally block
            ' runs before the exception leaves the method.
            Throw ex
        Finally
            ' This closes whatever readers the variables hold at this point: the AuditErrors
            ' readers on success, or the current group's readers after a failure. Closing a reader
            ' that is already closed has no further effect.
            oreaAbs.Close()
            oreaAbs2.Close()
            oreaAbs3.Close()
            oreaAbs4.Close()
            oreaAbs5.Close()
            oreaAbs6.Close()

            ' Only the commands are disposed. The connection _conAbsPlus is left open and remains
            ' the class's to manage.
            ocmdAbs.Dispose()
            ocmdAbs2.Dispose()
            ocmdAbs3.Dispose()
            ocmdAbs4.Dispose()
            ocmdAbs5.Dispose()
            ocmdAbs6.Dispose()

        End Try
    End Function


#End Region
End Class
