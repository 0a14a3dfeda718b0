' Gathers data for printed audit and tumor reports from the open connection _conAbsPlus.
' Row-filling methods copy one abstract's columns into DataRows the caller supplies, taking the
' column list from the "FieldName" column of a DataTable and writing each value as text. Other
' members count audit matches across a comma-separated set of AbsRefIDs, read patient identifiers,
' and turn a RepHosp code into a facility label. That label comes from a second query on the
' caller's cn2 connection. Every method builds its own commands, then closes its readers and
' disposes its commands in Finally.
Imports System.Data.OleDb
Imports AbstractPlus.Utility
Imports AbstractPlus.Entities
Imports AbstractPlus.InterOp
Imports AbstractPlus.Logger

Partial Public Class DBManager

#Region "Printing related funcationality "

    ''' <summary>
    ''' Fills eight caller-supplied rows, one per table family, for a single AbsRefID. Abstracts
    ''' goes to objAbstract, Audit to objAudit, and the other six families go to their matching
    ''' ByRef rows. objDT lists the fields for the Abstracts and Audit rows. objDTC lists the fields
    ''' for the six comment, classification, discrepancy, type and error rows. Only the Abstracts
    ''' and Audit rows get date reformatting.
    ''' </summary>
    Public Sub GetAuditForPrinting(ByVal lAbsRefID As Long, _
                                  ByVal sFields As String, _
                                  ByVal objDT As DataTable, _
                                  ByVal objDTC As DataTable, _
                                  ByRef objAbstract As DataRow, _
                                  ByRef objAudit As DataRow, _
                                  ByRef objAuditComment As DataRow, _
                                  ByRef objReconcileComment As DataRow, _
                                  ByRef objClassification As DataRow, _
                                  ByRef objDiscrepancy As DataRow, _
                                  ByRef objType As DataRow, ByRef objAuditError As DataRow)

        Dim i As Integer
        Dim sIn As String
        Dim sField As String
        ' The same sFields text goes unchanged into all eight queries, so each column it names
        ' must resolve in every table set. The five-way join merges the base table with its _2 to
        ' _5 parts on AbsRefID. If any part lacks a row for the id, the join returns nothing and
        ' that target row stays as it was.
        Dim sSQL As String = String.Format("SELECT {0} FROM Abstracts, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID AND Abstracts.AbsRefID = {1}", sFields, lAbsRefID)
        Dim cmdAudit As OleDbCommand = New OleDbCommand(sSQL, _conAbsPlus)

        sSQL = String.Format("SELECT {0} FROM Audit, Audit_2, Audit_3, Audit_4, Audit_5 WHERE Audit.AbsRefID = Audit_2.AbsRefID AND Audit.AbsRefID = Audit_3.AbsRefID AND Audit.AbsRefID = Audit_4.AbsRefID AND Audit.AbsRefID = Audit_5.AbsRefID AND Audit.AbsRefID = {1}", sFields, lAbsRefID)
        Dim cmdNewAudit As OleDbCommand = New OleDbCommand(sSQL, _conAbsPlus)

        sSQL = String.Format("SELECT  {0} FROM AuditorComments, AuditorComments_2, AuditorComments_3, AuditorComments_4, AuditorComments_5 WHERE AuditorComments.AbsRefID = AuditorComments_2.AbsRefID AND AuditorComments.AbsRefID = AuditorComments_3.AbsRefID AND AuditorComments.AbsRefID = AuditorComments_4.AbsRefID AND AuditorComments.AbsRefID = AuditorComments_5.AbsRefID AND AuditorComments.AbsRefID = {1}", sFields, lAbsRefID)
        Dim cmdAuditorComment As OleDbCommand = New OleDbCommand(sSQL, _conAbsPlus)

        sSQL = String.Format("SELECT {0} FROM Classifications, Classifications_2, Classifications_3, Classifications_4, Classifications_5 WHERE Classifications.AbsRefID = Classifications_2.AbsRefID AND Classifications.AbsRefID = Classifications_3.AbsRefID AND Classifications.AbsRefID = Classifications_4.AbsRefID AND Classifications.AbsRefID = Classifications_5.AbsRefID AND Classifications.AbsRefID = {1}", sFields, lAbsRefID)
        Dim cmdClassifications As OleDbCommand = New OleDbCommand(sSQL, _conAbsPlus)

        sSQL = String.Format("SELECT {0} FROM Discrepancys, Discrepancys_2, Discrepancys_3, Discrepancys_4, Discrepancys_5 WHERE Discrepancys.AbsRefID = Discrepancys_2.AbsRefID AND Discrepancys.AbsRefID = Discrepancys_3.AbsRefID AND Discrepancys.AbsRefID = Discrepancys_4.AbsRefID AND Discrepancys.AbsRefID = Discrepancys_5.AbsRefID AND  Discrepancys.AbsRefID = {1}", sFields, lAbsRefID)
        Dim cmdDescrepancys As OleDbCommand = New OleDbCommand(sSQL, _conAbsPlus)

        sSQL = String.Format("SELECT {0} FROM Reconcile_Comments, Reconcile_Comments_2, Reconcile_Comments_3, Reconcile_Comments_4, Reconcile_Comments_5 WHERE Reconcile_Comments.AbsRefID = Reconcile_Comments_2.AbsRefID AND Reconcile_Comments.AbsRefID = Reconcile_Comments_3.AbsRefID AND Reconcile_Comments.AbsRefID = Reconcile_Comments_4.AbsRefID AND Reconcile_Comments.AbsRefID = Reconcile_Comments_5.AbsRefID AND  Reconcile_Comments.AbsRefID = {1}", sFields, lAbsRefID)
        Dim cmdReconcileComments As OleDbCommand = New OleDbCommand(sSQL, _conAbsPlus)

        sSQL = String.Format("SELECT {0} FROM Types, Types_2, Types_3, Types_4, Types_5 WHERE Types.AbsRefID = Types_2.AbsRefID AND Types.AbsRefID = Types_3.AbsRefID AND Types.AbsRefID = Types_4.AbsRefID AND Types.AbsRefID = Types_5.AbsRefID AND Types.AbsRefID = {1}", sFields, lAbsRefID)
        Dim cmdTypes As OleDbCommand = New OleDbCommand(sSQL, _conAbsPlus)


        sSQL = String.Format("SELECT {0} FROM AuditErrors, AuditErrors_2, AuditErrors_3, AuditErrors_4, AuditErrors_5 WHERE AuditErrors.AbsRefID = AuditErrors_2.AbsRefID AND AuditErrors.AbsRefID = AuditErrors_3.AbsRefID AND AuditErrors.AbsRefID = AuditErrors_4.AbsRefID AND AuditErrors.AbsRefID = AuditErrors_5.AbsRefID AND AuditErrors.AbsRefID = {1}", sFields, lAbsRefID)
        Dim cmdAuditError As OleDbCommand = New OleDbCommand(sSQL, _conAbsPlus)

        Dim drAbstract As OleDbDataReader = Nothing
        Dim drNewAbstract As OleDbDataReader = Nothing
        Dim drAuditorComment As OleDbDataReader = Nothing
        Dim drClassifications As OleDbDataReader = Nothing
        Dim drDescrepancys As OleDbDataReader = Nothing
        Dim drReconcileComments As OleDbDataReader = Nothing
        Dim drTypes As OleDbDataReader = Nothing
        Dim drAuditError As OleDbDataReader = Nothing


        ' All eight readers are opened on the one connection before any is read, and they stay
        ' open together until Finally closes them.
        Try
            drAbstract = cmdAudit.ExecuteReader()
            drNewAbstract = cmdNewAudit.ExecuteReader()
            drAuditorComment = cmdAuditorComment.ExecuteReader()
            drClassifications = cmdClassifications.ExecuteReader()
            drDescrepancys = cmdDescrepancys.ExecuteReader()
            drReconcileComments = cmdReconcileComments.ExecuteReader()
            drTypes = cmdTypes.ExecuteReader()
            drAuditError = cmdAuditError.ExecuteReader()

            ' Only the first returned row is used. If there is no row, objAbstract keeps its
            ' incoming values.
            If drAbstract.Read() Then
                For i = 0 To objDT.Rows.Count - 1
                    ' Each listed FieldName must exist as a column in the reader's result, or the
                    ' reader indexer throws and the method exits through Catch.
                    sField = objDT.Rows(i)("FieldName")
                    ' IIf evaluates both branches, but the result depends only on the null test.
                    ' DBNull becomes String.Empty, and any other value is converted to text when
                    ' it is assigned to sIn.
                    sIn = IIf(IsDBNull(drAbstract(sField)), String.Empty, drAbstract(sField))

                    Select Case sField.ToUpper

                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"

                            ' Empty values skip the conversion, so ConvertDateFormatToNAACCRFormat
                            ' only ever receives a non-empty date string.
                            If Not sIn = String.Empty Then
                                sIn = ConvertDateFormatToNAACCRFormat(sIn)
                            End If

                    End Select


                    ' The caller's row must already have a column with this exact name. Otherwise
                    ' the DataRow indexer throws.
                    objAbstract(sField) = sIn

                Next
            End If

            ' Same steps as the Abstracts block, but reading the Audit tables into objAudit with
            ' the same objDT field list and the same three date fields.
            If drNewAbstract.Read() Then
                For i = 0 To objDT.Rows.Count - 1
                    sField = objDT.Rows(i)("FieldName")
                    sIn = IIf(IsDBNull(drNewAbstract(sField)), String.Empty, drNewAbstract(sField))
                    Select Case sField.ToUpper

                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"

                            If Not sIn = String.Empty Then
                                sIn = ConvertDateFormatToNAACCRFormat(sIn)
                            End If

                    End Select

                    objAudit(sField) = sIn

                Next
            End If


            ' The remaining six blocks share one pattern: first row only, objDTC field list,
            ' DBNull turned into empty text, and no date conversion.
            If drAuditorComment.Read() Then
                For i = 0 To objDTC.Rows.Count - 1
                    sField = objDTC.Rows(i)("FieldName")
                    sIn = IIf(IsDBNull(drAuditorComment(sField)), String.Empty, drAuditorComment(sField))
                    objAuditComment(sField) = sIn
                Next
            End If


            If drClassifications.Read() Then
                For i = 0 To objDTC.Rows.Count - 1
                    sField = objDTC.Rows(i)("FieldName")
                    sIn = IIf(IsDBNull(drClassifications(sField)), String.Empty, drClassifications(sField))
                    objClassification(sField) = sIn
                Next
            End If


            If drDescrepancys.Read() Then
                For i = 0 To objDTC.Rows.Count - 1
                    sField = objDTC.Rows(i)("FieldName")
                    sIn = IIf(IsDBNull(drDescrepancys(sField)), String.Empty, drDescrepancys(sField))
                    objDiscrepancy(sField) = sIn
                Next
            End If

            If drReconcileComments.Read() Then
                For i = 0 To objDTC.Rows.Count - 1
                    sField = objDTC.Rows(i)("FieldName")
                    sIn = IIf(IsDBNull(drReconcileComments(sField)), String.Empty, drReconcileComments(sField))
                    objReconcileComment(sField) = sIn
                Next
            End If


            If drTypes.Read() Then
                For i = 0 To objDTC.Rows.Count - 1
                    sField = objDTC.Rows(i)("FieldName")
                    sIn = IIf(IsDBNull(drTypes(sField)), String.Empty, drTypes(sField))
                    objType(sField) = sIn
                Next
            End If

            If drAuditError.Read() Then
                For i = 0 To objDTC.Rows.Count - 1
                    sField = objDTC.Rows(i)("FieldName")
                    sIn = IIf(IsDBNull(drAuditError(sField)), String.Empty, drAuditError(sField))
                    objAuditError(sField) = sIn
                Next
            End If

        Catch ex As Exception
            ' Rethrows the error. Finally still runs first, so readers and commands are released
            ' on failure too.
            Throw ex
        Finally
            ' Each reader is checked for Nothing because a failed ExecuteReader leaves that
            ' reader, and every later one, unassigned.
            If drAbstract IsNot Nothing Then drAbstract.Close()
            If drNewAbstract IsNot Nothing Then drNewAbstract.Close()
            If drAuditorComment IsNot Nothing Then drAuditorComment.Close()
            If drClassifications IsNot Nothing Then drClassifications.Close()
            If drDescrepancys IsNot Nothing Then drDescrepancys.Close()
            If drReconcileComments IsNot Nothing Then drReconcileComments.Close()
            If drTypes IsNot Nothing Then drTypes.Close()
            If drAuditError IsNot Nothing Then drAuditError.Close()

            ' Commands are disposed only after every reader on the connection has been closed.
            cmdAudit.Dispose()
            cmdNewAudit.Dispose()
            cmdAuditorComment.Dispose()
            cmdClassifications.Dispose()
            cmdDescrepancys.Dispose()
            cmdReconcileComments.Dispose()
            cmdTypes.Dispose()
            cmdAuditError.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs only the Abstracts half of GetAuditForPrinting. It joins Abstracts with its four parts
    ''' for one AbsRefID and copies the objDT fields into objAbstract. The three date fields are
    ''' reformatted when non-empty, and DBNull is written as empty text. If no row matches,
    ''' objAbstract is left untouched.
    ''' </summary>
    Public Sub GetTumorsForPrinting(ByVal lAbsRefID As Long, _
                                 ByVal sFields As String, _
                                 ByVal objDT As DataTable, _
                                 ByRef objAbstract As DataRow)

        Dim i As Integer
        Dim sIn As String
        Dim sField As String
        Dim sSQL As String = String.Format("SELECT {0} FROM Abstracts, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID AND Abstracts.AbsRefID = {1}", sFields, lAbsRefID)
        Dim cmdAudit As OleDbCommand = New OleDbCommand(sSQL, _conAbsPlus)
        Dim drAbstract As OleDbDataReader = Nothing

        Try
            drAbstract = cmdAudit.ExecuteReader()
            If drAbstract.Read() Then
                For i = 0 To objDT.Rows.Count - 1
                    sField = objDT.Rows(i)("FieldName")
                    sIn = IIf(IsDBNull(drAbstract(sField)), String.Empty, drAbstract(sField))

                    Select Case sField.ToUpper

                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"

                            If Not sIn = String.Empty Then
                                sIn = ConvertDateFormatToNAACCRFormat(sIn)
                            End If

                    End Select

                    objAbstract(sField) = sIn

                Next
            End If

        Catch ex As Exception
            Throw ex
        Finally
            If drAbstract IsNot Nothing Then drAbstract.Close()
            cmdAudit.Dispose()

        End Try
    End Sub

#End Region

#Region " Audit Printing Data Counts "

    ''' <summary>
    ''' Counts rows of sTableName2 whose sFieldName is non-zero, when sTableName has the same
    ''' AbsRefID and that row's sFieldName equals sSearchFor. Only AbsRefIDs in the comma-separated
    ''' sAbsRefIDs are counted. Note that sTableName2 fills placeholder {0} and sTableName fills
    ''' {2}.
    ''' </summary>
    Public Function GetAuditForPrintingDataCounts(ByVal sFieldName As String, _
                                         ByVal sAbsRefIDs As String, _
                                         ByVal sTableName As String, _
                                         ByVal sTableName2 As String, _
                                         ByVal sSearchFor As String) As Integer

        Dim sQuotedField As String
        Dim sQuotedTable As String
        Dim sQuotedTable2 As String
        ' Quoting with the connection uses that provider's identifier quote characters. The
        ' builder is disposed at once because it is needed only for these three strings.
        Using cb As New OleDbCommandBuilder()
            sQuotedField = cb.QuoteIdentifier(sFieldName, _conAbsPlus)
            sQuotedTable = cb.QuoteIdentifier(sTableName, _conAbsPlus)
            sQuotedTable2 = cb.QuoteIdentifier(sTableName2, _conAbsPlus)
        End Using

        ' For example, "12, 15" splits into "12" and " 15", which gives two "?" markers joined as
        ' "?, ?". An empty sAbsRefIDs still yields one element.
        Dim sIDs As String() = sAbsRefIDs.Split(","c)
        Dim sMarkers(sIDs.Length - 1) As String
        For i As Integer = 0 To sIDs.Length - 1
            sMarkers(i) = "?"
        Next

        Dim cmd As OleDbCommand = New OleDbCommand(String.Format("SELECT Count({0}.{1}) as AuditErrorCount " & _
                                                    "FROM {0}, {2} " & _
                                                    "WHERE {0}.AbsRefID = {2}.AbsRefID  AND {0}.{1} <> 0 AND " & _
                                                                                    "{2}.{1} = ? AND " & _
                                                                                    "{0}.AbsRefID IN ({3})", sQuotedTable2, sQuotedField, sQuotedTable, String.Join(", ", sMarkers)), _
                                                    _conAbsPlus)
        ' OleDb binds "?" markers by position, not by name. The search value must therefore be
        ' added first, matching its marker before the IN list, and the ids must follow in split
        ' order.
        cmd.Parameters.AddWithValue("@SearchFor", If(sSearchFor, String.Empty))
        For i As Integer = 0 To sIDs.Length - 1
            ' Each id is trimmed and converted with CLng. A blank or non-numeric entry throws
            ' InvalidCastException before the query runs.
            cmd.Parameters.AddWithValue("@AbsRefID" & i, CLng(sIDs(i).Trim()))
        Next

        Try

            ' ExecuteScalar returns the single Count value, which is converted to the Integer
            ' result. With no matches it is 0.
            Return cmd.ExecuteScalar()

        Catch ex As Exception
            Throw ex
        Finally
            cmd.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' This reads name, SSN, MRN, comments and case source from Abstracts. If no row exists, the
    ''' ByRef arguments keep their incoming values. The name, SSN and MRN are assigned without
    ''' DBNull handling; the optional comments and case source read as empty.
    ''' </summary>
    Public Sub GetPatientTumorInfo(ByVal sAbsRefID As String, ByRef sName As String, _
                                    ByRef sSSN As String, ByRef sMRN As String, ByRef sAuditComment As String, _
                                    ByRef sReconcileComment As String, ByRef sCaseSource As String)

        Dim cmd As OleDbCommand = New OleDbCommand("SELECT Namex, SocSec, MedRecNum, AuditorComment, ReconcileComment, CaseSource FROM Abstracts WHERE AbsRefID = ?", _conAbsPlus)
        ' CLng runs before any query. A non-numeric sAbsRefID throws here and no reader is opened.
        cmd.Parameters.AddWithValue("@AbsRefID", CLng(sAbsRefID))
        ' The reader opens before the Try block, so a failure here escapes without reaching the
        ' Finally that disposes cmd.
        Dim dr As OleDbDataReader = cmd.ExecuteReader()

        Try
            If dr.Read Then
                sName = dr("Namex")
                sSSN = dr("SocSec")
                sMRN = dr("MedRecNum")
                sAuditComment = dr("AuditorComment").ToString
                sReconcileComment = dr("ReconcileComment").ToString
                sCaseSource = dr("CaseSource").ToString

            End If
        Catch ex As Exception
            Throw (ex)
        Finally
            dr.Close()
            dr = Nothing
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads name, SSN and MRN for one AbsRefID from the Audit table instead of Abstracts. If no
    ''' row is found, the ByRef arguments keep the values they came in with.
    ''' </summary>
    Public Sub GetPatientInfo(ByVal sAbsRefID As String, ByRef sName As String, _
                                      ByRef sSSN As String, ByRef sMRN As String)

        Dim cmd As OleDbCommand = New OleDbCommand("SELECT Namex, SocSec, MedRecNum FROM Audit WHERE AbsRefID = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@AbsRefID", CLng(sAbsRefID))
        Dim dr As OleDbDataReader = cmd.ExecuteReader()

        Try
            If dr.Read Then
                ' These values are assigned straight to String with no DBNull test. A null in
                ' Namex, SocSec or MedRecNum throws a conversion error, which is then rethrown.
                sName = dr("Namex")
                sSSN = dr("SocSec")
                sMRN = dr("MedRecNum")
            End If
        Catch ex As Exception
            Throw (ex)
        Finally
            dr.Close()
            dr = Nothing
            cmd.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the abstract's RepHosp code on _conAbsPlus, then reads its display text from
    ''' HospCodes on cn2. cn2 must already be open. An empty or missing code returns without the
    ''' second query.
    ''' </summary>
    Public Function GetFacilityForTumorReport(ByVal sAbsRefID As String, ByVal cn2 As OleDbConnection) As String

        Dim cmd As OleDbCommand = New OleDbCommand("SELECT RepHosp FROM Abstracts WHERE AbsRefID = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@AbsRefID", CLng(sAbsRefID))

        Try
            Dim oHospCode As Object = cmd.ExecuteScalar()
            ' ExecuteScalar gives Nothing when no row matches, and IsDBNull(Nothing) is False.
            ' CStr then yields Nothing, which VB string comparison treats as equal to
            ' String.Empty, so the lookup is skipped and Nothing is returned.
            Dim sHospCode As String = If(IsDBNull(oHospCode), String.Empty, CStr(oHospCode))

            If sHospCode <> String.Empty Then

                ' The label column name is taken from My.Resources.LabelField and formatted into
                ' the SQL. A code "A1" whose label text is "Main" comes back as "A1 - Main".
                Using cmd2 As OleDbCommand = New OleDbCommand(String.Format("SELECT (value + ' - ' + {0}  ) as Facility FROM HospCodes WHERE Value = ?", My.Resources.LabelField), cn2)
                    cmd2.Parameters.AddWithValue("@Value", sHospCode)
                    ' Returning inside Using still disposes cmd2. If HospCodes has no row for the
                    ' code, ExecuteScalar returns Nothing, and that becomes the result.
                    Return cmd2.ExecuteScalar
                End Using

            Else
                Return sHospCode
            End If


        Catch ex As Exception
            Throw (ex)
        Finally
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same two-step lookup as GetFacilityForTumorReport, but the RepHosp code comes from the Audit
    ''' table rather than Abstracts. The label is read from HospCodes on cn2 and returned as "code -
    ''' label", or empty or Nothing as described there.
    ''' </summary>
    Public Function GetFacilityForAuditPrintingDataCounts(ByVal sAbsRefID As String, ByVal cn2 As OleDbConnection) As String

        Dim cmd As OleDbCommand = New OleDbCommand("SELECT RepHosp FROM Audit WHERE AbsRefID = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@AbsRefID", CLng(sAbsRefID))

        Try
            Dim oHospCode As Object = cmd.ExecuteScalar()
            Dim sHospCode As String = If(IsDBNull(oHospCode), String.Empty, CStr(oHospCode))

            If sHospCode <> String.Empty Then

                Using cmd2 As OleDbCommand = New OleDbCommand(String.Format("SELECT (value + ' - ' + {0}  ) as Facility FROM HospCodes WHERE Value = ?", My.Resources.LabelField), cn2)
                    cmd2.Parameters.AddWithValue("@Value", sHospCode)
                    Return cmd2.ExecuteScalar
                End Using

            Else
                Return sHospCode
            End If


        Catch ex As Exception
            Throw (ex)
        Finally
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Resolves one facility label for the whole audit without taking an AbsRefID. It reads RepHosp
    ''' from Abstracts rows whose casefound is not 2.
    ''' </summary>
    Public Function GetFacilityForAuditPrinting(ByVal cn2 As OleDbConnection) As String

        Dim cmd As OleDbCommand = New OleDbCommand("SELECT DISTINCT RepHosp FROM Abstracts WHERE casefound <> 2", _conAbsPlus)

        Try
            ' ExecuteScalar keeps only the first column of the first row. If DISTINCT returns
            ' several codes, one is used, and without ORDER BY which one is up to the provider.
            Dim oHospCode As Object = cmd.ExecuteScalar()
            Dim sHospCode As String = If(IsDBNull(oHospCode), String.Empty, CStr(oHospCode))

            If sHospCode <> String.Empty Then

                Using cmd2 As OleDbCommand = New OleDbCommand(String.Format("SELECT (value + ' - ' + {0}  ) as Facility FROM HospCodes WHERE Value = ?", My.Resources.LabelField), cn2)
                    cmd2.Parameters.AddWithValue("@Value", sHospCode)
                    Return cmd2.ExecuteScalar
                End Using

            Else
                Return sHospCode
            End If


        Catch ex As Exception
            Throw (ex)
        Finally
            cmd.Dispose()
        End Try

    End Function

#End Region

End Class
