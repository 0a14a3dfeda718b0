' Creates abstract records across the five tables Abstracts and Abstracts_2 through Abstracts_5,
' each method inside one OleDb transaction on _conAbsPlus. SaveImportedAuditAbstract builds one
' new row per table from a buffer of field descriptors, routes each value by its table code, then
' adds defaults and site recodes before inserting. CopyAbstract clones selected columns of an
' existing abstract's rows in every table under a new id. Both take the next id from the counter
' table AbsBaseID by reading BaseID and adding one, and both update that counter inside the same
' transaction as the inserts, so a failure rolls back the id as well. On failure each logs, shows
' a warning box and returns False or 0.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Data.OleDb
Imports AbstractPlus.InterOp
Imports AbstractPlus.Logger
Imports AbstractPlus.Entities

Partial Public Class DBManager

    ''' <summary>
    ''' Returns True only after all five inserts and the counter update commit. An iAuditAbsRefID of
    ''' 0 is replaced by the newly allocated id.
    ''' </summary>
    Public Function SaveImportedAuditAbstract(ByVal objBuffer As System.Data.DataTable, ByVal iAuditAbsRefID As Integer) As Boolean

        Dim iRow As Integer
        Dim sValue As String
        Dim iTableRef As Integer
        Dim sFieldName As String
        Dim lAbsRefID As Long

        Dim sFirstName As String = String.Empty
        Dim sLastName As String = String.Empty
        Dim sHistologyICDO3 As String = String.Empty
        Dim sHistologyICDO2 As String = String.Empty
        Dim sSite As String = String.Empty


        ' Every command and adapter below is enlisted in this transaction, because OleDb refuses
        ' to run a command on a connection that has a pending transaction unless the command
        ' carries it.
        Dim otn As OleDbTransaction = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)
        ' WHERE 1=2 matches no rows, so Fill only loads each table's schema; the empty tables
        ' supply NewRow and let the command builders generate INSERT statements.
        Dim Abs As New OleDbDataAdapter("SELECT * FROM Abstracts WHERE 1=2", _conAbsPlus)
        Dim Abs_2 As New OleDbDataAdapter("SELECT * FROM Abstracts_2 WHERE 1=2", _conAbsPlus)
        Dim Abs_3 As New OleDbDataAdapter("SELECT * FROM Abstracts_3 WHERE 1=2", _conAbsPlus)
        Dim Abs_4 As New OleDbDataAdapter("SELECT * FROM Abstracts_4 WHERE 1=2", _conAbsPlus)
        Dim Abs_5 As New OleDbDataAdapter("SELECT * FROM Abstracts_5 WHERE 1=2", _conAbsPlus)
        Dim cbABS As New OleDbCommandBuilder(Abs)
        Dim cbABS_2 As New OleDbCommandBuilder(Abs_2)
        Dim cbABS_3 As New OleDbCommandBuilder(Abs_3)
        Dim cbABS_4 As New OleDbCommandBuilder(Abs_4)
        Dim cbABS_5 As New OleDbCommandBuilder(Abs_5)

        Dim dtAbs As New DataTable, dtAbs_2 As New DataTable, dtAbs_3 As New DataTable, dtAbs_4 As New DataTable, dtAbs_5 As New DataTable
        Dim drAbs As DataRow, drAbs_2 As DataRow, drAbs_3 As DataRow, drAbs_4 As DataRow, drAbs_5 As DataRow

        Dim oleCmdGet As New OleDbCommand("SELECT BaseID FROM AbsBaseID", _conAbsPlus, otn)

        Try
            ' Reads the current counter; the new id is one more, e.g. BaseID 500 gives 501, which
            ' is written back immediately.
            lAbsRefID = CType(oleCmdGet.ExecuteScalar, Long)
            lAbsRefID += 1
            oleCmdGet.CommandText = String.Format("UPDATE AbsBaseID SET BaseID = {0}", lAbsRefID)
            oleCmdGet.ExecuteNonQuery()
            oleCmdGet.Dispose()

            ' A zero audit reference makes the new abstract refer to itself.
            If iAuditAbsRefID = 0 Then iAuditAbsRefID = CInt(lAbsRefID)

            'Create abstract rows
            Abs.SelectCommand.Transaction = otn
            Abs_2.SelectCommand.Transaction = otn
            Abs_3.SelectCommand.Transaction = otn
            Abs_4.SelectCommand.Transaction = otn
            Abs_5.SelectCommand.Transaction = otn
            ' GetInsertCommand makes each builder generate its INSERT now, so the transaction can
            ' be attached before Update runs it.
            cbABS.GetInsertCommand.Transaction = otn
            cbABS_2.GetInsertCommand.Transaction = otn
            cbABS_3.GetInsertCommand.Transaction = otn
            cbABS_4.GetInsertCommand.Transaction = otn
            cbABS_5.GetInsertCommand.Transaction = otn

            Abs.Fill(dtAbs)
            Abs_2.Fill(dtAbs_2)
            Abs_3.Fill(dtAbs_3)
            Abs_4.Fill(dtAbs_4)
            Abs_5.Fill(dtAbs_5)

            drAbs = dtAbs.NewRow
            drAbs_2 = dtAbs_2.NewRow
            drAbs_3 = dtAbs_3.NewRow
            drAbs_4 = dtAbs_4.NewRow
            drAbs_5 = dtAbs_5.NewRow

            drAbs.BeginEdit()
            drAbs_2.BeginEdit()
            drAbs_3.BeginEdit()
            drAbs_4.BeginEdit()
            drAbs_5.BeginEdit()

            ' Each buffer row describes one field: FieldName, FieldAbstractTable (target table
            ' code), FieldValue, FieldJustify and FieldLength.
            For iRow = 0 To objBuffer.Rows.Count - 1

                'Get Field Properties from COE rows
                sFieldName = objBuffer.Rows(iRow)("FieldName").ToString.ToUpper
                iTableRef = CInt(objBuffer.Rows(iRow)("FieldAbstractTable"))
                ' A null FieldValue becomes an empty string, so later trimming and padding never
                ' see DBNull.
                sValue = CStr(IIf(IsDBNull(objBuffer.Rows(iRow)("FieldValue")) = True, String.Empty, objBuffer.Rows(iRow)("FieldValue")))
                If IsDBNull(objBuffer.Rows(iRow)("FieldJustify")) = False Then
                    If objBuffer.Rows(iRow)("FieldJustify") = "R" Then
                        ' Justify "R" left-pads with spaces to FieldLength, e.g. "42" with length
                        ' 5 becomes "   42". A trimmed value longer than FieldLength gives Space a
                        ' negative count, which throws and rolls the whole save back.
                        sValue = Space(CInt(objBuffer.Rows(iRow)("FieldLength") - sValue.Trim.Length)) + sValue.Trim
                    End If

                    ' Justify "Y" left-pads non-empty values with zeros, e.g. "42" with length 5
                    ' becomes "00042"; empty values stay empty.
                    If objBuffer.Rows(iRow)("FieldJustify") = "Y" AndAlso sValue.Trim.Length > 0 Then
                        sValue = StrDup(CInt(objBuffer.Rows(iRow)("FieldLength") - sValue.Trim.Length), "0") + sValue.Trim
                    End If
                End If

                Select Case sFieldName.ToUpper
                    Case "FIRSTNAME"
                        ' First and last names are taken from the raw FieldValue, not the padded
                        ' sValue, for building NameX later.
                        sFirstName = objBuffer.Rows(iRow)("FieldValue").ToString
                    Case "LASTNAME"
                        sLastName = objBuffer.Rows(iRow)("FieldValue").ToString
                    Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                        ' Reformats a yyyyMMdd value to MM/dd/yyyy before table routing, so the
                        ' reformatted text is what gets stored. A non-empty value shorter than 8
                        ' characters makes Substring throw.
                        If sValue <> String.Empty Then sValue = String.Format("{0}/{1}/{2}", sValue.Substring(4, 2), sValue.Substring(6, 2), sValue.Substring(0, 4))
                End Select

                ' Codes 1, 2, 4, 8 and 16 route the value to Abstracts, Abstracts_2, _3, _4 and
                ' _5; code 31 writes the new id into the named column of all five rows. Any other
                ' code is ignored.
                Select Case iTableRef
                    Case 1
                        ' Histology and primary site are captured for the Recodes computation
                        ' after the loop.
                        If sFieldName = "HISTTYPEICDO3" Then sHistologyICDO3 = sValue
                        If sFieldName = "HISTTYPEICDO2" Then sHistologyICDO2 = sValue
                        If sFieldName = "PSITE" Then sSite = sValue
                        If sFieldName = "DTCASECOMP" Then drAbs(sFieldName) = sValue.TrimEnd(" "c)
                        If sFieldName = "DTCASECOMP" Then drAbs("Completed") = "0"
                        ' Fields whose name contains PROJECT are stored as integers, an empty
                        ' value becoming 0; a non-numeric value makes CInt throw and the save
                        ' rolls back.
                        If sFieldName.IndexOf("PROJECT") >= 0 And sValue.Trim = String.Empty Then
                            drAbs(sFieldName) = 0
                        ElseIf sFieldName.IndexOf("PROJECT") >= 0 Then
                            drAbs(sFieldName) = CInt(sValue)
                        Else
                            drAbs(sFieldName) = sValue.TrimEnd(" "c)
                        End If
                    Case 2
                        ' Every table-2 value is stored; the CSSSF1 to CSSSF25 fields also reset
                        ' their matching Flag column to 0.
                        drAbs_2(sFieldName) = sValue.TrimEnd(" "c)
                        Select Case sFieldName.ToUpper
                            Case "CSSSF1" : drAbs_2("CSSSF1Flag") = 0
                            Case "CSSSF2" : drAbs_2("CSSSF2Flag") = 0
                            Case "CSSSF3" : drAbs_2("CSSSF3Flag") = 0
                            Case "CSSSF4" : drAbs_2("CSSSF4Flag") = 0
                            Case "CSSSF5" : drAbs_2("CSSSF5Flag") = 0
                            Case "CSSSF6" : drAbs_2("CSSSF6Flag") = 0
                            Case "CSSSF7" : drAbs_2("CSSSF7Flag") = 0
                            Case "CSSSF8" : drAbs_2("CSSSF8Flag") = 0
                            Case "CSSSF9" : drAbs_2("CSSSF9Flag") = 0
                            Case "CSSSF10" : drAbs_2("CSSSF10Flag") = 0
                            Case "CSSSF11" : drAbs_2("CSSSF11Flag") = 0
                            Case "CSSSF12" : drAbs_2("CSSSF12Flag") = 0
                            Case "CSSSF13" : drAbs_2("CSSSF13Flag") = 0
                            Case "CSSSF14" : drAbs_2("CSSSF14Flag") = 0
                            Case "CSSSF15" : drAbs_2("CSSSF15Flag") = 0
                            Case "CSSSF16" : drAbs_2("CSSSF16Flag") = 0
                            Case "CSSSF17" : drAbs_2("CSSSF17Flag") = 0
                            Case "CSSSF18" : drAbs_2("CSSSF18Flag") = 0
                            Case "CSSSF19" : drAbs_2("CSSSF19Flag") = 0
                            Case "CSSSF20" : drAbs_2("CSSSF20Flag") = 0
                            Case "CSSSF21" : drAbs_2("CSSSF21Flag") = 0
                            Case "CSSSF22" : drAbs_2("CSSSF22Flag") = 0
                            Case "CSSSF23" : drAbs_2("CSSSF23Flag") = 0
                            Case "CSSSF24" : drAbs_2("CSSSF24Flag") = 0
                            Case "CSSSF25" : drAbs_2("CSSSF25Flag") = 0
                        End Select
                    Case 4
                        If sFieldName = "DATELASTCHGD" Then drAbs_3("DateLastChgd") = sValue.TrimEnd(" "c)
                        drAbs_3(sFieldName) = sValue.TrimEnd(" "c)
                    Case 8
                        drAbs_4(sFieldName) = sValue.TrimEnd(" "c)
                    Case 16
                        drAbs_5(sFieldName) = sValue.TrimEnd(" "c)
                    Case 31
                        ' Puts the new id in the key column so the five rows share one key.
                        drAbs(sFieldName) = lAbsRefID
                        drAbs_2(sFieldName) = lAbsRefID
                        drAbs_3(sFieldName) = lAbsRefID
                        drAbs_4(sFieldName) = lAbsRefID
                        drAbs_5(sFieldName) = lAbsRefID
                End Select
            Next

            ' These defaults are set after the loop, so they override any buffer values for the
            ' same columns, e.g. an imported DateCreated is replaced by the current time.
            drAbs("CaseFound") = "0"
            drAbs("CaseSource") = String.Empty
            drAbs("CountAsNotReported") = 1
            drAbs("Completed") = "0"
            ' NameX is "Last, First"; with both names empty it becomes ", ".
            drAbs("NameX") = String.Format("{0}, {1}", sLastName, sFirstName)
            drAbs("DateCreated") = Date.Now
            drAbs("AuditAbsRefID") = iAuditAbsRefID

            If App.AutoFillVendor = True Then
                drAbs_2("VendorName") = "AP " & String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)
            End If

            'Compute Aggregate Sites
            Dim hr As New Recodes With {.HistologyICDO3 = sHistologyICDO3, .HistologyICDO2 = sHistologyICDO2, .Site = sSite}
            ' The three recode columns are filled from the histology and site values captured in
            ' the loop.
            hr.Compute()
            drAbs("grpSite3") = hr.Recode
            drAbs("grpSite2") = hr.SubAggregateRecode
            drAbs("grpSite1") = hr.AggregateRecode

            ' Edits end before the rows are added, and each table receives exactly one added row,
            ' so each Update issues a single INSERT.
            drAbs.EndEdit()
            drAbs_2.EndEdit()
            drAbs_3.EndEdit()
            drAbs_4.EndEdit()
            drAbs_5.EndEdit()

            dtAbs.Rows.Add(drAbs)
            dtAbs_2.Rows.Add(drAbs_2)
            dtAbs_3.Rows.Add(drAbs_3)
            dtAbs_4.Rows.Add(drAbs_4)
            dtAbs_5.Rows.Add(drAbs_5)

            ' Abstracts is inserted first; nothing is committed until all five inserts succeed.
            Abs.Update(dtAbs)
            Abs_2.Update(dtAbs_2)
            Abs_3.Update(dtAbs_3)
            Abs_4.Update(dtAbs_4)
            Abs_5.Update(dtAbs_5)

            otn.Commit()

            Return True

        Catch excError As Exception
            ' Rolling back also undoes the counter increment, so the id is not consumed by a
            ' failed save.
            otn.Rollback()
            Log.Write("Problem occured in DBManager.SaveImportedAuditAbstract", excError.Message, True)
            MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Finally
            ' Tables and adapters are disposed on both the success and failure paths.
            dtAbs.Dispose()
            dtAbs_2.Dispose()
            dtAbs_3.Dispose()
            dtAbs_4.Dispose()
            dtAbs_5.Dispose()
            Abs.Dispose()
            Abs_2.Dispose()
            Abs_3.Dispose()
            Abs_4.Dispose()
            Abs_5.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Copy an Abstract
    ''' </summary>
    ''' <remarks>Use for Data Review Extend on a completed case or in the case of a similar case for the next tumor</remarks>
    Public Function CopyAbstract(ByVal AbsRefID As Long, ByVal UserID As String) As Long

        ' Returns the new id after commit, or 0 on failure. Only the columns named in each SELECT
        ' are copied; the rest of the new rows take whatever the database supplies. The new id is
        ' BaseID plus one, and the counter is written back only after all five inserts.
        Dim newAbsRefID As Long
        Dim dtAbs As New DataTable
        Dim drAbs, drNew As DataRow
        Dim iColumn As Integer
        Dim ocb As OleDbCommandBuilder
        Dim otn As OleDbTransaction = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)

        Dim oleCmdGet As New OleDbCommand("SELECT baseid FROM AbsBaseID", _conAbsPlus, otn)
        newAbsRefID = CLng(oleCmdGet.ExecuteScalar)
        newAbsRefID += 1

        ' The source id is formatted into the SQL; from Abstracts only identity, demographic and
        ' tracking columns are selected, so clinical fields are not carried over.
        Dim oda As New OleDbDataAdapter(String.Format("SELECT AbsRefID, NameX, DxCounty, Marital, Race1, Race2, Race3, Race4, Race5, RaceCodSysCur, RaceCodSysOrg, " &
                                                            "Hispanic, Sex, BirthDate, BPCode, RuralUrbanCon1993, RuralUrbanCon2003, [Alias], FirstName, LastName, MaidName, " &
                                                            "MiddleName, SpouseName, NameSuffix, MedRecNum, SocSec, Phone, RepHosp, datecreated, completed, abstractor " &
                                                            "FROM Abstracts WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus)

        oda.SelectCommand.Transaction = otn
        ocb = New OleDbCommandBuilder(oda)
        ocb.GetUpdateCommand.Transaction = otn

        Try
            oda.Fill(dtAbs)
            ' If the source id does not exist, Rows(0) throws, the transaction rolls back and 0 is
            ' returned.
            drAbs = dtAbs.Rows(0)
            drNew = dtAbs.NewRow
            drNew.BeginEdit()

            ' The new row belongs to the same table, so copying by column index lines up each
            ' value.
            For iColumn = 0 To drAbs.Table.Columns.Count - 1
                drNew(iColumn) = drAbs(iColumn)
            Next

            ' The copy gets the new key, the current time, an incomplete status and the given user
            ' as abstractor.
            drNew("AbsRefID") = newAbsRefID
            drNew("DateCreated") = Date.Now
            drNew("Completed") = 0
            drNew("Abstractor") = UserID

            ' The source row stays Unchanged after Fill, so Update inserts only the added copy.
            dtAbs.Rows.Add(drNew)
            drNew.EndEdit()
            oda.Update(dtAbs)


            ' Clearing rows before the next Fill makes Rows(0) refer to the row just loaded from
            ' the next table.
            dtAbs.Rows.Clear()
            ' From Abstracts_2 the contact, occupation, address and follow-up columns are copied.
            oda = New OleDbDataAdapter(String.Format("SELECT AbsRefID, CompEthn,  CompEthnSrc, OccCen, OccSrc, IndCen, IndSrc, " &
                                                           "TxUsualOcc, TxUsualInd, OccIndCodSys, NHIA, IHSLink, NamePrefix, MilRecNumSfx, CurrNumAndSt, CurrSupp, " &
                                                           "CurrCity, CurrCounty,CurrCountry, CurrPostalZip, CurrState, DCStateFileNum, FupContName, " &
                                                           "FupContNumAndSt, FupContSupp, FupContCity, FupContState, FupContPostalZip, Latitude, " &
                                                           "Longitude FROM Abstracts_2 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus)
            oda.SelectCommand.Transaction = otn
            ocb = New OleDbCommandBuilder(oda)
            ocb.GetUpdateCommand.Transaction = otn

            oda.Fill(dtAbs)
            drAbs = dtAbs.Rows(0)
            drNew = dtAbs.NewRow
            drAbs.BeginEdit()

            For iColumn = 0 To drAbs.Table.Columns.Count - 1
                drNew(iColumn) = drAbs(iColumn)
            Next
            drNew("AbsRefID") = newAbsRefID
            dtAbs.Rows.Add(drNew)
            drNew.EndEdit()
            oda.Update(dtAbs)

            dtAbs.Rows.Clear()
            ' From Abstracts_3 the diagnosis address and census columns are copied.
            oda = New OleDbDataAdapter(String.Format("SELECT AbsRefID, DxCity, DxCountry, DxNumAndSt, DxPostalZip, DxState, DxSupp, CenBlockGrp708090, " &
                                                           "CenTract708090, CenCodSys708090, CenTractCer708090, CenBlockGrp2000, CenTract2000, CenTractCer2000, " &
                                                           "GISQuality  FROM Abstracts_3 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus)
            oda.SelectCommand.Transaction = otn
            ocb = New OleDbCommandBuilder(oda)
            ocb.GetUpdateCommand.Transaction = otn

            oda.Fill(dtAbs)
            drAbs = dtAbs.Rows(0)
            drNew = dtAbs.NewRow
            drAbs.BeginEdit()

            For iColumn = 0 To drAbs.Table.Columns.Count - 1
                drNew(iColumn) = drAbs(iColumn)
            Next
            drNew("AbsRefID") = newAbsRefID
            dtAbs.Rows.Add(drNew)
            drNew.EndEdit()
            oda.Update(dtAbs)

            dtAbs.Rows.Clear()
            ' Abstracts_4 and Abstracts_5 get key-only copies: only AbsRefID is selected, so the
            ' new rows carry just the new id.
            oda = New OleDbDataAdapter(String.Format("SELECT AbsRefID FROM Abstracts_4 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus)
            oda.SelectCommand.Transaction = otn
            ocb = New OleDbCommandBuilder(oda)
            ocb.GetUpdateCommand.Transaction = otn

            oda.Fill(dtAbs)
            drAbs = dtAbs.Rows(0)
            drNew = dtAbs.NewRow
            drAbs.BeginEdit()

            For iColumn = 0 To drAbs.Table.Columns.Count - 1
                drNew(iColumn) = drAbs(iColumn)
            Next
            drNew("AbsRefID") = newAbsRefID
            dtAbs.Rows.Add(drNew)
            drNew.EndEdit()
            oda.Update(dtAbs)

            dtAbs.Rows.Clear()
            oda = New OleDbDataAdapter(String.Format("SELECT AbsRefID FROM Abstracts_5 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus)
            oda.SelectCommand.Transaction = otn
            ocb = New OleDbCommandBuilder(oda)
            ocb.GetUpdateCommand.Transaction = otn

            oda.Fill(dtAbs)
            drAbs = dtAbs.Rows(0)
            drNew = dtAbs.NewRow
            drAbs.BeginEdit()

            For iColumn = 0 To drAbs.Table.Columns.Count - 1
                drNew(iColumn) = drAbs(iColumn)
            Next
            drNew("AbsRefID") = newAbsRefID
            dtAbs.Rows.Add(drNew)
            drNew.EndEdit()
            oda.Update(dtAbs)

            dtAbs.Rows.Clear()
            ' The counter is advanced last, inside the transaction, so a failed copy leaves BaseID
            ' unchanged.
            oleCmdGet.CommandText = String.Format("UPDATE absbaseid SET baseid = {0}", newAbsRefID)
            oleCmdGet.ExecuteNonQuery()

            otn.Commit()

            Return newAbsRefID

        Catch excError As Exception
            ' Undoes every insert made so far; the 0 return marks the copy as failed.
            otn.Rollback()
            Log.Write("Problem occured in DBManager.CopyAbstract", excError.Message, True)
            MessageBox.Show(My.Resources.CopyFailedMsg, My.Resources.CopyFailedTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return 0

        Finally
            ' Only the last adapter and builder are still referenced here; the earlier ones were
            ' replaced as each table was processed.
            dtAbs.Dispose()
            oda.Dispose()
            ocb.Dispose()
            oleCmdGet.Dispose()

        End Try

    End Function


End Class
