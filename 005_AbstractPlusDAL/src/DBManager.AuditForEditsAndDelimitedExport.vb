' Both methods load one record, keyed by AbsRefID, that is split across five parallel tables:
' Audit to Audit_5, or Abstracts to Abstracts_5. They query the five tables over the shared
' _conAbsPlus connection and hold all five readers open at once. A field-definition table supplies
' each field name and a code (1, 2, 4, 8, 16 or ShortTableValues.AllFieldsNonHist) that picks the
' reader holding that field. Each value turns DBNull into an empty string, and three date fields
' go through ConvertDateFormatToNAACCRFormat. The value is written into a caller-supplied
' DataTable or DataRow, and the Finally block closes the readers and disposes the commands.
Imports AbstractPlus.Entities
Imports System.Data.OleDb
Imports AbstractPlus.InterOp
Imports AbstractPlus.Utility
Imports AbstractPlus.Entities.ODSClasses
Imports XMLExchangePlus
Imports AbstractPlus.Logger
Imports AbstractPlus.Entities.Enums

Partial Public Class DBManager
#Region "Audit for Edits"

    ''' <summary>
    ''' Fills the FieldValue column of each row in objAbstract with the audited value of the field
    ''' named in that row's FieldName column. _conAbsPlus must already be open, because
    ''' ExecuteReader needs an open connection.
    ''' </summary>
    Public Sub GetAuditForEdits(lAbsRefID As Long, ByRef objAbstract As DataTable)

        Dim lCounter As Integer
        Dim strValue As String = String.Empty
        Dim strFieldName As String
        Dim intFieldTable As Integer
        ' lAbsRefID is a Long, so formatting it into the SQL text yields only digits.
        Dim objCMDAudit As New OleDbCommand(String.Format("SELECT * FROM Audit WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim objCMDAudit2 As New OleDbCommand(String.Format("SELECT * FROM Audit_2 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim objCMDAudit3 As New OleDbCommand(String.Format("SELECT * FROM Audit_3 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim objCMDAudit4 As New OleDbCommand(String.Format("SELECT * FROM Audit_4 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim objCMDAudit5 As New OleDbCommand(String.Format("SELECT * FROM Audit_5 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)

        Dim objReaderAudit As OleDbDataReader = Nothing
        Dim objReaderAudit2 As OleDbDataReader = Nothing
        Dim objReaderAudit3 As OleDbDataReader = Nothing
        Dim objReaderAudit4 As OleDbDataReader = Nothing
        Dim objReaderAudit5 As OleDbDataReader = Nothing

        Try
            ' All five readers stay open together on one connection, and none is closed until
            ' Finally.
            objReaderAudit = objCMDAudit.ExecuteReader
            objReaderAudit2 = objCMDAudit2.ExecuteReader
            objReaderAudit3 = objCMDAudit3.ExecuteReader
            objReaderAudit4 = objCMDAudit4.ExecuteReader
            objReaderAudit5 = objCMDAudit5.ExecuteReader
            ' AndAlso stops at the first reader with no row, so the later readers are never
            ' advanced. If any table lacks the record, no FieldValue is written and the rows keep
            ' whatever they held before. Only the first row of each reader is used.
            If objReaderAudit.Read AndAlso objReaderAudit2.Read AndAlso objReaderAudit3.Read AndAlso _
                objReaderAudit4.Read AndAlso objReaderAudit5.Read Then

                For lCounter = 0 To objAbstract.Rows.Count - 1
                    ' Item(strFieldName) throws if the selected reader has no column of that name,
                    ' and the Catch rethrows it.
                    strFieldName = objAbstract.Rows(lCounter)("FieldName")
                    intFieldTable = objAbstract.Rows(lCounter)("FieldAbstractTable")

                    ' The code selects the table by power of two: for example, 8 reads from
                    ' Audit_4. A code matching no case leaves strValue as it was for the previous
                    ' row, or empty on the first row.
                    Select Case intFieldTable
                        Case 1
                            ' IIf evaluates both branches, and its Object result is converted to
                            ' String on assignment.
                            strValue = IIf(IsDBNull(objReaderAudit.Item(strFieldName)), String.Empty, objReaderAudit.Item(strFieldName))
                        Case 2
                            strValue = IIf(IsDBNull(objReaderAudit2.Item(strFieldName)), String.Empty, objReaderAudit2.Item(strFieldName))
                        Case 4
                            strValue = IIf(IsDBNull(objReaderAudit3.Item(strFieldName)), String.Empty, objReaderAudit3.Item(strFieldName))
                        Case 8
                            strValue = IIf(IsDBNull(objReaderAudit4.Item(strFieldName)), String.Empty, objReaderAudit4.Item(strFieldName))
                        Case 16
                            strValue = IIf(IsDBNull(objReaderAudit5.Item(strFieldName)), String.Empty, objReaderAudit5.Item(strFieldName))
                        ' All five reads run in turn, and each overwrites strValue, so the Audit_5
                        ' value is what remains. Every one of the five tables must have the column
                        ' or Item throws.
                        Case ShortTableValues.AllFieldsNonHist
                            strValue = IIf(IsDBNull(objReaderAudit.Item(strFieldName)), String.Empty, objReaderAudit.Item(strFieldName))
                            strValue = IIf(IsDBNull(objReaderAudit2.Item(strFieldName)), String.Empty, objReaderAudit2.Item(strFieldName))
                            strValue = IIf(IsDBNull(objReaderAudit3.Item(strFieldName)), String.Empty, objReaderAudit3.Item(strFieldName))
                            strValue = IIf(IsDBNull(objReaderAudit4.Item(strFieldName)), String.Empty, objReaderAudit4.Item(strFieldName))
                            strValue = IIf(IsDBNull(objReaderAudit5.Item(strFieldName)), String.Empty, objReaderAudit5.Item(strFieldName))

                    End Select
#Region "Date Escape"
                    ' The match ignores case, and an empty value skips the conversion, so a
                    ' missing date stays empty rather than being passed to
                    ' ConvertDateFormatToNAACCRFormat.
                    Select Case strFieldName.ToUpper
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If strValue <> String.Empty Then
                                strValue = ConvertDateFormatToNAACCRFormat(strValue)
                            End If
                    End Select
#End Region

                    ' The value is written back into the same row that named the field.
                    objAbstract.Rows(lCounter).Item("FieldValue") = strValue
                Next

            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' Each reader is checked for Nothing because an ExecuteReader call may have thrown
            ' before the later readers were assigned.
            If objReaderAudit IsNot Nothing Then objReaderAudit.Close()
            If objReaderAudit2 IsNot Nothing Then objReaderAudit2.Close()
            If objReaderAudit3 IsNot Nothing Then objReaderAudit3.Close()
            If objReaderAudit4 IsNot Nothing Then objReaderAudit4.Close()
            If objReaderAudit5 IsNot Nothing Then objReaderAudit5.Close()

            ' The commands are created before Try, so they always exist here and are disposed
            ' unconditionally.
            objCMDAudit.Dispose()
            objCMDAudit2.Dispose()
            objCMDAudit3.Dispose()
            objCMDAudit4.Dispose()
            objCMDAudit5.Dispose()

        End Try


    End Sub


#End Region

#Region "Get Abstract for Delimited Export"

    ''' <summary>
    ''' Copies one abstract record from Abstracts to Abstracts_5 into objAbstract, one column per
    ''' field listed in objEDT. objAbstract must have a column for every FieldName in objEDT and an
    ''' AbsRefID column.
    ''' </summary>
    Public Sub GetAbstractForDelimitedExport(lAbsRefID As Long, ByRef objAbstract As DataRow, objEDT As DataTable)


        Dim lCounter As Integer
        Dim strValue As String = String.Empty
        Dim strFieldName As String
        Dim intFieldTable As Integer
        ' The SQL text is built by concatenation here, with the same digits-only result as the
        ' String.Format queries above.
        Dim objCMDAbsPlus As New OleDbCommand("SELECT * FROM Abstracts WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim objCMDAbsPlus2 As New OleDbCommand("SELECT * FROM Abstracts_2 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim objCMDAbsPlus3 As New OleDbCommand("SELECT * FROM Abstracts_3 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim objCMDAbsPlus4 As New OleDbCommand("SELECT * FROM Abstracts_4 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim objCMDAbsPlus5 As New OleDbCommand("SELECT * FROM Abstracts_5 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)

        Dim objReaderAbsPlus As OleDbDataReader = Nothing
        Dim objReaderAbsPlus2 As OleDbDataReader = Nothing
        Dim objReaderAbsPlus3 As OleDbDataReader = Nothing
        Dim objReaderAbsPlus4 As OleDbDataReader = Nothing
        Dim objReaderAbsPlus5 As OleDbDataReader = Nothing

        Try
            objReaderAbsPlus = objCMDAbsPlus.ExecuteReader
            objReaderAbsPlus2 = objCMDAbsPlus2.ExecuteReader
            objReaderAbsPlus3 = objCMDAbsPlus3.ExecuteReader
            objReaderAbsPlus4 = objCMDAbsPlus4.ExecuteReader
            objReaderAbsPlus5 = objCMDAbsPlus5.ExecuteReader
            ' If any of the five tables has no row for lAbsRefID, objAbstract is left untouched,
            ' including its AbsRefID column.
            If objReaderAbsPlus.Read AndAlso objReaderAbsPlus2.Read AndAlso objReaderAbsPlus3.Read AndAlso _
                objReaderAbsPlus4.Read AndAlso objReaderAbsPlus5.Read Then

                ' objEDT drives the loop, and its FieldAbstractTable code picks the reader exactly
                ' as in GetAuditForEdits.
                For lCounter = 0 To objEDT.Rows.Count - 1
                    strFieldName = objEDT.Rows(lCounter)("FieldName")
                    intFieldTable = objEDT.Rows(lCounter)("FieldAbstractTable")

                    Select Case intFieldTable
                        Case 1
                            strValue = IIf(IsDBNull(objReaderAbsPlus.Item(strFieldName)), String.Empty, objReaderAbsPlus.Item(strFieldName))
                        Case 2
                            strValue = IIf(IsDBNull(objReaderAbsPlus2.Item(strFieldName)), String.Empty, objReaderAbsPlus2.Item(strFieldName))
                        Case 4
                            strValue = IIf(IsDBNull(objReaderAbsPlus3.Item(strFieldName)), String.Empty, objReaderAbsPlus3.Item(strFieldName))
                        Case 8
                            strValue = IIf(IsDBNull(objReaderAbsPlus4.Item(strFieldName)), String.Empty, objReaderAbsPlus4.Item(strFieldName))
                        Case 16
                            strValue = IIf(IsDBNull(objReaderAbsPlus5.Item(strFieldName)), String.Empty, objReaderAbsPlus5.Item(strFieldName))
                        ' As in the audit method, the last read wins, so the Abstracts_5 value is
                        ' the one stored.
                        Case ShortTableValues.AllFieldsNonHist
                            strValue = IIf(IsDBNull(objReaderAbsPlus.Item(strFieldName)), String.Empty, objReaderAbsPlus.Item(strFieldName))
                            strValue = IIf(IsDBNull(objReaderAbsPlus2.Item(strFieldName)), String.Empty, objReaderAbsPlus2.Item(strFieldName))
                            strValue = IIf(IsDBNull(objReaderAbsPlus3.Item(strFieldName)), String.Empty, objReaderAbsPlus3.Item(strFieldName))
                            strValue = IIf(IsDBNull(objReaderAbsPlus4.Item(strFieldName)), String.Empty, objReaderAbsPlus4.Item(strFieldName))
                            strValue = IIf(IsDBNull(objReaderAbsPlus5.Item(strFieldName)), String.Empty, objReaderAbsPlus5.Item(strFieldName))

                    End Select
#Region "Date Escape"
                    ' The same three date fields are converted here, so both methods return dates
                    ' in one format.
                    Select Case strFieldName.ToUpper
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If strValue <> String.Empty Then
                                strValue = ConvertDateFormatToNAACCRFormat(strValue)
                            End If
                    End Select
#End Region

                    ' The target column is looked up by the same FieldName used to read the source
                    ' column, so the names in objEDT must match in both places.
                    objAbstract.Item(strFieldName) = strValue
                Next

                ' This is set after the loop, so it replaces any value an AbsRefID entry in objEDT
                ' may have written.
                objAbstract.Item("AbsRefID") = lAbsRefID
            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' Readers are closed before their commands are disposed, in the same order as in
            ' GetAuditForEdits.
            If objReaderAbsPlus IsNot Nothing Then objReaderAbsPlus.Close()
            If objReaderAbsPlus2 IsNot Nothing Then objReaderAbsPlus2.Close()
            If objReaderAbsPlus3 IsNot Nothing Then objReaderAbsPlus3.Close()
            If objReaderAbsPlus4 IsNot Nothing Then objReaderAbsPlus4.Close()
            If objReaderAbsPlus5 IsNot Nothing Then objReaderAbsPlus5.Close()

            ' Disposing the commands leaves _conAbsPlus open for the caller.
            objCMDAbsPlus.Dispose()
            objCMDAbsPlus2.Dispose()
            objCMDAbsPlus3.Dispose()
            objCMDAbsPlus4.Dispose()
            objCMDAbsPlus5.Dispose()



        End Try

    End Sub

#End Region


End Class
