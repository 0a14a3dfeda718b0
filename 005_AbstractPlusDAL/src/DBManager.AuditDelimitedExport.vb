' Gathers one record's data for a delimited export by building eight SQL queries, each joining a
' base table to its four companion tables (suffixes _2 to _5) on AbsRefID and filtering to the
' requested ID. All eight queries run on the shared connection _conAbsPlus, and all their readers
' are open together before any is read. The first row of each result is copied, field by field,
' into a DataRow supplied by the caller. The field names come from the "FieldName" column of
' objEDT for the Abstracts and Audit sets and of objEDTC for the six comment-style sets. Values
' are stored as strings, with DBNull becoming empty, and three date fields in the first two sets
' are reformatted by ConvertDateFormatToNAACCRFormat.
Option Explicit On
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports AbstractPlus.Utility
Imports AbstractPlus.Entities
Imports AbstractPlus.Logger
Partial Public Class DBManager

    ''' <summary>
    ''' _conAbsPlus must already be open, because ExecuteReader is called on it directly and the
    ''' connection is neither opened nor closed here. sFields and sAuditFields are pasted straight
    ''' after SELECT and before the AbsRefID1 alias, so each must be empty or end with a comma; for
    ''' example, "Site, Grade, " produces "SELECT Site, Grade, Abstracts.AbsRefID as AbsRefID1".
    ''' Each target DataRow must already hold a column for every listed field name, and it is filled
    ''' in place.
    ''' </summary>
    Public Sub GetAuditForDelimitedExport(ByVal lAbsRefID As Long, ByVal sFields As String, ByVal sAuditFields As String, _
            ByVal objEDT As System.Data.DataTable, ByVal objEDTC As DataTable, _
            ByRef objAbstract As DataRow, ByRef objAudit As DataRow, ByRef objAuditComment As DataRow, _
            ByRef objReconcileComment As DataRow, ByRef objClassification As DataRow, _
            ByRef objDiscrepancy As DataRow, ByRef objType As DataRow, ByRef objAuditError As DataRow)

        Dim i As Integer
        Dim sValue As String
        Dim sFieldName As String
        Dim OleDbCommand1Abs As OleDbCommand
        Dim OleDbCommand1Audit As OleDbCommand
        Dim OleDbCommand1AuditComment As OleDbCommand
        Dim OleDbCommand1Classification As OleDbCommand
        Dim OleDbCommand1Discrepancy As OleDbCommand
        Dim OleDbCommand1ReconcileComment As OleDbCommand
        Dim OleDbCommand1Type As OleDbCommand
        Dim OleDbCommand1AuditError As OleDbCommand
        Dim OleDbDataReader1Abs As OleDbDataReader
        Dim OleDbDataReader1Audit As OleDbDataReader
        Dim OleDbDataReader1AuditComment As OleDbDataReader
        Dim OleDbDataReader1Classification As OleDbDataReader
        Dim OleDbDataReader1Discrepancy As OleDbDataReader
        Dim OleDbDataReader1ReconcileComment As OleDbDataReader
        Dim OleDbDataReader1Type As OleDbDataReader
        Dim OleDbDataReader1AuditError As OleDbDataReader

        ' The WHERE clause acts as an inner join, so a row comes back only if the ID exists in all
        ' five Abstracts tables. Otherwise Read returns False and objAbstract is left unchanged.
        ' The key is aliased to AbsRefID1 because every joined table has an AbsRefID column, and
        ' the alias gives one unambiguous name to read it from.
        OleDbCommand1Abs = New OleDbCommand( _
            "SELECT " & sFields & _
            " Abstracts.AbsRefID as AbsRefID1" & _
            " FROM Abstracts, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5" & _
            " WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID" & _
            " AND Abstracts.AbsRefID = " & lAbsRefID, _
            _conAbsPlus)

        ' This query reuses sFields from the Abstracts query. Every column that list names must
        ' therefore also resolve in the Audit tables, so a name qualified by an Abstracts table
        ' would fail here.
        OleDbCommand1Audit = New OleDbCommand( _
            "SELECT " & sFields & _
            " Audit.AbsRefID as AbsRefID1" & _
            " FROM Audit, Audit_2, Audit_3, Audit_4, Audit_5" & _
            " WHERE Audit.AbsRefID = Audit_2.AbsRefID AND Audit.AbsRefID = Audit_3.AbsRefID AND Audit.AbsRefID = Audit_4.AbsRefID AND Audit.AbsRefID = Audit_5.AbsRefID" & _
            " AND Audit.AbsRefID = " & lAbsRefID, _
            _conAbsPlus)

        ' sAuditFields serves this query and the five after it, so each column it names must exist
        ' in all six comment-style table sets.
        OleDbCommand1AuditComment = New OleDbCommand( _
            "SELECT " & sAuditFields & _
            " AuditorComments.AbsRefID as AbsRefID1" & _
            " FROM AuditorComments, AuditorComments_2, AuditorComments_3, AuditorComments_4, AuditorComments_5" & _
            " WHERE AuditorComments.AbsRefID = AuditorComments_2.AbsRefID AND AuditorComments.AbsRefID = AuditorComments_3.AbsRefID AND AuditorComments.AbsRefID = AuditorComments_4.AbsRefID AND AuditorComments.AbsRefID = AuditorComments_5.AbsRefID" & _
            " AND AuditorComments.AbsRefID = " & lAbsRefID, _
            _conAbsPlus)

        OleDbCommand1Classification = New OleDbCommand( _
            "SELECT " & sAuditFields & _
            " Classifications.AbsRefID as AbsRefID1" & _
            " FROM Classifications, Classifications_2, Classifications_3, Classifications_4, Classifications_5" & _
            " WHERE Classifications.AbsRefID = Classifications_2.AbsRefID AND Classifications.AbsRefID = Classifications_3.AbsRefID AND Classifications.AbsRefID = Classifications_4.AbsRefID AND Classifications.AbsRefID = Classifications_5.AbsRefID" & _
            " AND Classifications.AbsRefID = " & lAbsRefID, _
            _conAbsPlus)

        OleDbCommand1Discrepancy = New OleDbCommand( _
            "SELECT " & sAuditFields & _
            " Discrepancys.AbsRefID as AbsRefID1" & _
            " FROM Discrepancys, Discrepancys_2, Discrepancys_3, Discrepancys_4, Discrepancys_5" & _
            " WHERE Discrepancys.AbsRefID = Discrepancys_2.AbsRefID AND Discrepancys.AbsRefID = Discrepancys_3.AbsRefID AND Discrepancys.AbsRefID = Discrepancys_4.AbsRefID AND Discrepancys.AbsRefID = Discrepancys_5.AbsRefID AND " & _
            " Discrepancys.AbsRefID = " & lAbsRefID, _
            _conAbsPlus)

        OleDbCommand1ReconcileComment = New OleDbCommand( _
            "SELECT " & sAuditFields & _
            " Reconcile_Comments.AbsRefID as AbsRefID1" & _
            " FROM Reconcile_Comments, Reconcile_Comments_2, Reconcile_Comments_3, Reconcile_Comments_4, Reconcile_Comments_5" & _
            " WHERE Reconcile_Comments.AbsRefID = " & _
            " Reconcile_Comments_2.AbsRefID AND Reconcile_Comments.AbsRefID = Reconcile_Comments_3.AbsRefID AND Reconcile_Comments.AbsRefID = Reconcile_Comments_4.AbsRefID AND Reconcile_Comments.AbsRefID = Reconcile_Comments_5.AbsRefID AND" & _
            " Reconcile_Comments.AbsRefID = " & lAbsRefID, _
            _conAbsPlus)

        OleDbCommand1Type = New OleDbCommand( _
            "SELECT " & sAuditFields & _
            " Types.AbsRefID as AbsRefID1" & _
            " FROM Types, Types_2, Types_3, Types_4, Types_5" & _
            " WHERE Types.AbsRefID = Types_2.AbsRefID AND Types.AbsRefID = Types_3.AbsRefID AND Types.AbsRefID = Types_4.AbsRefID AND Types.AbsRefID = Types_5.AbsRefID" & _
            " AND Types.AbsRefID = " & lAbsRefID, _
            _conAbsPlus)

        OleDbCommand1AuditError = New OleDbCommand( _
            "SELECT " & sAuditFields & _
            " AuditErrors.AbsRefID as AbsRefID1" & _
            " FROM AuditErrors, AuditErrors_2, AuditErrors_3, AuditErrors_4, AuditErrors_5" & _
            " WHERE AuditErrors.AbsRefID = AuditErrors_2.AbsRefID AND AuditErrors.AbsRefID = AuditErrors_3.AbsRefID AND AuditErrors.AbsRefID = AuditErrors_4.AbsRefID AND AuditErrors.AbsRefID = AuditErrors_5.AbsRefID" & _
            " AND AuditErrors.AbsRefID = " & lAbsRefID, _
            _conAbsPlus)

        ' Every command is executed before any reader is consumed. If one ExecuteReader throws,
        ' the readers already assigned are closed in Finally, and the later ones are still Nothing
        ' and are skipped.
        Try
            OleDbDataReader1Abs = OleDbCommand1Abs.ExecuteReader()
            OleDbDataReader1Audit = OleDbCommand1Audit.ExecuteReader()
            OleDbDataReader1AuditComment = OleDbCommand1AuditComment.ExecuteReader()
            OleDbDataReader1Classification = OleDbCommand1Classification.ExecuteReader()
            OleDbDataReader1Discrepancy = OleDbCommand1Discrepancy.ExecuteReader()
            OleDbDataReader1ReconcileComment = OleDbCommand1ReconcileComment.ExecuteReader()
            OleDbDataReader1Type = OleDbCommand1Type.ExecuteReader()
            OleDbDataReader1AuditError = OleDbCommand1AuditError.ExecuteReader()

            With OleDbDataReader1Abs
                ' Only the first returned row is copied, and any further rows are ignored. If
                ' nothing is returned, the loop never runs and the caller's row keeps whatever it
                ' held before.
                If .Read() Then
                    For i = 0 To objEDT.Rows.Count - 1
                        sFieldName = CStr(objEDT.Rows(i)("FieldName"))
                        ' The key field is read through the alias rather than by name, so a
                        ' FieldName of exactly "AbsRefID" works even though the bare name would
                        ' match several joined columns. The comparison is case-sensitive, unlike
                        ' the date check below.
                        If sFieldName = "AbsRefID" Then
                            ' IIf evaluates both branches, but reading the item twice is harmless
                            ' here. A DBNull key yields an empty string, and a key of 42 yields
                            ' "42".
                            sValue = CStr( _
                                IIf(IsDBNull(OleDbDataReader1Abs.Item("AbsRefID1")), _
                                    String.Empty, OleDbDataReader1Abs.Item("AbsRefID1")))
                        Else

                            ' Any other field is looked up by name in the reader. If a FieldName
                            ' in objEDT is missing from sFields, the lookup raises an exception,
                            ' which leaves the method after objAbstract may already have been
                            ' partly filled.
                            sValue = CStr( _
                                IIf(IsDBNull(OleDbDataReader1Abs.Item(sFieldName)), _
                                    String.Empty, OleDbDataReader1Abs.Item(sFieldName)))
                        End If

                        ' ToUpper makes this match case-insensitive, so "DateCreated" and
                        ' "DATECREATED" are both converted. Empty values skip conversion, so the
                        ' converter never receives an empty string and a null date stays empty in
                        ' the export.
                        Select Case sFieldName.ToUpper
                            Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                                If sValue <> String.Empty Then
                                    sValue = ConvertDateFormatToNAACCRFormat(sValue)
                                End If
                        End Select


                        ' Assigning through the column name requires objAbstract to contain that
                        ' column. Every value is stored as a string, whatever the source type.
                        objAbstract(sFieldName) = sValue
                    Next i
                End If
            End With
            ' The Audit set is processed with the same field list, objEDT, and the same date
            ' handling as Abstracts. The two target rows therefore receive the same set of column
            ' names.
            With OleDbDataReader1Audit
                If .Read() Then
                    For i = 0 To objEDT.Rows.Count - 1
                        sFieldName = CStr(objEDT.Rows(i)("FieldName"))
                        If sFieldName = "AbsRefID" Then
                            sValue = CStr( _
                                IIf(IsDBNull(OleDbDataReader1Audit.Item("AbsRefID1")), _
                                    String.Empty, OleDbDataReader1Audit.Item("AbsRefID1")))
                        Else
                            sValue = CStr( _
                                IIf(IsDBNull(OleDbDataReader1Audit.Item(sFieldName)), _
                                    String.Empty, OleDbDataReader1Audit.Item(sFieldName)))
                        End If


                        Select Case sFieldName.ToUpper
                            Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                                If sValue <> String.Empty Then
                                    sValue = ConvertDateFormatToNAACCRFormat(sValue)
                                End If
                        End Select

                        objAudit(sFieldName) = sValue
                    Next i
                End If
            End With
            ' The six comment-style sets are driven by objEDTC and have no date conversion, so any
            ' date column here is stored as CStr produces it from the reader value.
            With OleDbDataReader1AuditComment
                If .Read() Then
                    For i = 0 To objEDTC.Rows.Count - 1
                        sFieldName = CStr(objEDTC.Rows(i)("FieldName"))
                        If sFieldName = "AbsRefID" Then
                            sValue = CStr( _
                                IIf(IsDBNull(OleDbDataReader1AuditComment.Item("AbsRefID1")), _
                                    String.Empty, OleDbDataReader1AuditComment.Item("AbsRefID1")))
                        Else
                            sValue = CStr( _
                            IIf(IsDBNull(OleDbDataReader1AuditComment.Item(sFieldName)), _
                                String.Empty, OleDbDataReader1AuditComment.Item(sFieldName)))
                        End If
                        ' As with the other sets, objAuditComment must contain a column named for
                        ' each objEDTC field.
                        objAuditComment(sFieldName) = sValue
                    Next i
                End If
            End With
            ' The Classifications set follows the same pattern as the auditor comments, including
            ' the aliased key and the DBNull-to-empty rule.
            With OleDbDataReader1Classification
                If .Read() Then
                    For i = 0 To objEDTC.Rows.Count - 1
                        sFieldName = CStr(objEDTC.Rows(i)("FieldName"))
                        If sFieldName = "AbsRefID" Then
                            sValue = CStr( _
                                IIf(IsDBNull(OleDbDataReader1Classification.Item("AbsRefID1")), _
                                    String.Empty, OleDbDataReader1Classification.Item("AbsRefID1")))
                        Else
                            sValue = CStr( _
                            IIf(IsDBNull(OleDbDataReader1Classification.Item(sFieldName)), _
                                String.Empty, OleDbDataReader1Classification.Item(sFieldName)))
                        End If
                        objClassification(sFieldName) = sValue
                    Next i
                End If
            End With
            ' The Discrepancys set is copied only when its five-table join finds the ID.
            With OleDbDataReader1Discrepancy
                If .Read() Then
                    For i = 0 To objEDTC.Rows.Count - 1
                        sFieldName = CStr(objEDTC.Rows(i)("FieldName"))
                        If sFieldName = "AbsRefID" Then
                            sValue = CStr( _
                                IIf(IsDBNull(OleDbDataReader1Discrepancy.Item("AbsRefID1")), _
                                    String.Empty, OleDbDataReader1Discrepancy.Item("AbsRefID1")))
                        Else
                            sValue = CStr( _
                            IIf(IsDBNull(OleDbDataReader1Discrepancy.Item(sFieldName)), _
                                String.Empty, OleDbDataReader1Discrepancy.Item(sFieldName)))
                        End If
                        objDiscrepancy(sFieldName) = sValue
                    Next i
                End If
            End With
            ' The Reconcile_Comments set fills objReconcileComment with the same objEDTC columns.
            With OleDbDataReader1ReconcileComment
                If .Read() Then
                    For i = 0 To objEDTC.Rows.Count - 1
                        sFieldName = CStr(objEDTC.Rows(i)("FieldName"))
                        If sFieldName = "AbsRefID" Then
                            sValue = CStr( _
                                IIf(IsDBNull(OleDbDataReader1ReconcileComment.Item("AbsRefID1")), _
                                    String.Empty, OleDbDataReader1ReconcileComment.Item("AbsRefID1")))
                        Else
                            sValue = CStr( _
                            IIf(IsDBNull(OleDbDataReader1ReconcileComment.Item(sFieldName)), _
                                String.Empty, OleDbDataReader1ReconcileComment.Item(sFieldName)))
                        End If
                        objReconcileComment(sFieldName) = sValue
                    Next i
                End If
            End With
            ' The Types set fills objType with the same rules as the other comment-style sets.
            With OleDbDataReader1Type
                If .Read Then
                    For i = 0 To objEDTC.Rows.Count - 1
                        sFieldName = CStr(objEDTC.Rows(i)("FieldName"))
                        If sFieldName = "AbsRefID" Then
                            sValue = CStr( _
                            IIf(IsDBNull(OleDbDataReader1Type.Item("AbsRefID1")), _
                                String.Empty, OleDbDataReader1Type.Item("AbsRefID1")))
                        Else
                            sValue = CStr( _
                            IIf(IsDBNull(OleDbDataReader1Type.Item(sFieldName)), _
                                String.Empty, OleDbDataReader1Type.Item(sFieldName)))
                        End If
                        objType(sFieldName) = sValue
                    Next i
                End If
            End With
            ' The AuditErrors set is the last one read, and it fills objAuditError.
            With OleDbDataReader1AuditError
                If .Read() Then
                    For i = 0 To objEDTC.Rows.Count - 1
                        sFieldName = CStr(objEDTC.Rows(i)("FieldName"))
                        If sFieldName = "AbsRefID" Then
                            sValue = CStr( _
                                IIf(IsDBNull(OleDbDataReader1AuditError.Item("AbsRefID1")), _
                                    String.Empty, OleDbDataReader1AuditError.Item("AbsRefID1")))
                        Else
                            sValue = CStr( _
                            IIf(IsDBNull(OleDbDataReader1AuditError.Item(sFieldName)), _
                                String.Empty, OleDbDataReader1AuditError.Item(sFieldName)))
                        End If
                        objAuditError(sFieldName) = sValue
                    Next i
                End If
            End With

        Catch ex As Exception
            ' Any exception is rethrown to the caller, and Finally still runs first to release the
            ' readers and commands.
            Throw ex
        Finally
            ' Readers are closed before their commands are disposed. The null checks are needed
            ' because a failure partway through the ExecuteReader calls leaves the remaining
            ' reader variables unassigned.
            If OleDbDataReader1Abs IsNot Nothing Then OleDbDataReader1Abs.Close()
            If OleDbDataReader1Audit IsNot Nothing Then OleDbDataReader1Audit.Close()
            If OleDbDataReader1AuditComment IsNot Nothing Then OleDbDataReader1AuditComment.Close()
            If OleDbDataReader1Classification IsNot Nothing Then OleDbDataReader1Classification.Close()
            If OleDbDataReader1Discrepancy IsNot Nothing Then OleDbDataReader1Discrepancy.Close()
            If OleDbDataReader1ReconcileComment IsNot Nothing Then OleDbDataReader1ReconcileComment.Close()
            If OleDbDataReader1Type IsNot Nothing Then OleDbDataReader1Type.Close()
            If OleDbDataReader1AuditError IsNot Nothing Then OleDbDataReader1AuditError.Close()

            ' The commands are disposed without checks because all eight were built before the Try
            ' block and cannot be Nothing here. The shared connection stays as it was for the
            ' caller's later use.
            OleDbCommand1Abs.Dispose()
            OleDbCommand1Audit.Dispose()
            OleDbCommand1AuditComment.Dispose()
            OleDbCommand1Classification.Dispose()
            OleDbCommand1Discrepancy.Dispose()
            OleDbCommand1ReconcileComment.Dispose()
            OleDbCommand1Type.Dispose()
            OleDbCommand1AuditError.Dispose()
        End Try

    End Sub


End Class
