' Both methods create one new abstract record spread over six tables, Abstracts and Abstracts_2
' through Abstracts_6, inside one transaction on the shared _conAbsPlus connection. Each reads the
' AbsBaseID counter and adds one to get the new record's key, and writes the counter back inside
' the same transaction, so a rollback also restores it. SaveImportedAuditAbstract builds one row
' per table from a buffer of field descriptions. CopyAbstract clones chosen columns of an existing
' record's six rows under the new key. On an exception inside its Try, each rolls back, logs,
' shows a warning dialog and signals failure through its return value.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports AbstractPlus.Entities
Imports System.Linq

Partial Public Class DataManager

    ''' <summary>
    ''' Saves records abstracted from a received Abstract file. This is not UI/data entry <seealso cref="SaveRecord"/>
    ''' </summary>
    ''' <param name="objBuffer">Contains the records to be saved.</param>
    ''' <returns>True if successful otherwise false.</returns>
    ''' <remarks>This is used when the user extracts the Abstract file.</remarks>
    Public Function SaveImportedAuditAbstract(ByVal objBuffer As DataTable, ByVal iAuditAbsRefID As Integer) As Boolean

        ' Starts False and is set True only after Commit succeeds.
        Dim blnSuccess As Boolean
        Dim i As Integer
        Dim strOldValue As String
        Dim iTable As Integer
        Dim strFieldName As String
        Dim lngBaseID As Long

        ' These are gathered while the loop runs and used after it, for NameX and for the recode
        ' computation.
        Dim strFN As String = String.Empty
        Dim strLN As String = String.Empty
        Dim strAJC3 As String = String.Empty
        Dim strAJC2 As String = String.Empty
        Dim strPlantSite As String = String.Empty


        ' This call comes before the Try, so a failure to begin the transaction reaches the caller
        ' rather than the Catch block.
        Dim myTrans As OleDbTransaction = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)
        ' The WHERE 1=2 filter returns no rows but still returns the table's schema. Fill
        ' therefore yields an empty table with the right columns, and the command builder can
        ' derive an INSERT from it.
        Dim AbsAdapter As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM Abstracts WHERE 1=2", _conAbsPlus)
        Dim Abs2Adapter As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM Abstracts_2 WHERE 1=2", _conAbsPlus)
        Dim Abs3Adapter As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM Abstracts_3 WHERE 1=2", _conAbsPlus)
        Dim Abs4Adapter As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM Abstracts_4 WHERE 1=2", _conAbsPlus)
        Dim Abs5Adapter As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM Abstracts_5 WHERE 1=2", _conAbsPlus)
        Dim Abs6Adapter As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM Abstracts_6 WHERE 1=2", _conAbsPlus)

        Dim AbsCmdBldr As OleDbCommandBuilder = New OleDbCommandBuilder(AbsAdapter)
        Dim Abs2CmdBldr As OleDbCommandBuilder = New OleDbCommandBuilder(Abs2Adapter)
        Dim Abs3CmdBldr As OleDbCommandBuilder = New OleDbCommandBuilder(Abs3Adapter)
        Dim Abs4CmdBldr As OleDbCommandBuilder = New OleDbCommandBuilder(Abs4Adapter)
        Dim Abs5CmdBldr As OleDbCommandBuilder = New OleDbCommandBuilder(Abs5Adapter)
        Dim Abs6CmdBldr As OleDbCommandBuilder = New OleDbCommandBuilder(Abs6Adapter)

        Dim AbsTable As DataTable = New DataTable()
        Dim Abs2Table As DataTable = New DataTable()
        Dim Abs3Table As DataTable = New DataTable()
        Dim Abs4Table As DataTable = New DataTable()
        Dim Abs5Table As DataTable = New DataTable()
        Dim Abs6Table As DataTable = New DataTable()

        ' The command is enlisted in the transaction so the read and the update of the counter
        ' belong to the same unit of work.
        Dim GetBaseID As OleDbCommand = New OleDbCommand("SELECT BaseID FROM AbsBaseID", _conAbsPlus, myTrans)

        Try
            lngBaseID = GetBaseID.ExecuteScalar
            ' The stored counter is advanced and written back before any row is saved. For
            ' example, a stored 1041 becomes key 1042, and AbsBaseID now holds 1042. A rollback
            ' restores 1041.
            lngBaseID += 1

            GetBaseID.CommandText = String.Format("UPDATE AbsBaseID SET BaseID = {0}", lngBaseID)
            GetBaseID.ExecuteNonQuery()
            GetBaseID.Dispose()

            ' Zero means no reference was supplied, so the record refers to its own new key, for
            ' example 1042.
            If iAuditAbsRefID = 0 Then
                iAuditAbsRefID = lngBaseID
            End If

            ' Commands on a connection with a pending OleDb transaction must be enlisted in it, or
            ' they fail when run.
            AbsAdapter.SelectCommand.Transaction = myTrans
            Abs2Adapter.SelectCommand.Transaction = myTrans
            Abs3Adapter.SelectCommand.Transaction = myTrans
            Abs4Adapter.SelectCommand.Transaction = myTrans
            Abs5Adapter.SelectCommand.Transaction = myTrans
            Abs6Adapter.SelectCommand.Transaction = myTrans

            ' The builder generates and keeps the insert command that Update will run. Enlisting
            ' it here lets the inserts join the transaction.
            AbsCmdBldr.GetInsertCommand.Transaction = myTrans
            Abs2CmdBldr.GetInsertCommand.Transaction = myTrans
            Abs3CmdBldr.GetInsertCommand.Transaction = myTrans
            Abs4CmdBldr.GetInsertCommand.Transaction = myTrans
            Abs5CmdBldr.GetInsertCommand.Transaction = myTrans
            Abs6CmdBldr.GetInsertCommand.Transaction = myTrans

            AbsAdapter.Fill(AbsTable)
            Abs2Adapter.Fill(Abs2Table)
            Abs3Adapter.Fill(Abs3Table)
            Abs4Adapter.Fill(Abs4Table)
            Abs5Adapter.Fill(Abs5Table)
            Abs6Adapter.Fill(Abs6Table)

            ' One new row per table. The loop below fills them field by field, and they are added
            ' to their tables only after editing ends.
            Dim AbsRow As DataRow = AbsTable.NewRow
            Dim Abs2Row As DataRow = Abs2Table.NewRow
            Dim Abs3Row As DataRow = Abs3Table.NewRow
            Dim Abs4Row As DataRow = Abs4Table.NewRow
            Dim Abs5Row As DataRow = Abs5Table.NewRow
            Dim Abs6Row As DataRow = Abs6Table.NewRow

            AbsRow.BeginEdit()
            Abs2Row.BeginEdit()
            Abs3Row.BeginEdit()
            Abs4Row.BeginEdit()
            Abs5Row.BeginEdit()
            Abs6Row.BeginEdit()

            ' Each buffer row describes one field through FieldName, FieldAbstractTable (a table
            ' code), FieldValue, FieldJustify and FieldLength.
            For i = 0 To objBuffer.Rows.Count - 1
                strFieldName = objBuffer.Rows(i)("FieldName").ToString.ToUpper
                iTable = objBuffer.Rows(i)("FieldAbstractTable")
                ' A null value becomes an empty string, so the later string operations do not
                ' fail.
                strOldValue = IIf(IsDBNull(objBuffer.Rows(i)("FieldValue")), String.Empty, objBuffer.Rows(i)("FieldValue"))

                If Not IsDBNull(objBuffer.Rows(i)("FieldJustify")) Then
                    ' "R" right-justifies the value with spaces to FieldLength. For example, "42"
                    ' with length 5 becomes "   42". A trimmed value longer than FieldLength gives
                    ' Space a negative count, and the whole save rolls back.
                    If objBuffer.Rows(i)("FieldJustify") = "R" Then strOldValue = Space(objBuffer.Rows(i)("FieldLength") - strOldValue.Trim.Length) & strOldValue.Trim
                    ' "Y" left-pads a non-empty value with zeros, so "42" with length 5 becomes
                    ' "00042". An empty value stays empty rather than becoming all zeros.
                    If objBuffer.Rows(i)("FieldJustify") = "Y" Then
                        If strOldValue.Trim.Length > 0 Then
                            strOldValue = StrDup(CInt(objBuffer.Rows(i)("FieldLength") - strOldValue.Trim.Length), "0") & strOldValue.Trim
                        End If
                    End If

                End If

                ' The name parts are taken from the raw FieldValue, before justification, and are
                ' still written to their own columns by the table switch below.
                Select Case strFieldName.ToUpper
                    Case "FIRSTNAME"
                        strFN = objBuffer.Rows(i)("FieldValue").ToString
                    Case "LASTNAME"
                        strLN = objBuffer.Rows(i)("FieldValue").ToString

                    Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                        ' The value is read as yyyyMMdd: characters 0-3 are the year, 4-5 the
                        ' month and 6-7 the day. It is rewritten as MM/dd/yyyy. A non-empty value
                        ' shorter than eight characters makes Substring throw.
                        If strOldValue <> String.Empty Then
                            strOldValue = String.Format("{0}/{1}/{2}", strOldValue.Substring(4, 2), strOldValue.Substring(6, 2), strOldValue.Substring(0, 4))
                        End If
                End Select

                ' Table codes 1, 2, 4, 8, 16 and 32 select Abstracts and then Abstracts_2 through
                ' Abstracts_6. Code 31 writes the new key into the first five rows only. Fields
                ' with any other code are skipped.
                Select Case iTable
                    Case 1
                        ' The histology codes and site are kept for the recode computation after
                        ' the loop, and are also stored by the Else branch below.
                        If strFieldName = "HISTTYPEICDO3" Then strAJC3 = strOldValue
                        If strFieldName = "HISTTYPEICDO2" Then strAJC2 = strOldValue
                        If strFieldName = "PSITE" Then strPlantSite = strOldValue
                        ' A case-completion date marks the record as not completed. Completed is
                        ' set to "0" again after the loop in any case.
                        If strFieldName = "DTCASECOMP" Then
                            AbsRow(strFieldName) = strOldValue.TrimEnd(" ")
                            AbsRow("Completed") = "0"
                        End If

                        ' Any field whose name contains PROJECT is stored as an integer: blank
                        ' becomes 0, and a non-numeric value makes CInt throw.
                        If strFieldName.IndexOf("PROJECT") >= 0 And strOldValue.Trim = String.Empty Then
                            AbsRow(strFieldName) = 0
                        ElseIf strFieldName.IndexOf("PROJECT") >= 0 Then
                            AbsRow(strFieldName) = CInt(strOldValue)
                        Else
                            AbsRow(strFieldName) = strOldValue.TrimEnd(" ")
                        End If

                    Case 2
                        ' Every table-2 field is stored. Each CSSSF1 to CSSSF25 field also clears
                        ' its matching Flag column to 0.
                        Abs2Row(strFieldName) = strOldValue.TrimEnd(" ")
                        Select Case strFieldName.ToUpper
                            Case "CSSSF1" : Abs2Row("CSSSF1Flag") = 0
                            Case "CSSSF2" : Abs2Row("CSSSF2Flag") = 0
                            Case "CSSSF3" : Abs2Row("CSSSF3Flag") = 0
                            Case "CSSSF4" : Abs2Row("CSSSF4Flag") = 0
                            Case "CSSSF5" : Abs2Row("CSSSF5Flag") = 0
                            Case "CSSSF6" : Abs2Row("CSSSF6Flag") = 0
                            Case "CSSSF7" : Abs2Row("CSSSF7Flag") = 0
                            Case "CSSSF8" : Abs2Row("CSSSF8Flag") = 0
                            Case "CSSSF9" : Abs2Row("CSSSF9Flag") = 0
                            Case "CSSSF10" : Abs2Row("CSSSF10Flag") = 0
                            Case "CSSSF11" : Abs2Row("CSSSF11Flag") = 0
                            Case "CSSSF12" : Abs2Row("CSSSF12Flag") = 0
                            Case "CSSSF13" : Abs2Row("CSSSF13Flag") = 0
                            Case "CSSSF14" : Abs2Row("CSSSF14Flag") = 0
                            Case "CSSSF15" : Abs2Row("CSSSF15Flag") = 0
                            Case "CSSSF16" : Abs2Row("CSSSF16Flag") = 0
                            Case "CSSSF17" : Abs2Row("CSSSF17Flag") = 0
                            Case "CSSSF18" : Abs2Row("CSSSF18Flag") = 0
                            Case "CSSSF19" : Abs2Row("CSSSF19Flag") = 0
                            Case "CSSSF20" : Abs2Row("CSSSF20Flag") = 0
                            Case "CSSSF21" : Abs2Row("CSSSF21Flag") = 0
                            Case "CSSSF22" : Abs2Row("CSSSF22Flag") = 0
                            Case "CSSSF23" : Abs2Row("CSSSF23Flag") = 0
                            Case "CSSSF24" : Abs2Row("CSSSF24Flag") = 0
                            Case "CSSSF25" : Abs2Row("CSSSF25Flag") = 0
                        End Select

                    ' Code 4 targets Abstracts_3, not Abstracts_4. The table number and the code
                    ' differ from here on.
                    Case 4
                        If strFieldName = "DATELASTCHGD" Then Abs3Row("DateLastChgd") = strOldValue.TrimEnd(" ")
                        Abs3Row(strFieldName) = strOldValue.TrimEnd(" ")

                    Case 8
                        Abs4Row(strFieldName) = strOldValue.TrimEnd(" ")

                    Case 16
                        Abs5Row(strFieldName) = strOldValue.TrimEnd(" ")

                    Case 32
                        Abs6Row(strFieldName) = strOldValue.TrimEnd(" ")

                    Case 31
                        ' The key from AbsBaseID becomes the field value, so the rows are linked
                        ' by one shared key.
                        AbsRow(strFieldName) = lngBaseID
                        Abs2Row(strFieldName) = lngBaseID
                        Abs3Row(strFieldName) = lngBaseID
                        Abs4Row(strFieldName) = lngBaseID
                        Abs5Row(strFieldName) = lngBaseID
                End Select

            Next

            ' These defaults are applied after the loop, so they override any buffer value for the
            ' same columns. For example, an imported DateCreated is replaced by the current time.
            AbsRow("CaseFound") = "0"
            AbsRow("CaseSource") = String.Empty
            AbsRow("CountAsNotReported") = 1
            AbsRow("Completed") = "0"
            ' The name is formed as "Last, First". A missing part leaves an empty side, for
            ' example ", First".
            AbsRow("NameX") = String.Format("{0}, {1}", strLN, strFN)
            AbsRow("DateCreated") = Date.Now
            AbsRow("AuditAbsRefID") = iAuditAbsRefID

            If App.AutoFillVendor Then
                Abs2Row("VendorName") = "AP " & String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)
            End If

            ' Fields that were not in the buffer pass empty strings to the recode.
            Dim objRecode As InterOp.Recodes = New InterOp.Recodes() With {.HistologyICDO3 = strAJC3,
                                                                  .HistologyICDO2 = strAJC2,
                                                                  .Site = strPlantSite}

            ' Compute must run before the three recode properties are read below.
            objRecode.Compute()

            AbsRow("grpSite3") = objRecode.Recode
            AbsRow("grpSite2") = objRecode.SubAggregateRecode
            AbsRow("grpSite1") = objRecode.AggregateRecode


            ' Editing is ended before the rows are added, so the tables receive the final values.
            AbsRow.EndEdit()
            Abs2Row.EndEdit()
            Abs3Row.EndEdit()
            Abs4Row.EndEdit()
            Abs5Row.EndEdit()
            Abs6Row.EndEdit()


            ' Added rows are in the Added state, so each Update below issues an INSERT for its
            ' row.
            AbsTable.Rows.Add(AbsRow)
            Abs2Table.Rows.Add(Abs2Row)
            Abs3Table.Rows.Add(Abs3Row)
            Abs4Table.Rows.Add(Abs4Row)
            Abs5Table.Rows.Add(Abs5Row)
            Abs6Table.Rows.Add(Abs6Row)

            ' Abstracts is written first and the other five tables follow. Nothing is committed
            ' until all six succeed.
            AbsAdapter.Update(AbsTable)
            Abs2Adapter.Update(Abs2Table)
            Abs3Adapter.Update(Abs3Table)
            Abs4Adapter.Update(Abs4Table)
            Abs5Adapter.Update(Abs5Table)
            Abs6Adapter.Update(Abs6Table)

            myTrans.Commit()
            blnSuccess = True

        Catch ex As Exception
            ' The rollback also undoes the counter increment. Only the exception message is
            ' logged, and the user sees a generic failure warning.
            myTrans.Rollback()
            Logger.Log.Write("AbstractPlus.DAL\DataManager.DBManager.SaveImportedAuditAbstract", ex.Message, True)
            MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            blnSuccess = False
        Finally
            ' Tables and adapters are released on both the success path and the failure path.
            AbsTable.Dispose()
            Abs2Table.Dispose()
            Abs3Table.Dispose()
            Abs4Table.Dispose()
            Abs5Table.Dispose()
            Abs6Table.Dispose()

            AbsAdapter.Dispose()
            Abs2Adapter.Dispose()
            Abs3Adapter.Dispose()
            Abs4Adapter.Dispose()
            Abs5Adapter.Dispose()
            Abs6Adapter.Dispose()

        End Try
        Return blnSuccess
    End Function


    ''' <summary>
    ''' Copy abstract from an existing record to a create temporary abstract.
    ''' </summary>
    ''' <param name="AbsRefID">The reference ID of the record to copy.</param>
    ''' <param name="UserID">The ID of the user performing the abstraction.</param>
    ''' <returns>The reference ID of the copied record.</returns>
    ''' <remarks>When copying, AbstractPlus will copy only a handful of fields. Mostly identifier and demographic fields.</remarks>
    Public Function CopyAbstract(ByVal AbsRefID As Long, ByVal UserID As String) As Long

        ' This single adapter variable is reassigned for each of the six tables in turn.
        Dim Abs1Adp As OleDbDataAdapter = New OleDbDataAdapter()
        ' One DataTable is reused for all six steps. Rows.Clear empties it between steps but keeps
        ' its columns, so each later Fill adds its own columns beside the earlier ones.
        Dim Table As DataTable = New DataTable()
        Dim CopyRow As DataRow
        Dim NewRow As DataRow
        Dim j As Integer
        Dim Abs1Builder As OleDbCommandBuilder = Nothing
        Dim Txn As OleDbTransaction = Nothing

        Dim GetBaseID As OleDbCommand = New OleDbCommand()
        Dim lngBaseID As Long

        Try

            Txn = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)
            ' Unlike the import, the counter is read here but written back only after all six
            ' inserts succeed.
            GetBaseID.CommandText = "SELECT baseid FROM AbsBaseID"
            GetBaseID.Connection = _conAbsPlus
            GetBaseID.Transaction = Txn
            lngBaseID = GetBaseID.ExecuteScalar

            ' The new key is the stored counter plus one. For example, a stored 500 gives key 501.
            lngBaseID += 1

            'COPY BASIC ABSTRACT FIELDS
            Abs1Adp = New OleDbDataAdapter(String.Format("SELECT AbsRefID, NameX, DxCounty, Marital, Race1, Race2, Race3, Race4, Race5, RaceCodSysCur, RaceCodSysOrg, Hispanic, Sex, BirthDate, BPCode, RuralUrbanCon1993, RuralUrbanCon2003, [Alias], FirstName, LastName, MaidName, MiddleName, SpouseName, NameSuffix, MedRecNum, SocSec, Phone, RepHosp, datecreated, completed, abstractor FROM Abstracts WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus)
            Abs1Adp.SelectCommand.Transaction = Txn

            Abs1Builder = New OleDbCommandBuilder(Abs1Adp)
            Abs1Builder.GetUpdateCommand.Transaction = Txn

            Abs1Adp.Fill(Table)

            ' Taking Rows(0) throws if the source record has no row in this table, and the whole
            ' copy then rolls back.
            CopyRow = Table.Rows(0)
            NewRow = Table.NewRow()
            NewRow.BeginEdit()

            ' Every selected column is copied by position, and then the key and a few fields are
            ' overridden below.
            For j = 0 To CopyRow.Table.Columns.Count - 1
                NewRow(j) = CopyRow(j)
            Next

            ' The copy gets the new key and the current time, is marked not completed, and is
            ' credited to the calling user.
            NewRow("AbsRefID") = lngBaseID
            NewRow("DateCreated") = Date.Now
            NewRow("Completed") = 0
            NewRow("Abstractor") = UserID

            Table.Rows.Add(NewRow)
            NewRow.EndEdit()
            ' Only the added row is pending, so Update inserts it. The fetched source row stays
            ' Unchanged and is not written.
            Abs1Adp.Update(Table)

            ' Clearing the rows stops the next Update from seeing this step's added row again.
            Table.Rows.Clear()


            'COPY NEXT SET OF FIELDS
            Abs1Adp = New OleDbDataAdapter(String.Format("SELECT AbsRefID, CompEthn,  CompEthnSrc, OccCen, OccSrc, IndCen, IndSrc, TxUsualOcc, TxUsualInd, OccIndCodSys, NHIA, IHSLink, NamePrefix, MilRecNumSfx, CurrNumAndSt, CurrSupp, CurrCity, CurrCounty,CurrCountry, CurrPostalZip, CurrState, DCStateFileNum, FupContName, FupContNumAndSt, FupContSupp, FupContCity, FupContState, FupContPostalZip, Latitude, Longitude FROM Abstracts_2 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus)
            Abs1Adp.SelectCommand.Transaction = Txn

            Abs1Builder = New OleDbCommandBuilder(Abs1Adp)
            Abs1Builder.GetUpdateCommand.Transaction = Txn

            Abs1Adp.Fill(Table)

            CopyRow = Table.Rows(0)
            NewRow = Table.NewRow()
            CopyRow.BeginEdit()

            For j = 0 To CopyRow.Table.Columns.Count - 1
                NewRow(j) = CopyRow(j)
            Next

            ' Only the key differs from the source row. Every other selected Abstracts_2 column is
            ' copied as it stands.
            NewRow("AbsRefID") = lngBaseID
            Table.Rows.Add(NewRow)
            NewRow.EndEdit()
            Abs1Adp.Update(Table)

            Table.Rows.Clear()


            'COPY NEXT SET OF FIELDS
            Abs1Adp = New OleDbDataAdapter(String.Format("SELECT AbsRefID, DxCity, DxCountry, DxNumAndSt, DxPostalZip, DxState, DxSupp, CenBlockGrp708090, CenTract708090, CenCodSys708090, CenTractCer708090, CenBlockGrp2000, CenTract2000, CenTractCer2000, GISQuality  FROM Abstracts_3 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus)
            Abs1Adp.SelectCommand.Transaction = Txn

            Abs1Builder = New OleDbCommandBuilder(Abs1Adp)
            Abs1Builder.GetUpdateCommand.Transaction = Txn

            Abs1Adp.Fill(Table)

            CopyRow = Table.Rows(0)
            NewRow = Table.NewRow()
            CopyRow.BeginEdit()

            For j = 0 To CopyRow.Table.Columns.Count - 1
                NewRow(j) = CopyRow(j)
            Next

            NewRow("AbsRefID") = lngBaseID
            Table.Rows.Add(NewRow)
            NewRow.EndEdit()
            Abs1Adp.Update(Table)

            Table.Rows.Clear()

            'COPY NEXT SET OF FIELDS
            Abs1Adp = New OleDbDataAdapter(String.Format("SELECT AbsRefID FROM Abstracts_4 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus)
            Abs1Adp.SelectCommand.Transaction = Txn

            Abs1Builder = New OleDbCommandBuilder(Abs1Adp)
            Abs1Builder.GetUpdateCommand.Transaction = Txn

            Abs1Adp.Fill(Table)

            CopyRow = Table.Rows(0)
            NewRow = Table.NewRow()
            CopyRow.BeginEdit()

            For j = 0 To CopyRow.Table.Columns.Count - 1
                NewRow(j) = CopyRow(j)
            Next

            NewRow("AbsRefID") = lngBaseID
            Table.Rows.Add(NewRow)
            NewRow.EndEdit()
            Abs1Adp.Update(Table)

            Table.Rows.Clear()


            'COPY NEXT SET OF FIELDS
            Abs1Adp = New OleDbDataAdapter(String.Format("SELECT AbsRefID FROM Abstracts_5 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus)
            Abs1Adp.SelectCommand.Transaction = Txn

            Abs1Builder = New OleDbCommandBuilder(Abs1Adp)
            Abs1Builder.GetUpdateCommand.Transaction = Txn

            Abs1Adp.Fill(Table)

            CopyRow = Table.Rows(0)
            NewRow = Table.NewRow()
            CopyRow.BeginEdit()

            For j = 0 To CopyRow.Table.Columns.Count - 1
                NewRow(j) = CopyRow(j)
            Next

            NewRow("AbsRefID") = lngBaseID
            Table.Rows.Add(NewRow)
            NewRow.EndEdit()
            Abs1Adp.Update(Table)

            Table.Rows.Clear()

            'COPY NEXT SET OF FIELDS
            Abs1Adp = New OleDbDataAdapter(String.Format("SELECT AbsRefID FROM Abstracts_6 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus)
            Abs1Adp.SelectCommand.Transaction = Txn

            Abs1Builder = New OleDbCommandBuilder(Abs1Adp)
            Abs1Builder.GetUpdateCommand.Transaction = Txn

            Abs1Adp.Fill(Table)

            CopyRow = Table.Rows(0)
            NewRow = Table.NewRow()
            CopyRow.BeginEdit()

            For j = 0 To CopyRow.Table.Columns.Count - 1
                NewRow(j) = CopyRow(j)
            Next

            NewRow("AbsRefID") = lngBaseID
            Table.Rows.Add(NewRow)
            NewRow.EndEdit()
            Abs1Adp.Update(Table)

            Table.Rows.Clear()


            ' The counter is stored last. For example, after key 501 is used, AbsBaseID holds 501,
            ' and a failure before this point leaves it at 500.
            GetBaseID.CommandText = String.Format("UPDATE absbaseid SET baseid = {0}", lngBaseID)
            GetBaseID.ExecuteNonQuery()
            Txn.Commit()

            ' The caller receives the new record's key, which differs from AbsRefID.
            CopyAbstract = lngBaseID

        Catch ex As Exception
            Txn.Rollback()
            Logger.Log.Write("AbstractPlus.DAL\DataManager.DBManager.CopyAbstract", ex.Message, True)
            MessageBox.Show(My.Resources.CopyFailedMsg, My.Resources.CopyFailedTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Nothing assigned to a Long becomes 0, so callers see 0 when the copy fails.
            CopyAbstract = Nothing
        Finally
            ' Only the adapter from the last completed step is still referenced here for disposal.
            Table.Dispose()
            Abs1Adp.Dispose()
            If Abs1Builder IsNot Nothing Then Abs1Builder.Dispose()

            GetBaseID.Dispose()
        End Try

    End Function

End Class
