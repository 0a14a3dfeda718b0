' Copies one abstract's stored fields, and its audit-related records, into DataRows the caller
' supplies so they can be written out in a delimited export. Both methods take a list of field
' names in a DataTable (objEDT, plus objEDTC for the comment-style tables) and query the split
' tables that hold a record on the shared connection _conAbsPlus. They read only the first row
' from each reader and copy each listed field as a string, turning DBNull into an empty string.
' The connection must already be open, and neither method opens or closes it. Readers are closed
' and commands disposed in Finally, and any exception is logged and rethrown.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Public Class DataManager

#Region " Private Member Variables "

#End Region

#Region " Public Methods "

#Region " NAACCR Rec Exch "


    ''' <summary>
    ''' This method populates a dataset with information about an Abstract.  This method replaces 'GetAbstractRecord'
    ''' </summary>
    ''' <param name="lAbsRefID">ID of Abstract to retrieve</param>
    ''' <param name="objAbstract">Datarow containing information about the Abstract</param>
    ''' <param name="objEDT">The Data Table containing EDITS Fields needed for export</param>
    Public Sub GetAbstractForDelimitedExport(ByVal lAbsRefID As Long, ByRef objAbstract As DataRow, ByVal objEDT As DataTable)
        Dim iRowIndex As Integer
        ' sValue is declared outside the loop and is assigned only inside a matching Case, so its
        ' value carries over from one field to the next; see the Select below.
        Dim sValue As String = String.Empty
        Dim sFieldName As String
        Dim iAbstractTable As Integer


        ' One abstract is spread over six tables that share the key AbsRefID. lAbsRefID is a Long,
        ' so concatenating it yields plain digits: 1234 gives "SELECT * FROM Abstracts WHERE
        ' AbsRefID = 1234". SELECT * returns every column, so a FieldName only needs to exist in
        ' the table its FieldAbstractTable code selects.
        Dim objCmdAbstract As New OleDbCommand("SELECT * FROM Abstracts WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim objCmdAbstract_2 As New OleDbCommand("SELECT * FROM Abstracts_2 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim objCmdAbstract_3 As New OleDbCommand("SELECT * FROM Abstracts_3 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim objCmdAbstract_4 As New OleDbCommand("SELECT * FROM Abstracts_4 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim objCmdAbstract_5 As New OleDbCommand("SELECT * FROM Abstracts_5 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim objCmdAbstract_6 As New OleDbCommand("SELECT * FROM Abstracts_6 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)

        ' The readers are opened inside the Try, so a failure there is logged by the Catch. All
        ' six readers stay open at the same time on the shared connection.
        Dim objDRAbstract As OleDbDataReader = Nothing
        Dim objDRAbstract_2 As OleDbDataReader = Nothing
        Dim objDRAbstract_3 As OleDbDataReader = Nothing
        Dim objDRAbstract_4 As OleDbDataReader = Nothing
        Dim objDRAbstract_5 As OleDbDataReader = Nothing
        Dim objDRAbstract_6 As OleDbDataReader = Nothing


        Try
            ' ExecuteReader needs _conAbsPlus to be open already. Each reader variable stays
            ' Nothing until its reader is assigned, so if opening fails partway the Finally closes
            ' only the readers that were actually opened.
            objDRAbstract = objCmdAbstract.ExecuteReader()
            objDRAbstract_2 = objCmdAbstract_2.ExecuteReader()
            objDRAbstract_3 = objCmdAbstract_3.ExecuteReader()
            objDRAbstract_4 = objCmdAbstract_4.ExecuteReader()
            objDRAbstract_5 = objCmdAbstract_5.ExecuteReader()
            objDRAbstract_6 = objCmdAbstract_6.ExecuteReader()

            ' AndAlso stops at the first False, so the row is filled only when all six tables have
            ' a row for lAbsRefID. If any is missing, objAbstract is left unchanged and no error
            ' is raised. Only the first row of each reader is used.
            If ((objDRAbstract.Read) AndAlso
                (objDRAbstract_2.Read) AndAlso
                (objDRAbstract_3.Read) AndAlso
                (objDRAbstract_4.Read) AndAlso
                (objDRAbstract_5.Read) AndAlso
                (objDRAbstract_6.Read)) Then


                ' Each objEDT row gives a column name (FieldName) and a code (FieldAbstractTable)
                ' saying which table holds it. An empty objEDT skips the loop, so only AbsRefID is
                ' set below.
                For iRowIndex = 0 To objEDT.Rows.Count - 1
                    sFieldName = CStr(objEDT.Rows(iRowIndex).Item("FieldName"))
                    iAbstractTable = CInt(objEDT.Rows(iRowIndex).Item("FieldAbstractTable"))

                    'Assign values from Abstract records to strongly typed dataset.
                    Select Case iAbstractTable
                        ' The codes are bit values: 1, 2, 4, 8 and 16 pick the Abstracts through
                        ' Abstracts_5 readers in that order. A code with no Case, such as 32,
                        ' assigns nothing, so sValue keeps the previous field's value, or
                        ' String.Empty on the first pass.
                        Case 1
                            ' IIf evaluates both branches, so the column is read twice. A name the
                            ' reader lacks raises IndexOutOfRangeException, which goes to the
                            ' Catch. The Object result is converted to String on assignment, so
                            ' non-text columns arrive in Visual Basic's string form.
                            sValue = IIf(IsDBNull(objDRAbstract(sFieldName)) = True, String.Empty, objDRAbstract(sFieldName))
                        Case 2
                            sValue = IIf(IsDBNull(objDRAbstract_2(sFieldName)) = True, String.Empty, objDRAbstract_2(sFieldName))
                        Case 4
                            sValue = IIf(IsDBNull(objDRAbstract_3(sFieldName)) = True, String.Empty, objDRAbstract_3(sFieldName))
                        Case 8
                            sValue = IIf(IsDBNull(objDRAbstract_4(sFieldName)) = True, String.Empty, objDRAbstract_4(sFieldName))
                        Case 16
                            sValue = IIf(IsDBNull(objDRAbstract_5(sFieldName)) = True, String.Empty, objDRAbstract_5(sFieldName))
                        ' 31 is 1+2+4+8+16, the sum of the five codes. Each line below replaces
                        ' sValue, so the field must be a column in all five tables. The value that
                        ' reaches the row is the one from Abstracts_5, or String.Empty if that one
                        ' is DBNull.
                        Case 31
                            sValue = IIf(IsDBNull(objDRAbstract(sFieldName)) = True, String.Empty, objDRAbstract(sFieldName))
                            sValue = IIf(IsDBNull(objDRAbstract_2(sFieldName)) = True, String.Empty, objDRAbstract_2(sFieldName))
                            sValue = IIf(IsDBNull(objDRAbstract_3(sFieldName)) = True, String.Empty, objDRAbstract_3(sFieldName))
                            sValue = IIf(IsDBNull(objDRAbstract_4(sFieldName)) = True, String.Empty, objDRAbstract_4(sFieldName))
                            sValue = IIf(IsDBNull(objDRAbstract_5(sFieldName)) = True, String.Empty, objDRAbstract_5(sFieldName))
                    End Select
                    ' The comparison uses the upper-cased name, so "DateCreated" and "DATECREATED"
                    ' both match. Only non-empty values are passed to
                    ' ConvertDateFormatToNAACCRFormat, so a DBNull date stays empty in the export.
                    Select Case sFieldName.ToUpper
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If sValue <> String.Empty Then
                                sValue = ConvertDateFormatToNAACCRFormat(sValue)
                            End If
                    End Select

                    ' objAbstract must have a column for every FieldName, or the DataRow indexer
                    ' throws ArgumentException. The caller's row is changed in place; the
                    ' reference itself is never replaced.
                    objAbstract(sFieldName) = sValue

                Next

                ' This is set after the loop, so it overrides whatever the loop stored for an
                ' AbsRefID field and leaves the key exactly as requested.
                objAbstract("AbsRefID") = lAbsRefID


            End If

        Catch ex As Exception
            ' Only the message is logged, under this method's name. The exception then goes on to
            ' the caller once the Finally has run.
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.GetAbstractForDelimitedExport", ex.Message, True)
            Throw ex
        Finally
            ' Readers are closed only if they were opened. The commands are disposed in every
            ' case, because all of them were created before the Try.
            If objDRAbstract IsNot Nothing Then objDRAbstract.Close()
            If objDRAbstract_2 IsNot Nothing Then objDRAbstract_2.Close()
            If objDRAbstract_3 IsNot Nothing Then objDRAbstract_3.Close()
            If objDRAbstract_4 IsNot Nothing Then objDRAbstract_4.Close()
            If objDRAbstract_5 IsNot Nothing Then objDRAbstract_5.Close()
            If objDRAbstract_6 IsNot Nothing Then objDRAbstract_6.Close()
            objCmdAbstract.Dispose()
            objCmdAbstract_2.Dispose()
            objCmdAbstract_3.Dispose()
            objCmdAbstract_4.Dispose()
            objCmdAbstract_5.Dispose()
            objCmdAbstract_6.Dispose()

        End Try


    End Sub

    ''' <summary>
    ''' This method populates a dataset with information about an Audit.  This method replaces 'GetAuditRecords'
    ''' </summary>
    ''' <param name="lAbsRefID">ID of Audit to retrieve</param>
    ''' <param name="objAbstract">Datarow containing information about the Abstract</param>
    ''' <param name="objAudit">Datarow containing information about the Audit</param>
    ''' <param name="objAuditComment">Datarow containing information about the Audit Comment</param>
    ''' <param name="objReconcileComment">Datarow containing information about the Recon Comment</param>
    ''' <param name="objClassification">Datarow containing information about the Audit Classification</param>
    ''' <param name="objDiscrepancy">Datarow containing information about the Audit Discrepancy</param>
    ''' <param name="objType">Datarow containing information about the Audit Type</param>
    ''' <param name="objAuditError">Datarow containing information about the Audit Error</param>
    Public Sub GetAuditForDelimitedExport(ByVal lAbsRefID As Long,
                                          ByVal sFields As String,
                                          ByVal sAuditFields As String,
                                          ByVal objEDT As DataTable,
                                          ByVal objEDTC As DataTable,
                                          ByRef objAbstract As DataRow,
                                          ByRef objAudit As DataRow,
                                          ByRef objAuditComment As DataRow,
                                          ByRef objReconcileComment As DataRow,
                                          ByRef objClassification As DataRow,
                                          ByRef objDiscrepancy As DataRow,
                                          ByRef objType As DataRow,
                                          ByRef objAuditError As DataRow)
        ' Unlike GetAbstractForDelimitedExport, each of the eight output rows is filled on its
        ' own. A source with no row for lAbsRefID leaves its own DataRow untouched while the
        ' others are still filled.
        Dim iRowIndex As Integer
        Dim sValue As String
        Dim sFieldName As String

        ' sFields is placed directly in front of "Abstracts.AbsRefID as AbsRefID1", so it must be
        ' empty or end with a comma. For example, sFields = "ColA, ColB, " and lAbsRefID = 7 give
        ' "SELECT ColA, ColB, Abstracts.AbsRefID as AbsRefID1 FROM Abstracts, Abstracts_2, ... AND
        ' Abstracts.AbsRefID = 7". The WHERE conditions join the five tables on AbsRefID, so a row
        ' comes back only when all five hold the record.
        Dim objCmdAbstract As New OleDbCommand(String.Format("SELECT {0} Abstracts.AbsRefID as AbsRefID1 " & _
                                                            "FROM Abstracts, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5 " & _
                                                            "WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND " & _
                                                            "Abstracts.AbsRefID = Abstracts_3.AbsRefID AND " & _
                                                            "Abstracts.AbsRefID = Abstracts_4.AbsRefID AND " & _
                                                            "Abstracts.AbsRefID = Abstracts_5.AbsRefID AND " & _
                                                            "Abstracts.AbsRefID = {1}", _
                                                            sFields, lAbsRefID), _conAbsPlus)
        ' The same sFields list is used against the Audit tables, so each name in it must resolve
        ' as a column of both table sets. The audit row is later filled from objEDT, the same list
        ' used for the abstract row.
        Dim objCmdAudit As New OleDbCommand(String.Format("SELECT {0} Audit.AbsRefID as AbsRefID1 " & _
                                                            "FROM Audit, Audit_2, Audit_3, Audit_4, Audit_5 " & _
                                                            "WHERE Audit.AbsRefID = Audit_2.AbsRefID AND " & _
                                                            "Audit.AbsRefID = Audit_3.AbsRefID AND " & _
                                                            "Audit.AbsRefID = Audit_4.AbsRefID AND " & _
                                                            "Audit.AbsRefID = Audit_5.AbsRefID AND " & _
                                                            "Audit.AbsRefID = {1}", _
                                                            sFields, lAbsRefID), _conAbsPlus)
        ' The six audit-related queries share sAuditFields, so each of their table sets must offer
        ' those columns. Their rows are filled from objEDTC.
        Dim objCmdAuditComment As New OleDbCommand(String.Format("SELECT {0} AuditorComments.AbsRefID as AbsRefID1 " & _
                                                            "FROM AuditorComments, AuditorComments_2, AuditorComments_3, AuditorComments_4, AuditorComments_5 " & _
                                                            "WHERE AuditorComments.AbsRefID = AuditorComments_2.AbsRefID AND " & _
                                                            "AuditorComments.AbsRefID = AuditorComments_3.AbsRefID AND " & _
                                                            "AuditorComments.AbsRefID = AuditorComments_4.AbsRefID AND " & _
                                                            "AuditorComments.AbsRefID = AuditorComments_5.AbsRefID AND " & _
                                                            "AuditorComments.AbsRefID = {1}", _
                                                            sAuditFields, lAbsRefID), _conAbsPlus)
        Dim objCmdClassification As New OleDbCommand(String.Format("SELECT {0} Classifications.AbsRefID as AbsRefID1 " & _
                                                            "FROM Classifications, Classifications_2, Classifications_3, Classifications_4, Classifications_5 " & _
                                                            "WHERE Classifications.AbsRefID = Classifications_2.AbsRefID AND " & _
                                                            "Classifications.AbsRefID = Classifications_3.AbsRefID AND " & _
                                                            "Classifications.AbsRefID = Classifications_4.AbsRefID AND " & _
                                                            "Classifications.AbsRefID = Classifications_5.AbsRefID AND " & _
                                                            "Classifications.AbsRefID = {1}", _
                                                            sAuditFields, lAbsRefID), _conAbsPlus)
        Dim objCmdDiscrepancy As New OleDbCommand(String.Format("SELECT {0} Discrepancys.AbsRefID as AbsRefID1 " & _
                                                            "FROM Discrepancys, Discrepancys_2, Discrepancys_3, Discrepancys_4, Discrepancys_5 " & _
                                                            "WHERE Discrepancys.AbsRefID = Discrepancys_2.AbsRefID AND " & _
                                                            "Discrepancys.AbsRefID = Discrepancys_3.AbsRefID AND " & _
                                                            "Discrepancys.AbsRefID = Discrepancys_4.AbsRefID AND " & _
                                                            "Discrepancys.AbsRefID = Discrepancys_5.AbsRefID AND " & _
                                                            " Discrepancys.AbsRefID = {1}", _
                                                            sAuditFields, lAbsRefID), _conAbsPlus)
        Dim objCmdReconCommnet As New OleDbCommand(String.Format("SELECT {0} Reconcile_Comments.AbsRefID as AbsRefID1 " & _
                                                                 "FROM Reconcile_Comments, Reconcile_Comments_2, Reconcile_Comments_3, Reconcile_Comments_4, Reconcile_Comments_5 " & _
                                                                 "WHERE Reconcile_Comments.AbsRefID =  Reconcile_Comments_2.AbsRefID AND " & _
                                                                 "Reconcile_Comments.AbsRefID = Reconcile_Comments_3.AbsRefID AND " & _
                                                                 "Reconcile_Comments.AbsRefID = Reconcile_Comments_4.AbsRefID AND " & _
                                                                 "Reconcile_Comments.AbsRefID = Reconcile_Comments_5.AbsRefID AND " & _
                                                                 "Reconcile_Comments.AbsRefID = {1}", _
                                                                 sAuditFields, lAbsRefID), _conAbsPlus)
        Dim objCmdType As New OleDbCommand(String.Format("SELECT {0} Types.AbsRefID as AbsRefID1 " & _
                                                         "FROM Types, Types_2, Types_3, Types_4, Types_5 " & _
                                                         "WHERE Types.AbsRefID = Types_2.AbsRefID AND " & _
                                                         "Types.AbsRefID = Types_3.AbsRefID AND " & _
                                                         "Types.AbsRefID = Types_4.AbsRefID AND " & _
                                                         "Types.AbsRefID = Types_5.AbsRefID AND " & _
                                                         "Types.AbsRefID = {1}", _
                                                         sAuditFields, lAbsRefID), _conAbsPlus)
        Dim objCmdAuditError As New OleDbCommand(String.Format("SELECT {0} AuditErrors.AbsRefID as AbsRefID1 " & _
                                                               "FROM AuditErrors, AuditErrors_2, AuditErrors_3, AuditErrors_4, AuditErrors_5 " & _
                                                               "WHERE AuditErrors.AbsRefID = AuditErrors_2.AbsRefID AND " & _
                                                               "AuditErrors.AbsRefID = AuditErrors_3.AbsRefID AND " & _
                                                               "AuditErrors.AbsRefID = AuditErrors_4.AbsRefID AND " & _
                                                               "AuditErrors.AbsRefID = AuditErrors_5.AbsRefID AND " & _
                                                               "AuditErrors.AbsRefID = {1}", _
                                                               sAuditFields, lAbsRefID), _conAbsPlus)

        ' These readers are also opened inside the Try, so a failure while opening one is
        ' logged by the Catch.
        Dim objDRAbstract As OleDbDataReader = Nothing
        Dim objDRAudit As OleDbDataReader = Nothing
        Dim objDRAuditComment As OleDbDataReader = Nothing
        Dim objDRClassification As OleDbDataReader = Nothing
        Dim objDRDiscrepancy As OleDbDataReader = Nothing
        Dim objDRReconComment As OleDbDataReader = Nothing
        Dim objDRTYpe As OleDbDataReader = Nothing
        Dim objDRAuditError As OleDbDataReader = Nothing

        Try
            ' All eight readers are opened before any row is read, so all of them stay open
            ' together on _conAbsPlus. A failure opening one leaves the later variables Nothing,
            ' which the Finally checks.
            objDRAbstract = objCmdAbstract.ExecuteReader()
            objDRAudit = objCmdAudit.ExecuteReader()
            objDRAuditComment = objCmdAuditComment.ExecuteReader()
            objDRClassification = objCmdClassification.ExecuteReader()
            objDRDiscrepancy = objCmdDiscrepancy.ExecuteReader()
            objDRReconComment = objCmdReconCommnet.ExecuteReader()
            objDRTYpe = objCmdType.ExecuteReader()
            objDRAuditError = objCmdAuditError.ExecuteReader()
            'Retrieve the abstract record and pass it back in a DataRow class
            If objDRAbstract.Read Then
                'Loop through EDITS datatable
                For iRowIndex = 0 To objEDT.Rows.Count - 1
                    sFieldName = CStr(objEDT.Rows(iRowIndex).Item("FieldName"))

                    ' Each query returns the key only under the alias AbsRefID1, because each of
                    ' the five joined tables has its own AbsRefID column. A FieldName of
                    ' "AbsRefID" in any letter case (String.Compare with ignoreCase True), for
                    ' example "absrefid", is therefore read from AbsRefID1.
                    If String.Compare(sFieldName, "AbsRefID", True) = 0 Then
                        sValue = IIf(IsDBNull(objDRAbstract("AbsRefID1")) = True, String.Empty, objDRAbstract("AbsRefID1"))
                    Else
                        ' Other names are looked up by bare column name, which must match how the
                        ' field comes out of the sFields list. A name the reader lacks throws
                        ' IndexOutOfRangeException into the Catch.
                        sValue = IIf(IsDBNull(objDRAbstract(sFieldName)) = True, String.Empty, objDRAbstract(sFieldName))
                    End If

                    ' The date conversion is applied only to the abstract and audit rows. The rows
                    ' driven by objEDTC below copy their values unchanged.
                    Select Case sFieldName.ToUpper
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If sValue <> String.Empty Then
                                sValue = ConvertDateFormatToNAACCRFormat(sValue)
                            End If
                    End Select
                    ' objAbstract needs a column for each objEDT FieldName, including AbsRefID if
                    ' it is listed. Unlike the first method, the key is not written separately
                    ' after the loop.
                    objAbstract(sFieldName) = sValue
                Next
            End If

            'Retrieve the Audit record and pass it back in a DataRow class
            If objDRAudit.Read Then
                'Loop through EDITS datatable
                For iRowIndex = 0 To objEDT.Rows.Count - 1
                    sFieldName = CStr(objEDT.Rows(iRowIndex).Item("FieldName"))

                    ' This is the same AbsRefID-to-AbsRefID1 mapping, applied to the Audit reader.
                    ' Because the audit row also uses objEDT, objAudit needs the same columns as
                    ' objAbstract.
                    If String.Compare(sFieldName, "AbsRefID", True) = 0 Then
                        sValue = IIf(IsDBNull(objDRAudit("AbsRefID1")) = True, String.Empty, objDRAudit("AbsRefID1"))
                    Else
                        sValue = IIf(IsDBNull(objDRAudit(sFieldName)) = True, String.Empty, objDRAudit(sFieldName))
                    End If

                    Select Case sFieldName.ToUpper
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If sValue <> String.Empty Then
                                sValue = ConvertDateFormatToNAACCRFormat(sValue)
                            End If
                    End Select
                    objAudit(sFieldName) = sValue
                Next
            End If

            'Retrieve the AuditorComment record and pass it back in a DataRow class
            If objDRAuditComment.Read Then
                'Loop through the EDTC data table
                For iRowIndex = 0 To objEDTC.Rows.Count - 1
                    ' From here on objEDTC drives every table. The same field list and the same
                    ' AbsRefID mapping are applied to each of the six audit-related readers, with
                    ' no date conversion.
                    sFieldName = CStr(objEDTC.Rows(iRowIndex).Item("FieldName"))

                    If String.Compare(sFieldName, "AbsRefID", True) = 0 Then
                        sValue = IIf(IsDBNull(objDRAuditComment("AbsRefID1")) = True, String.Empty, objDRAuditComment("AbsRefID1"))
                    Else
                        sValue = IIf(IsDBNull(objDRAuditComment(sFieldName)) = True, String.Empty, objDRAuditComment(sFieldName))
                    End If

                    ' DBNull becomes String.Empty, and the value is stored as a string whatever
                    ' the source column type.
                    objAuditComment(sFieldName) = sValue
                Next
            End If

            'Retrieve the Classification record and pass it back in a DataRow class
            If objDRClassification.Read Then
                'Loop through the EDTC data table
                For iRowIndex = 0 To objEDTC.Rows.Count - 1
                    ' Only the first joined Classifications row is read; any further rows the
                    ' query returns are ignored.
                    sFieldName = CStr(objEDTC.Rows(iRowIndex).Item("FieldName"))

                    If String.Compare(sFieldName, "AbsRefID", True) = 0 Then
                        sValue = IIf(IsDBNull(objDRClassification("AbsRefID1")) = True, String.Empty, objDRClassification("AbsRefID1"))
                    Else
                        sValue = IIf(IsDBNull(objDRClassification(sFieldName)) = True, String.Empty, objDRClassification(sFieldName))
                    End If

                    objClassification(sFieldName) = sValue
                Next
            End If

            'Retrieve the Discrepancy record and pass it back in a DataRow class
            If objDRDiscrepancy.Read Then
                'Loop through the EDTC data table
                For iRowIndex = 0 To objEDTC.Rows.Count - 1
                    sFieldName = CStr(objEDTC.Rows(iRowIndex).Item("FieldName"))

                    If String.Compare(sFieldName, "AbsRefID", True) = 0 Then
                        sValue = IIf(IsDBNull(objDRDiscrepancy("AbsRefID1")) = True, String.Empty, objDRDiscrepancy("AbsRefID1"))
                    Else
                        sValue = IIf(IsDBNull(objDRDiscrepancy(sFieldName)) = True, String.Empty, objDRDiscrepancy(sFieldName))
                    End If

                    objDiscrepancy(sFieldName) = sValue
                Next
            End If

            'Retrieve the Reconcile_Comments record and pass it back in a DataRow class
            If objDRReconComment.Read Then
                'Loop through the EDTC data table
                For iRowIndex = 0 To objEDTC.Rows.Count - 1
                    sFieldName = CStr(objEDTC.Rows(iRowIndex).Item("FieldName"))

                    If String.Compare(sFieldName, "AbsRefID", True) = 0 Then
                        sValue = IIf(IsDBNull(objDRReconComment("AbsRefID1")) = True, String.Empty, objDRReconComment("AbsRefID1"))
                    Else
                        sValue = IIf(IsDBNull(objDRReconComment(sFieldName)) = True, String.Empty, objDRReconComment(sFieldName))
                    End If

                    ' The order in which the eight rows are filled does not matter, because each
                    ' block uses only its own reader and its own output row.
                    objReconcileComment(sFieldName) = sValue
                Next
            End If

            'Retrieve the Type record and pass it back in a DataRow class
            If objDRTYpe.Read Then
                'Loop through the EDTC data table
                For iRowIndex = 0 To objEDTC.Rows.Count - 1
                    sFieldName = CStr(objEDTC.Rows(iRowIndex).Item("FieldName"))

                    If String.Compare(sFieldName, "AbsRefID", True) = 0 Then
                        sValue = IIf(IsDBNull(objDRTYpe("AbsRefID1")) = True, String.Empty, objDRTYpe("AbsRefID1"))
                    Else
                        sValue = IIf(IsDBNull(objDRTYpe(sFieldName)) = True, String.Empty, objDRTYpe(sFieldName))
                    End If

                    objType(sFieldName) = sValue
                Next
            End If

            'Retrieve the AuditError record and pass it back in a DataRow class
            If objDRAuditError.Read Then
                'Loop through the EDTC data table
                For iRowIndex = 0 To objEDTC.Rows.Count - 1
                    sFieldName = CStr(objEDTC.Rows(iRowIndex).Item("FieldName"))

                    If String.Compare(sFieldName, "AbsRefID", True) = 0 Then
                        sValue = IIf(IsDBNull(objDRAuditError("AbsRefID1")) = True, String.Empty, objDRAuditError("AbsRefID1"))
                    Else
                        sValue = IIf(IsDBNull(objDRAuditError(sFieldName)) = True, String.Empty, objDRAuditError(sFieldName))
                    End If

                    ' This is the last of the eight blocks; after it the Finally closes every
                    ' reader.
                    objAuditError(sFieldName) = sValue
                Next
            End If

        Catch ex As Exception
            ' The error is logged under this method's name with only the message and then
            ' rethrown. The Finally still runs, so no reader is left open.
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.GetAuditForDelimitedExport", ex.Message, True)
            Throw ex
        Finally
            ' Readers are closed before the commands are disposed. Readers left Nothing by an
            ' early failure are skipped.
            If objDRAbstract IsNot Nothing Then objDRAbstract.Close()
            If objDRAudit IsNot Nothing Then objDRAudit.Close()
            If objDRAuditComment IsNot Nothing Then objDRAuditComment.Close()
            If objDRClassification IsNot Nothing Then objDRClassification.Close()
            If objDRDiscrepancy IsNot Nothing Then objDRDiscrepancy.Close()
            If objDRReconComment IsNot Nothing Then objDRReconComment.Close()
            If objDRTYpe IsNot Nothing Then objDRTYpe.Close()
            If objDRAuditError IsNot Nothing Then objDRAuditError.Close()
            ' The commands were all created before the Try, so they are disposed unconditionally.
            objCmdAbstract.Dispose()
            objCmdAudit.Dispose()
            objCmdAuditComment.Dispose()
            objCmdClassification.Dispose()
            objCmdDiscrepancy.Dispose()
            objCmdReconCommnet.Dispose()
            objCmdType.Dispose()
            objCmdAuditError.Dispose()

        End Try


    End Sub

#End Region

#End Region

End Class
