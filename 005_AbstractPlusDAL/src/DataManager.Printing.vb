' Reads abstract, audit and related review records through the shared _conAbsPlus connection so
' the printing code can fill its sheets. GetAuditForPrinting and GetTumorsForPrinting copy the
' columns named in a caller-supplied field table into caller-owned DataRows. Along the way they
' turn nulls into empty strings and pass three date columns through
' ConvertDateFormatToNAACCRFormat. The patient and facility methods return single values through
' ByRef strings or a return value, and the facility methods turn a facility code into a label
' through a second connection, cn2, which they open when it is closed. Each method logs failures
' under its own name and rethrows, and the ones that create commands dispose them when they
' finish.
Imports System.Data.OleDb

Imports AbstractPlus.Common
Imports AbstractPlus.Entities
Imports AbstractPlus.Enums
Imports AbstractPlus.Logger

Partial Public Class DataManager
    'Main connection to the database

#Region "Get Data For Printing - Audit/Tumor"
    ''' <summary>
    ''' Get the data requested for the Audit Item
    ''' </summary>
    Public Sub GetAuditForPrinting(lAbsRefID As Long, sFields As String, objDT As DataTable, objDTC As DataTable, ByRef objAbstract As DataRow, ByRef objAudit As DataRow, ByRef objAuditComment As DataRow, ByRef objReconcileComment As DataRow, ByRef objClassification As DataRow, ByRef objDiscrepancy As DataRow, ByRef objType As DataRow, ByRef objAuditError As DataRow)
        Dim x As Integer

        Dim sFieldValue As String
        Dim sFieldName As String

        ' All eight queries share the same sFields select list, so each column it names must
        ' resolve in every one of the eight five-table joins, and AbsRefID is appended to each.
        ' Each base table is joined to its _2 to _5 tables on AbsRefID, so a record missing from
        ' any one of them returns no row for that group. lAbsRefID is a Long, so only a number is
        ' formatted into the SQL.
        Dim cmd As New OleDbCommand(String.Format("SELECT {0}, Abstracts.AbsRefID FROM Abstracts, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID AND Abstracts.AbsRefID = {1}", sFields, lAbsRefID), _conAbsPlus)
        Dim cmd2 As New OleDbCommand(String.Format("SELECT {0}, Audit.AbsRefID FROM Audit, Audit_2, Audit_3, Audit_4, Audit_5 WHERE Audit.AbsRefID = Audit_2.AbsRefID AND Audit.AbsRefID = Audit_3.AbsRefID AND Audit.AbsRefID = Audit_4.AbsRefID AND Audit.AbsRefID = Audit_5.AbsRefID AND Audit.AbsRefID = {1}", sFields, lAbsRefID), _conAbsPlus)
        Dim cmd3 As New OleDbCommand(String.Format("SELECT {0}, AuditorComments.AbsRefID FROM AuditorComments, AuditorComments_2, AuditorComments_3, AuditorComments_4, AuditorComments_5 WHERE AuditorComments.AbsRefID = AuditorComments_2.AbsRefID AND AuditorComments.AbsRefID = AuditorComments_3.AbsRefID AND AuditorComments.AbsRefID = AuditorComments_4.AbsRefID AND AuditorComments.AbsRefID = AuditorComments_5.AbsRefID AND AuditorComments.AbsRefID = {1}", sFields, lAbsRefID), _conAbsPlus)
        Dim cmdClass As New OleDbCommand(String.Format("SELECT {0}, Classifications.AbsRefID FROM Classifications, Classifications_2, Classifications_3, Classifications_4, Classifications_5 WHERE Classifications.AbsRefID = Classifications_2.AbsRefID AND Classifications.AbsRefID = Classifications_3.AbsRefID AND Classifications.AbsRefID = Classifications_4.AbsRefID AND Classifications.AbsRefID = Classifications_5.AbsRefID AND Classifications.AbsRefID = {1}", sFields, lAbsRefID), _conAbsPlus)
        Dim cmdDiscrep As New OleDbCommand(String.Format("SELECT {0}, Discrepancys.AbsRefID FROM Discrepancys, Discrepancys_2, Discrepancys_3, Discrepancys_4, Discrepancys_5 WHERE Discrepancys.AbsRefID = Discrepancys_2.AbsRefID AND Discrepancys.AbsRefID = Discrepancys_3.AbsRefID AND Discrepancys.AbsRefID = Discrepancys_4.AbsRefID AND Discrepancys.AbsRefID = Discrepancys_5.AbsRefID AND  Discrepancys.AbsRefID = {1}", sFields, lAbsRefID), _conAbsPlus)
        Dim cmdReconcileComment As New OleDbCommand(String.Format("SELECT {0}, Reconcile_Comments.AbsRefID FROM Reconcile_Comments, Reconcile_Comments_2, Reconcile_Comments_3, Reconcile_Comments_4, Reconcile_Comments_5 WHERE Reconcile_Comments.AbsRefID = Reconcile_Comments_2.AbsRefID AND Reconcile_Comments.AbsRefID = Reconcile_Comments_3.AbsRefID AND Reconcile_Comments.AbsRefID = Reconcile_Comments_4.AbsRefID AND Reconcile_Comments.AbsRefID = Reconcile_Comments_5.AbsRefID AND  Reconcile_Comments.AbsRefID = {1}", sFields, lAbsRefID), _conAbsPlus)
        Dim cmdType As New OleDbCommand(String.Format("SELECT {0}, Types.AbsRefID FROM Types, Types_2, Types_3, Types_4, Types_5 WHERE Types.AbsRefID = Types_2.AbsRefID AND Types.AbsRefID = Types_3.AbsRefID AND Types.AbsRefID = Types_4.AbsRefID AND Types.AbsRefID = Types_5.AbsRefID AND Types.AbsRefID = {1}", sFields, lAbsRefID), _conAbsPlus)
        Dim cmdAudErr As New OleDbCommand(String.Format("SELECT {0}, AuditErrors.AbsRefID FROM AuditErrors, AuditErrors_2, AuditErrors_3, AuditErrors_4, AuditErrors_5 WHERE AuditErrors.AbsRefID = AuditErrors_2.AbsRefID AND AuditErrors.AbsRefID = AuditErrors_3.AbsRefID AND AuditErrors.AbsRefID = AuditErrors_4.AbsRefID AND AuditErrors.AbsRefID = AuditErrors_5.AbsRefID AND AuditErrors.AbsRefID = {1}", sFields, lAbsRefID), _conAbsPlus)

        Dim rdr As OleDbDataReader = Nothing
        Dim rdr2 As OleDbDataReader = Nothing
        Dim rdrAudComm As OleDbDataReader = Nothing
        Dim rdrClass As OleDbDataReader = Nothing
        Dim rdrDiscrep As OleDbDataReader = Nothing
        Dim rdrReconcileComm As OleDbDataReader = Nothing
        Dim rdrType As OleDbDataReader = Nothing
        Dim rdrAudErr As OleDbDataReader = Nothing
        Try
            ' All eight readers are opened before any is read, and _conAbsPlus must already be
            ' open because nothing here opens it. If one ExecuteReader throws, the later readers
            ' stay Nothing, which is why Finally checks each one before closing it.
            rdr = cmd.ExecuteReader()
            rdr2 = cmd2.ExecuteReader()
            rdrAudComm = cmd3.ExecuteReader()
            rdrClass = cmdClass.ExecuteReader()
            rdrDiscrep = cmdDiscrep.ExecuteReader()
            rdrReconcileComm = cmdReconcileComment.ExecuteReader()
            rdrType = cmdType.ExecuteReader()
            rdrAudErr = cmdAudErr.ExecuteReader()

            ' Only the first row is used, and if there is none objAbstract keeps what the caller
            ' passed. objDT drives the loop: each of its rows gives a FieldName that must be a
            ' column of the reader, or the indexer throws.
            If rdr.Read Then
                For x = 0 To objDT.Rows.Count - 1
                    sFieldName = CStr(objDT.Rows(x)("FieldName"))
                    ' IIf maps DBNull to an empty string, so null columns print as blanks instead
                    ' of failing the string assignment.
                    sFieldValue = IIf(IsDBNull(rdr(sFieldName)), String.Empty, rdr(sFieldName))

                    'Handle date values in the Audit Sheet
                    Select Case sFieldName.ToUpper
                        ' The match is on the upper-cased name, so any casing of these three names
                        ' qualifies. Only non-empty values are converted, so blank dates stay
                        ' blank.
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If sFieldValue <> String.Empty Then
                                sFieldValue = ConvertDateFormatToNAACCRFormat(sFieldValue)
                            End If
                    End Select

                    ' Values are written by column name, so objAbstract's table must define every
                    ' FieldName in objDT. A missing column throws part way through, after earlier
                    ' columns have already been written.
                    objAbstract(sFieldName) = sFieldValue
                Next


            End If

            ' The Audit group is read with the same objDT field list as Abstracts, so both groups
            ' of tables must carry those columns, and the same date handling applies.
            If rdr2.Read Then
                For x = 0 To objDT.Rows.Count - 1

                    sFieldName = CStr(objDT.Rows(x)("FieldName"))
                    sFieldValue = IIf(IsDBNull(rdr2(sFieldName)), String.Empty, rdr2(sFieldName))

                    'Handle date values in the Audit Sheet
                    Select Case sFieldName.ToUpper
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If sFieldValue <> String.Empty Then
                                sFieldValue = ConvertDateFormatToNAACCRFormat(sFieldValue)
                            End If
                    End Select
                    objAudit(sFieldName) = sFieldValue

                Next
            End If

            ' The remaining six groups use objDTC instead of objDT and copy values with no date
            ' conversion. Each again reads only its first row and leaves its target DataRow
            ' untouched when no row exists.
            If rdrAudComm.Read Then
                For x = 0 To objDTC.Rows.Count - 1
                    sFieldName = CStr(objDTC.Rows(x)("FieldName"))
                    sFieldValue = IIf(IsDBNull(rdrAudComm(sFieldName)), String.Empty, rdrAudComm(sFieldName))
                    objAuditComment(sFieldName) = sFieldValue
                Next
            End If


            If rdrClass.Read Then
                For x = 0 To objDTC.Rows.Count - 1
                    sFieldName = CStr(objDTC.Rows(x)("FieldName"))
                    sFieldValue = IIf(IsDBNull(rdrClass(sFieldName)), String.Empty, rdrClass(sFieldName))
                    objClassification(sFieldName) = sFieldValue
                Next
            End If


            If rdrDiscrep.Read Then
                For x = 0 To objDTC.Rows.Count - 1
                    sFieldName = CStr(objDTC.Rows(x)("FieldName"))
                    sFieldValue = IIf(IsDBNull(rdrDiscrep(sFieldName)), String.Empty, rdrDiscrep(sFieldName))
                    objDiscrepancy(sFieldName) = sFieldValue
                Next
            End If


            If rdrReconcileComm.Read Then
                For x = 0 To objDTC.Rows.Count - 1
                    sFieldName = CStr(objDTC.Rows(x)("FieldName"))
                    sFieldValue = IIf(IsDBNull(rdrReconcileComm(sFieldName)), String.Empty, rdrReconcileComm(sFieldName))
                    objReconcileComment(sFieldName) = sFieldValue
                Next
            End If


            If rdrType.Read Then
                For x = 0 To objDTC.Rows.Count - 1
                    sFieldName = CStr(objDTC.Rows(x)("FieldName"))
                    sFieldValue = IIf(IsDBNull(rdrType(sFieldName)), String.Empty, rdrType(sFieldName))
                    objType(sFieldName) = sFieldValue
                Next
            End If


            If rdrAudErr.Read Then
                For x = 0 To objDTC.Rows.Count - 1
                    sFieldName = CStr(objDTC.Rows(x)("FieldName"))
                    sFieldValue = IIf(IsDBNull(rdrAudErr(sFieldName)), String.Empty, rdrAudErr(sFieldName))
                    objAuditError(sFieldName) = sFieldValue
                Next
            End If
        Catch ex As Exception
            ' Only the message is logged, and the exception then passes on to the caller.
            Log.Write("AbstractPlus.DAL\DataManager.GetAuditForPrinting", ex.Message, True)
            Throw ex
        Finally
            If rdr IsNot Nothing Then rdr.Close()
            If rdr2 IsNot Nothing Then rdr2.Close()
            If rdrAudComm IsNot Nothing Then rdrAudComm.Close()
            If rdrClass IsNot Nothing Then rdrClass.Close()
            If rdrDiscrep IsNot Nothing Then rdrDiscrep.Close()
            If rdrReconcileComm IsNot Nothing Then rdrReconcileComm.Close()
            If rdrType IsNot Nothing Then rdrType.Close()
            If rdrAudErr IsNot Nothing Then rdrAudErr.Close()

            ' Commands are disposed only after all readers have been closed.
            cmd.Dispose()
            cmd2.Dispose()
            cmd3.Dispose()
            cmdClass.Dispose()
            cmdDiscrep.Dispose()
            cmdReconcileComment.Dispose()
            cmdType.Dispose()
            cmdAudErr.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Get the data for the tumor record associated with the abstract
    ''' </summary>
    Public Sub GetTumorsForPrinting(lAbsRefID As Long, sFields As String, objDT As DataTable, ByRef objAbstract As DataRow)

        Dim x As Integer

        Dim sFieldName As String
        Dim sValue As String

        ' This is the same five-table Abstracts join as in GetAuditForPrinting, so every FieldName
        ' in objDT must be among the selected columns and must also be a column of objAbstract.
        Dim cmd As New OleDbCommand(String.Format("SELECT {0}, Abstracts.AbsRefID FROM Abstracts, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID AND Abstracts.AbsRefID = {1}", sFields, lAbsRefID), _conAbsPlus)
        Dim rdr As OleDbDataReader = Nothing

        Try
            rdr = cmd.ExecuteReader

            ' Only the first matching row is copied, and with no match objAbstract keeps its prior
            ' values. Nulls become empty strings, and the three date columns are converted when
            ' they are non-empty.
            If rdr.Read Then
                For x = 0 To objDT.Rows.Count - 1
                    sFieldName = CStr(objDT.Rows(x)("FieldName"))
                    sValue = IIf(IsDBNull(rdr(sFieldName)), String.Empty, rdr(sFieldName))

                    'Handle date values in the Audit Sheet
                    Select Case sFieldName.ToUpper
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If sValue <> String.Empty Then
                                sValue = ConvertDateFormatToNAACCRFormat(sValue)
                            End If
                    End Select
                    objAbstract(sFieldName) = sValue
                Next
            End If

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetTumorsForPrinting", ex.Message, True)
            Throw ex
        Finally
            If rdr IsNot Nothing Then rdr.Close()
            cmd.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Get the counts for a specific audit field for every tumor record passed into the method
    ''' </summary>
    Public Function GetAuditForPrintingDataCounts(sFieldName As String, sAbsRefIDs As String, sTableName As String, sTableName2 As String, sSearchFor As String) As Integer
        ' Counts rows whose sTableName2 value for the field is nonzero and whose sTableName value
        ' equals sSearchFor, joined on AbsRefID. sAbsRefIDs is placed as it stands inside IN
        ' (...), so it must be a non-empty comma-separated list such as 101,102. Example: if 101
        ' has 3 in sTableName2 and Y in sTableName, and 102 has 0 in sTableName2, searching for Y
        ' gives 1.
        Dim cmd As New OleDbCommand(String.Format("SELECT Count({0}.{1}) as AuditErrorCount FROM {0}, {2} WHERE {0}.AbsRefID = {2}.AbsRefID  AND {0}.{1} <> 0 AND {2}.{1} = ? AND {0}.AbsRefID IN ({3})", sTableName2, sFieldName, sTableName, sAbsRefIDs), _conAbsPlus)
        ' OleDb binds parameters by position, so this value fills the single ? whatever name it is
        ' given.
        cmd.Parameters.AddWithValue("@SearchFor", sSearchFor)

        Try
            ' Count gives 0 rather than null when nothing matches, so CInt receives 0 in that
            ' case.
            Return CInt(cmd.ExecuteScalar())
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetAuditForPrintingDataCounts", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Get the patient info for the Tumor print
    ''' </summary>
    Public Sub GetPatientTumorInfo(sAbsRefID As String, ByRef sName As String, ByRef sSSN As String, ByRef sMRN As String, ByRef sAuditComment As String, ByRef sReconcileComment As String, ByRef sCaseSource As String)
        ' CLng throws for a non-numeric sAbsRefID. That conversion and ExecuteReader both run
        ' before the Try, so errors from them reach the caller without this method's log entry.
        Dim cmd As New OleDbCommand("SELECT Namex, SocSec, MedRecNum, AuditorComment, ReconcileComment, CaseSource FROM Abstracts WHERE AbsRefID = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@AbsRefID", CLng(sAbsRefID))
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        Try
            ' If no Abstracts row matches, the ByRef outputs keep whatever the caller passed in.
            If rdr.Read Then
                ' CStr of a DBNull column throws, so the name, SSN and MRN must be non-null for
                ' this row. The comments and case source are optional and read as empty.
                sName = CStr(rdr("Namex"))
                sSSN = CStr(rdr("SocSec"))
                sMRN = CStr(rdr("MedRecNum"))
                sAuditComment = rdr("AuditorComment").ToString
                sReconcileComment = rdr("ReconcileComment").ToString
                sCaseSource = rdr("CaseSource").ToString
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetPatientTumorInfo", ex.Message, True)
            Throw ex
        Finally
            ' rdr cannot be Nothing here because it was opened before the Try.
            rdr.Close()
            rdr = Nothing
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Get the patient information for the Audit print
    ''' </summary>
    Public Sub GetPatientInfo(sAbsRefID As String, ByRef sName As String, ByRef sSSN As String, ByRef sMRN As String)
        ' Same shape as GetPatientTumorInfo, but it reads the Audit table and returns only name,
        ' SSN and MRN. All three go through CStr, so a null in any of them throws and is logged.
        Dim cmd As New OleDbCommand("SELECT Namex, SocSec, MedRecNum FROM Audit WHERE AbsRefID = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@AbsRefID", CLng(sAbsRefID))
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        Try
            If rdr.Read Then
                sName = CStr(rdr("Namex"))
                sSSN = CStr(rdr("SocSec"))
                sMRN = CStr(rdr("MedRecNum"))
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetPatientInfo", ex.Message, True)
            Throw ex
        Finally
            rdr.Close()
            rdr = Nothing
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Get the Facility For the Tumor Report
    ''' </summary>
    Public Function GetFacilityForTumorReport(sAbsRefID As String, cn2 As OleDbConnection) As String
        Dim sFac As String
        Dim cmd As New OleDbCommand("SELECT RepHosp FROM Abstracts WHERE AbsRefID = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@AbsRefID", CLng(sAbsRefID))
        Try
            ' ExecuteScalar returns Nothing when no row matches. CStr keeps it Nothing, and VB
            ' compares Nothing equal to String.Empty, so the HospCodes lookup is skipped. A null
            ' RepHosp gives an empty string.
            Dim oFac As Object = cmd.ExecuteScalar()
            sFac = If(IsDBNull(oFac), String.Empty, CStr(oFac))
            If sFac <> String.Empty Then
                ' HospCodes is queried on cn2, which is opened only when it is closed and is left
                ' open afterwards. The label column name comes from the LabelField resource, so a
                ' code of 12 with a label of Main yields 12 - Main. If no HospCodes row matches,
                ' ExecuteScalar returns Nothing and so does this method, not the bare code.
                Using cmd2 As New OleDbCommand(String.Format("SELECT (value + ' - ' + {0}  ) as Facility FROM HospCodes WHERE Value = ?", My.Resources.Resources.LabelField), cn2)
                    cmd2.Parameters.AddWithValue("@Value", sFac)
                    If cn2.State = ConnectionState.Closed Then cn2.Open()
                    sFac = CStr(cmd2.ExecuteScalar())
                End Using
            End If
            Return sFac
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetFacilityForTumorReport", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Get the Facility For the Audit Print Data Counts Method
    ''' </summary>
    Public Function GetFacilityForAuditPrintingDataCounts(sAbsRefID As String, cn2 As OleDbConnection) As String
        Dim sFac As String
        Dim cmd As New OleDbCommand("SELECT RepHosp FROM Audit WHERE AbsRefID = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@AbsRefID", CLng(sAbsRefID))
        Try
            ' Concatenating with String.Empty turns both Nothing (no Audit row) and DBNull (a null
            ' RepHosp) into an empty string, so either case skips the lookup and returns empty.
            sFac = cmd.ExecuteScalar() & String.Empty
            If sFac <> String.Empty Then
                ' This is the same HospCodes lookup on cn2 as in GetFacilityForTumorReport, with
                ' the same Nothing result when the code is not found.
                Using cmd2 As New OleDbCommand(String.Format("SELECT (value + ' - ' + {0}  ) as Facility FROM HospCodes WHERE Value = ?", My.Resources.Resources.LabelField), cn2)
                    cmd2.Parameters.AddWithValue("@Value", sFac)
                    If cn2.State = ConnectionState.Closed Then cn2.Open()
                    sFac = CStr(cmd2.ExecuteScalar())
                End Using
            End If
            Return sFac

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetFacilityForAuditPrintingDataCounts", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Get the Facility for the Audit Printing Method
    ''' </summary>
    Public Function GetFacilityForAuditPrinting(cn2 As OleDbConnection) As String
        Dim sFac As String
        ' The query is not limited to one record. It lists the distinct RepHosp values over all
        ' Abstracts rows whose casefound is not 2, and ExecuteScalar keeps only the first one.
        ' With several facilities present only one is returned, and with no ORDER BY which one is
        ' not fixed. Rows with a null casefound fail the <> test and are left out.
        Dim cmd As New OleDbCommand("SELECT DISTINCT RepHosp FROM Abstracts WHERE casefound <> 2", _conAbsPlus)
        Try
            ' An empty result or a null RepHosp becomes an empty string here, so the HospCodes
            ' lookup is skipped.
            sFac = cmd.ExecuteScalar() & String.Empty
            If sFac <> String.Empty Then
                Using cmd2 As New OleDbCommand(String.Format("SELECT (value + ' - ' + {0}  ) as Facility FROM HospCodes WHERE Value = ?", My.Resources.Resources.LabelField), cn2)
                    cmd2.Parameters.AddWithValue("@Value", sFac)
                    If cn2.State = ConnectionState.Closed Then cn2.Open()
                    sFac = CStr(cmd2.ExecuteScalar())
                End Using
            End If
            Return sFac

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetFacilityForAuditPrinting", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Returns a boolean value indicating whether the column exists in the reader
    ''' </summary>
    ''' <param name="reader">IDataReader instance to check</param>
    ''' <param name="columnName">Name of the column to search for</param>
    ''' <remarks>This is just a quick and dirty way to test if a column exists in the reader, and is 
    ''' NOT the recommended way to do that.  This also performs rather poorly.</remarks>
    Public Function ColumnExists(reader As IDataReader, columnName As String) As Boolean

        Try
            ' Scans the field names in order and returns on the first one that matches, ignoring
            ' case under invariant culture. A reader with no fields returns False.
            For i As Integer = 0 To reader.FieldCount - 1
                If reader.GetName(i).Equals(columnName, StringComparison.InvariantCultureIgnoreCase) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.ColumnExists", ex.Message, True)
            Throw ex
        End Try

    End Function


End Class
