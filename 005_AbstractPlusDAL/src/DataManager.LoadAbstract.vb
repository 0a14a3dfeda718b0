' Copies one abstract's stored values into a layout table, and checks whether an abstract has
' audit rows. Both methods query through the shared _conAbsPlus connection. LoadAbstract opens six
' readers, one per Abstracts table, all filtered by the same AbsRefID. It then walks the layout
' rows in order, using each row's FieldName and FieldAbstractTable to choose the reader and
' column, and writes the result to FieldValue as a string. CheckForAuditRecord counts Audit rows
' with a scalar query, and both methods log failures through Log.Write and rethrow them.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports AbstractPlus.Logger


Partial Public Class DataManager

   ''' <summary>
   ''' Returns True once the layout is filled, either from the abstract's row or with empty values
   ''' when Abstracts has no row for the ID. It returns False and leaves every FieldValue untouched
   ''' when Abstracts has the row but another of the five tables does not. Rows are updated in
   ''' place, so the caller sees the results through objNAACCRLayout, which needs FieldName,
   ''' FieldAbstractTable and FieldValue columns.
   ''' </summary>
   Public Function LoadAbstract(ByVal lAbsRefID As Long, ByVal objNAACCRLayout As DataTable) As Boolean
   'Reads each abstract field from the AbsPlus database and
      'populates the FieldValue column in the layout  in each
      'table with the value that is read
      Dim strFieldName As String
      Dim intCounter As Integer
      ' Reused across rows, but every branch of the Select Case below assigns it before it is
      ' stored, so no value carries over from one row to the next.
      Dim strFieldValue As String = String.Empty
      Dim strMessage As String = String.Empty
      Dim intAbsTable As Integer
      Dim cmdAbs As OleDbCommand
      Dim cmdAbs_2 As OleDbCommand
      Dim cmdAbs_3 As OleDbCommand
      Dim cmdAbs_4 As OleDbCommand
      Dim cmdAbs_5 As OleDbCommand
      Dim cmdAbs_6 As OleDbCommand
      Dim drAbs As OleDbDataReader
      Dim drAbs_2 As OleDbDataReader
      Dim drAbs_3 As OleDbDataReader
      Dim drAbs_4 As OleDbDataReader
      Dim drAbs_5 As OleDbDataReader
      Dim drAbs_6 As OleDbDataReader

      'Create the required command objects
      cmdAbs = New OleDbCommand("SELECT * FROM Abstracts WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
      cmdAbs_2 = New OleDbCommand("SELECT * FROM Abstracts_2 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
      cmdAbs_3 = New OleDbCommand("SELECT * FROM Abstracts_3 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
      cmdAbs_4 = New OleDbCommand("SELECT * FROM Abstracts_4 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
      cmdAbs_5 = New OleDbCommand("SELECT * FROM Abstracts_5 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
      cmdAbs_6 = New OleDbCommand("SELECT * FROM Abstracts_6 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)

      'Create the required reader objects
      drAbs = cmdAbs.ExecuteReader()
      drAbs_2 = cmdAbs_2.ExecuteReader()
      drAbs_3 = cmdAbs_3.ExecuteReader()
      drAbs_4 = cmdAbs_4.ExecuteReader()
      drAbs_5 = cmdAbs_5.ExecuteReader()
      drAbs_6 = cmdAbs_6.ExecuteReader()

      ' Only the reading and copying are inside Try. If a later row throws, the rows already
      ' written keep their new values, and the readers are still closed in Finally.
      Try
      'Get the value for each field from the table indicated and load the value
      'into the value column in the NAACCR layout table
      'Note that the order in which the fields are processed may be very important.
      'As an exmaple, the CASECOMP field contains a blob and the code that retrieves
      'the correct ending record number depends on the contents of the DATECREATED,
      'DATEOFFLOADED, and L_FIRST_USE_VERSION fields. Those fields must be handled
      'prior to retrieving the CASECOMP data.

      If drAbs.Read Then
         ' Each of the six tables must return a row for this ID. Because AndAlso stops at the
         ' first False, the later readers are not advanced once one fails.
         If drAbs_2.Read AndAlso drAbs_3.Read AndAlso drAbs_4.Read AndAlso drAbs_5.Read AndAlso drAbs_6.Read Then
            For intCounter = 0 To objNAACCRLayout.Rows.Count - 1
               ' FieldName is used unchanged as the reader column name, and its upper-case form
               ' drives the date conversion further down.
               strFieldName = objNAACCRLayout.Rows(intCounter)("FieldName")
               ' FieldAbstractTable picks the table: 1, 2, 4, 8, 16 and 32 map to Abstracts
               ' through Abstracts_6. Any other code leaves strFieldValue empty.
               intAbsTable = objNAACCRLayout.Rows(intCounter)("FieldAbstractTable")

               If strFieldName = "DtCaseComp" Then
               End If
               Select Case intAbsTable
                  Case 1
                     If ColumnExists(drAbs, strFieldName) Then
                        ' IIf evaluates both branches, so the column is read even when it is null.
                        ' A DBNull becomes empty; any other value is converted to a string on
                        ' assignment.
                        strFieldValue = IIf(IsDBNull(drAbs(strFieldName)), String.Empty, drAbs(strFieldName))
                     Else
                        strFieldValue = ""
                        ' A missing column does not stop the load: the user sees a modal message,
                        ' the field is left empty, and the loop moves on to the next row.
                        MessageBox.Show(strFieldName & " field is missing from Abstracts table in AbsPlus.mdb database", "Loading value for " & strFieldName, MessageBoxButtons.OK)
                     End If
                  Case 2
                     If ColumnExists(drAbs_2, strFieldName) Then
                        strFieldValue = IIf(IsDBNull(drAbs_2(strFieldName)), String.Empty, drAbs_2(strFieldName))
                     Else
                        strFieldValue = ""
                        MessageBox.Show(strFieldName & " field is missing from Abstracts_2 table in AbsPlus.mdb database", "Loading value for " & strFieldName, MessageBoxButtons.OK)
                     End If
                  Case 4
                     If ColumnExists(drAbs_3, strFieldName) Then
                        strFieldValue = IIf(IsDBNull(drAbs_3(strFieldName)), String.Empty, drAbs_3(strFieldName))
                     Else
                        strFieldValue = ""
                        MessageBox.Show(strFieldName & " field is missing from " & vbCrLf & "Abstracts_3 table in " & vbCrLf & "AbsPlus.mdb database", "Loading value for " & strFieldName, MessageBoxButtons.OK)
                     End If
                  Case 8
                     If ColumnExists(drAbs_4, strFieldName) Then
                        strFieldValue = IIf(IsDBNull(drAbs_4(strFieldName)), String.Empty, drAbs_4(strFieldName))
                     Else
                        strFieldValue = ""
                        MessageBox.Show(strFieldName & " field is missing from Abstracts_4 table in AbsPlus.mdb database", "Loading value for " & strFieldName, MessageBoxButtons.OK)
                     End If
                  Case 16
                     If ColumnExists(drAbs_5, strFieldName) Then
                        strFieldValue = IIf(IsDBNull(drAbs_5(strFieldName)), String.Empty, drAbs_5(strFieldName))
                     Else
                        strFieldValue = ""
                        MessageBox.Show(strFieldName & " field is missing from Abstracts_5 table in AbsPlus.mdb database", "Loading value for " & strFieldName, MessageBoxButtons.OK)
                     End If
                  Case 32
                     If ColumnExists(drAbs_6, strFieldName) Then
                        strFieldValue = IIf(IsDBNull(drAbs_6(strFieldName)), String.Empty, drAbs_6(strFieldName))
                     Else
                        strFieldValue = ""
                        MessageBox.Show(strFieldName & " field is missing from Abstracts_6 table in AbsPlus.mdb database", "Loading value for " & strFieldName, MessageBoxButtons.OK)
                     End If
                  ' Table code 31 reads the field from all six tables in turn. The last table
                  ' holding the column supplies the value, and the value is empty only when no
                  ' table holds it. Each table without the column shows its own message.
                  Case 31
                     ' For example, if only Abstracts_2 and Abstracts_5 have the column, four
                     ' messages appear and the Abstracts_5 value is kept. That holds even when the
                     ' Abstracts_5 value is null and the Abstracts_2 value was not.
                     If ColumnExists(drAbs, strFieldName) Then
                        strFieldValue = IIf(IsDBNull(drAbs(strFieldName)), String.Empty, drAbs(strFieldName))
                     Else
                        strFieldValue = ""
                        MessageBox.Show(strFieldName & " field is missing from Abstracts table in AbsPlus.mdb database", "Loading value for " & strFieldName, MessageBoxButtons.OK)
                     End If
                     If ColumnExists(drAbs_2, strFieldName) Then
                        strFieldValue = IIf(IsDBNull(drAbs_2(strFieldName)), String.Empty, drAbs_2(strFieldName))
                     Else
                        MessageBox.Show(strFieldName & " field is missing from Abstracts_2 table in AbsPlus.mdb database", "Loading value for " & strFieldName, MessageBoxButtons.OK)
                     End If
                     If ColumnExists(drAbs_3, strFieldName) Then
                        strFieldValue = IIf(IsDBNull(drAbs_3(strFieldName)), String.Empty, drAbs_3(strFieldName))
                     Else
                        MessageBox.Show(strFieldName & " field is missing from Abstracts_3 table in AbsPlus.mdb database", "Loading value for " & strFieldName, MessageBoxButtons.OK)
                     End If
                     If ColumnExists(drAbs_4, strFieldName) Then
                        strFieldValue = IIf(IsDBNull(drAbs_4(strFieldName)), String.Empty, drAbs_4(strFieldName))
                     Else
                        MessageBox.Show(strFieldName & " field is missing from Abstracts_4 table in AbsPlus.mdb database", "Loading value for " & strFieldName, MessageBoxButtons.OK)
                     End If
                     If ColumnExists(drAbs_5, strFieldName) Then
                        strFieldValue = IIf(IsDBNull(drAbs_5(strFieldName)), String.Empty, drAbs_5(strFieldName))
                     Else
                        MessageBox.Show(strFieldName & " field is missing from Abstracts_5 table in AbsPlus.mdb database", "Loading value for " & strFieldName, MessageBoxButtons.OK)
                     End If
                     If ColumnExists(drAbs_6, strFieldName) Then
                        strFieldValue = IIf(IsDBNull(drAbs_6(strFieldName)), String.Empty, drAbs_6(strFieldName))
                     Else
                        MessageBox.Show(strFieldName & " field is missing from Abstracts_6 table in AbsPlus.mdb database", "Loading value for " & strFieldName, MessageBoxButtons.OK)
                     End If
                  Case Else
                     ' Unlisted codes, for instance 3 or 64, store an empty value with no message
                     ' to the user.
                     strFieldValue = String.Empty
               End Select

               ' Runs after the table lookup for every row, so dates from any table are converted.
               ' An empty date stays empty instead of being passed to the converter.
               Select Case strFieldName.ToUpper
                  Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                     If strFieldValue <> String.Empty Then _
                        strFieldValue = ConvertDateFormatToNAACCRFormat(strFieldValue)
               End Select
               ' Overwrites whatever FieldValue held before, so a layout reused for another
               ' abstract gets a fresh value in every row.
               objNAACCRLayout.Rows(intCounter)("FieldValue") = strFieldValue
            Next intCounter
         Else
            ' Leaves the layout untouched and returns the default False, since LoadAbstract has
            ' not been assigned on this path.
            Exit Function
         End If
      Else

            ' No Abstracts row exists for the ID, so every FieldValue is blanked to clear values
            ' from any earlier load, and the function still returns True.
            For intCounter = 0 To objNAACCRLayout.Rows.Count - 1
               objNAACCRLayout.Rows(intCounter)("FieldValue") = String.Empty

               Select Case objNAACCRLayout.Rows(intCounter)("FieldName").ToUpper
                  Case "CSSSF1", "CSSSF2", "CSSSF3", "CSSSF4", "CSSSF5", "CSSSF6", "CSSSF7", "CSSSF8", "CSSSF9", "CSSSF10", "CSSSF11", "CSSSF12", _
                     "CSSSF13", "CSSSF14", "CSSSF15", "CSSSF16", "CSSSF17", "CSSSF18", "CSSSF19", "CSSSF20", "CSSSF21", "CSSSF22", "CSSSF23", "CSSSF24", _
                     "CSSSF25"

               End Select
            Next intCounter

      End If
      ' Reached after both the filled and the blanked paths; the early Exit Function skips it.
      LoadAbstract = True


      Catch LoadErr As Exception
      ' Logs the field being processed when the error occurred, shows a message, then rethrows the
      ' same exception object to the caller once the dialog is dismissed.
      Log.Write("AbstractPlus.DAL\DataManager.LoadAbstract", LoadErr.Message & "Found problem loading value from " & strFieldName, True)

         MessageBox.Show("Field Not found for " & strFieldName, "Loading value from database", MessageBoxButtons.OK)

         'Pass problem up the chain

         Throw LoadErr
      Finally

         ' Runs on success, on the early exit and on an exception alike. The readers are closed
         ' before their commands are disposed, which frees the shared connection for later
         ' queries.
         drAbs.Close()
         drAbs_2.Close()
         drAbs_3.Close()
         drAbs_4.Close()
         drAbs_5.Close()
         drAbs_6.Close()
         cmdAbs.Dispose()
         cmdAbs_2.Dispose()
         cmdAbs_3.Dispose()
         cmdAbs_4.Dispose()
         cmdAbs_5.Dispose()
         cmdAbs_6.Dispose()
      End Try
   End Function

   ''' <summary>
   ''' Returns True when the Audit table has no rows for lAbsRefID, and False when it has one or
   ''' more. For example, a count of 3 gives False and a count of 0 gives True. The ID is passed by
   ''' reference but only read.
   ''' </summary>
   Public Function CheckForAuditRecord(ByRef lAbsRefID As Long) As Boolean
   ' Looks to see if there are any audit records for this abstract.
      Dim cmdAudit As OleDbCommand
      ' Declared as Object because ExecuteScalar returns Object, so the comparison with 0 below is
      ' done late-bound on the returned count.
      Dim intRecordsFound As Object

      'Create the required command object
      cmdAudit = New OleDbCommand("SELECT COUNT(*) FROM Audit WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
      Try
         intRecordsFound = cmdAudit.ExecuteScalar
         If intRecordsFound > 0 Then
            CheckForAuditRecord = False
         Else
            CheckForAuditRecord = True
         End If
      Catch CheckForAuditRecordErr As Exception
         ' The exception message is logged and the exception rethrown, and the Finally block
         ' disposes the command in either case.
         Log.Write("AbstractPlus.DAL\DataManager.CheckForAuditRecord", CheckForAuditRecordErr.Message, True)
         'Pass problem up the chain
         Throw CheckForAuditRecordErr
      Finally
         cmdAudit.Dispose()
      End Try

   End Function
End Class
