' Saves one abstract, built from a dictionary of NAACCR items, as one new row in each of six
' Abstracts tables, all inside a single database transaction. It first reads the stored base id
' and increments it to get the new sequence number. It then uses the caller's control table to
' route each item to a column in one of the six rows, formatting the value on the way. Derived
' columns (name, dates, vendor, site recodes) are filled last, and the six rows are inserted in
' table order. The function commits and returns the sequence number on success, and rolls back and
' returns 0 on any exception.
Option Explicit On
Imports System.Data
Imports System.Data.OleDb
Imports XMLExchangePlus
Imports AbstractPlus.Logger
Imports System.Windows.Forms
Imports AbstractPlus.InterOp

Partial Public Class DataManager

#Region "Abstracts Table Operations"


    ''' <summary>Adds a new abstract and returns its new sequence number.</summary>
    ''' <param name="buffer">Dictionary with NAACCR variables and their values [NAACCRItemNumber as Integer] ,[NAACCRItem as chararcter ] </param>
    ''' <param name="controlTable">User's Control Table to acquire;
    ''' NAACCRItemNumber;//Control table NAACCRNUM
    ''' FieldAbstractTable;
    ''' NAACCRItemName;//Control Table FieldName
    ''' FieldLength;Integer
    ''' FieldJustify; //NOT NULL Character
    ''' </param>
    ''' <param name="UserID">User ID</param>
    ''' <param name="iStatus">Abstract status.</param>
    ''' <returns>Integer&quot; sequence no.</returns>
    Public Function SaveV210Abstract(buffer As Dictionary(Of Integer, XMLExchangePlus.NAACCRItem), controlTable As DataTable, UserID As String, iStatus As Integer, sNAACCRVer As String) As Long

        Dim lNewSeqNo As Long
        Dim newItemRows() As DataRow
        Dim sNaaccrItemDataValue, sFieldName As String
        ' Holds the table code of the last mapped item. It outlives the loop so that the Catch
        ' block can name a table in its error message.
        Dim lAbsTable As Integer
        Dim sNaaccrId As String = ""

        Dim sFirstName As String = String.Empty
        Dim sLastName As String = String.Empty

        ' The histology and primary-site values are collected during the loop and only used after
        ' it, to compute the grpSite recodes.
        Dim sHistType2 As String = String.Empty
        Dim sHistType3 As String = String.Empty

        Dim sPSite As String = String.Empty

        Dim cmd As OleDbCommand
        ' The command, the six Fill calls and the six generated INSERT commands all join this
        ' transaction, so the base-id update and all six inserts either commit together or roll
        ' back together. BeginTransaction needs _conAbsPlus to be open already.
        Dim transAbstracts As OleDbTransaction = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)
        cmd = New OleDbCommand("SELECT baseid FROM AbsBaseID", _conAbsPlus, transAbstracts)

        ' WHERE 1=2 returns no rows, only the column schema. Fill therefore produces empty tables
        ' whose NewRow has every column, and the command builders can derive INSERT statements
        ' from them.
        Dim daAbstracts As New OleDbDataAdapter("SELECT * FROM Abstracts WHERE 1=2", _conAbsPlus)
        Dim daAbstracts_2 As New OleDbDataAdapter("SELECT * FROM Abstracts_2 WHERE 1=2", _conAbsPlus)
        Dim daAbstracts_3 As New OleDbDataAdapter("SELECT * FROM Abstracts_3 WHERE 1=2", _conAbsPlus)
        Dim daAbstracts_4 As New OleDbDataAdapter("SELECT * FROM Abstracts_4 WHERE 1=2", _conAbsPlus)
        Dim daAbstracts_5 As New OleDbDataAdapter("SELECT * FROM Abstracts_5 WHERE 1=2", _conAbsPlus)
        Dim daAbstracts_6 As New OleDbDataAdapter("SELECT * FROM Abstracts_6 WHERE 1=2", _conAbsPlus)

        Dim cb1 As New OleDbCommandBuilder(daAbstracts)
        Dim cb2 As New OleDbCommandBuilder(daAbstracts_2)
        Dim cb3 As New OleDbCommandBuilder(daAbstracts_3)
        Dim cb4 As New OleDbCommandBuilder(daAbstracts_4)
        Dim cb5 As New OleDbCommandBuilder(daAbstracts_5)
        Dim cb6 As New OleDbCommandBuilder(daAbstracts_6)

        Dim dtAbstracts As New DataTable
        Dim dtAbstracts_2 As New DataTable
        Dim dtAbstracts_3 As New DataTable
        Dim dtAbstracts_4 As New DataTable
        Dim dtAbstracts_5 As New DataTable
        Dim dtAbstracts_6 As New DataTable

        Dim sDateOffloaded As String = ""

        Try

            Log.Write("Saving new Abstracts ", True)

            ' The stored base id is the last number issued. For example, if baseid holds 41, the
            ' new abstract gets 42 and the table is updated to 42.
            lNewSeqNo = cmd.ExecuteScalar

            ' This adds a column to the caller's control table, so the change is visible to the
            ' caller after the call returns.
            If Not controlTable.Columns.Contains("AbsRefID") Then
                Dim pOwnerID As New DataColumn("AbsRefID", GetType(Integer))
                pOwnerID.DefaultValue = 0
                controlTable.Columns.Add(pOwnerID)

            End If


            Log.Write("New AbsRefID " & lNewSeqNo.ToString, True)
            lNewSeqNo += 1

            cmd.CommandText = String.Format("UPDATE absbaseid SET baseid = {0}", lNewSeqNo)

            cmd.ExecuteNonQuery()


            Log.Write("Updated AbsRefID " & lNewSeqNo.ToString & cmd.CommandText, True)

            ' OleDb refuses to run a command on a connection with a pending local transaction
            ' unless the command's Transaction is set. Each select command is therefore enlisted
            ' before Fill.
            daAbstracts.SelectCommand.Transaction = transAbstracts
            daAbstracts_2.SelectCommand.Transaction = transAbstracts
            daAbstracts_3.SelectCommand.Transaction = transAbstracts
            daAbstracts_4.SelectCommand.Transaction = transAbstracts
            daAbstracts_5.SelectCommand.Transaction = transAbstracts
            daAbstracts_6.SelectCommand.Transaction = transAbstracts


            ' GetInsertCommand hands back the builder's INSERT command. Setting its Transaction
            ' here means the later Update calls insert inside the same transaction.
            cb1.GetInsertCommand.Transaction = transAbstracts
            cb2.GetInsertCommand.Transaction = transAbstracts
            cb3.GetInsertCommand.Transaction = transAbstracts
            cb4.GetInsertCommand.Transaction = transAbstracts
            cb5.GetInsertCommand.Transaction = transAbstracts
            cb6.GetInsertCommand.Transaction = transAbstracts


            daAbstracts.Fill(dtAbstracts)
            daAbstracts_2.Fill(dtAbstracts_2)
            daAbstracts_3.Fill(dtAbstracts_3)
            daAbstracts_4.Fill(dtAbstracts_4)
            daAbstracts_5.Fill(dtAbstracts_5)
            daAbstracts_6.Fill(dtAbstracts_6)

            ' There is exactly one new row per table. All six share the same AbsRefID, set in the
            ' loop, which is what links them as one abstract.
            Dim newItemRowOrig = dtAbstracts.NewRow()
            Dim newItemRowFollowup = dtAbstracts_2.NewRow()
            Dim newItemRowLF = dtAbstracts_3.NewRow()
            Dim newItemRowSS4 = dtAbstracts_4.NewRow()
            Dim newItemRowSS14 = dtAbstracts_5.NewRow()
            Dim newItemRowSS10v2 As DataRow = dtAbstracts_6.NewRow()

            newItemRowOrig.BeginEdit()
            newItemRowFollowup.BeginEdit()
            newItemRowLF.BeginEdit()
            newItemRowSS4.BeginEdit()
            newItemRowSS14.BeginEdit()
            newItemRowSS10v2.BeginEdit()


            For Each De As KeyValuePair(Of Integer, NAACCRItem) In buffer

                Dim itemNumber As Integer = De.Key

                sNaaccrId = De.Value.NaaccrId

                ' The control row is matched by item number. If nothing matches, the item falls
                ' through to the log line below and is skipped.
                newItemRows = controlTable.Select("FieldNumber= '" & itemNumber & "'")

                If newItemRows.Length > 0 Then
                    sFieldName = newItemRows(0)("FieldName").ToString.ToUpper

                    ' An item with no target table aborts the whole save. The exception lands in
                    ' the Catch block, which rolls back and returns 0.
                    If newItemRows(0)("FieldAbstractTable").ToString.Trim = "" Then
                        MessageBox.Show(sFieldName & " is Not mapped to Abstract Table")
                        Throw New System.Exception(sFieldName & " is Not mapped to Abstract Table")
                    End If

                    lAbsTable = newItemRows(0)("FieldAbstractTable")
                    ' A missing DataValue is treated as an empty string, so the padding below
                    ' always has text to work on.
                    sNaaccrItemDataValue = IIf(De.Value.DataValue Is Nothing, String.Empty, De.Value.DataValue)


                    If Not IsDBNull(newItemRows(0)("FieldJustify")) Then
                        If newItemRows(0)("FieldJustify").ToString = "R" Then
                            ' "R" pads to FieldLength with leading spaces. For example, length 5
                            ' and "12" give "   12". A value longer than FieldLength gives Space a
                            ' negative length, which raises an exception and rolls the save back.
                            sNaaccrItemDataValue = Space(newItemRows(0)("FieldLength") - sNaaccrItemDataValue.Trim.Length) & sNaaccrItemDataValue.Trim
                        End If

                        ' "Y" pads with leading zeros, but only for non-blank values. For example,
                        ' length 3 and "7" give "007", while a blank value stays blank.
                        If newItemRows(0)("FieldJustify").ToString = "Y" AndAlso sNaaccrItemDataValue.Trim.Length > 0 Then
                            sNaaccrItemDataValue = StrDup(CInt(newItemRows(0)("FieldLength") - sNaaccrItemDataValue.Trim.Length), "0") & sNaaccrItemDataValue.Trim
                        End If
                    End If

                    Select Case sFieldName.ToUpper
                        ' The names are taken from the raw DataValue, without the justification
                        ' above. They are only used to build NameX after the loop.
                        Case "FIRSTNAME" : sFirstName = De.Value.DataValue & String.Empty
                        Case "LASTNAME" : sLastName = De.Value.DataValue & String.Empty
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            ' An eight-character yyyyMMdd value is rearranged to MM/dd/yyyy. A
                            ' non-empty value shorter than eight characters makes Substring throw,
                            ' which aborts the save.
                            If Not sNaaccrItemDataValue = String.Empty Then sNaaccrItemDataValue = String.Format("{0}/{1}/{2}", sNaaccrItemDataValue.Substring(4, 2), sNaaccrItemDataValue.Substring(6, 2), sNaaccrItemDataValue.Substring(0, 4))
                    End Select

                    Select Case lAbsTable

                        Case 1 'Abstracts

                            If sFieldName = "HISTTYPEICDO3" Then sHistType3 = sNaaccrItemDataValue
                            If sFieldName = "HISTTYPEICDO2" Then sHistType2 = sNaaccrItemDataValue
                            If sFieldName = "PSITE" Then sPSite = sNaaccrItemDataValue

                            ' PROJECT columns take integers: a blank value is stored as 0, and
                            ' anything else must convert with CInt or the save fails. GoTo
                            ' NextLoop skips the string assignment below but still sets AbsRefID.
                            If sFieldName.IndexOf("PROJECT") >= 0 And sNaaccrItemDataValue.Trim = String.Empty Then
                                newItemRowOrig(sFieldName) = 0
                                GoTo NextLoop

                            End If

                            If sFieldName.IndexOf("PROJECT") >= 0 Then
                                newItemRowOrig(sFieldName) = CInt(sNaaccrItemDataValue)
                                GoTo NextLoop
                            End If

                            ' Only trailing spaces are removed, so leading padding from "R"
                            ' justification is kept in the stored value.
                            newItemRowOrig(sFieldName) = sNaaccrItemDataValue.TrimEnd(" "c)

                        Case 2 'Abstracts_2

                            newItemRowFollowup(sFieldName) = sNaaccrItemDataValue.TrimEnd(" "c)

                            Select Case sFieldName.ToUpper
                                ' Each CSSSF item also stores its control-table protection state
                                ' in the matching Flag column. In VB, CInt(CBool(True)) is -1 and
                                ' False is 0.
                                Case "CSSSF1" : newItemRowFollowup("CSSSF1Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF2" : newItemRowFollowup("CSSSF2Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF3" : newItemRowFollowup("CSSSF3Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF4" : newItemRowFollowup("CSSSF4Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF5" : newItemRowFollowup("CSSSF5Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF6" : newItemRowFollowup("CSSSF6Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF7" : newItemRowFollowup("CSSSF7Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF8" : newItemRowFollowup("CSSSF8Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF9" : newItemRowFollowup("CSSSF9Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF10" : newItemRowFollowup("CSSSF10Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF11" : newItemRowFollowup("CSSSF11Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF12" : newItemRowFollowup("CSSSF12Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF13" : newItemRowFollowup("CSSSF13Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF14" : newItemRowFollowup("CSSSF14Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF15" : newItemRowFollowup("CSSSF15Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF16" : newItemRowFollowup("CSSSF16Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF17" : newItemRowFollowup("CSSSF17Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF18" : newItemRowFollowup("CSSSF18Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF19" : newItemRowFollowup("CSSSF19Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF20" : newItemRowFollowup("CSSSF20Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF21" : newItemRowFollowup("CSSSF21Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF22" : newItemRowFollowup("CSSSF22Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF23" : newItemRowFollowup("CSSSF23Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF24" : newItemRowFollowup("CSSSF24Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                                Case "CSSSF25" : newItemRowFollowup("CSSSF25Flag") = CInt(CBool(newItemRows(0)("FieldProtected")))
                            End Select

                        Case 4 'Abstracts_3
                            ' The DATEEXPORTED value is kept aside and copied into the main row's
                            ' DateOffloaded after the loop.
                            If sFieldName.ToUpper = "DATEEXPORTED" Then
                                sDateOffloaded = sNaaccrItemDataValue.Trim
                            End If

                            newItemRowLF(sFieldName) = sNaaccrItemDataValue.TrimEnd(" "c)

                        Case 8 'Abstracts_4
                            newItemRowSS4(sFieldName) = sNaaccrItemDataValue.TrimEnd(" "c)

                        Case 16 'Abstracts_5

                            newItemRowSS14(sFieldName) = sNaaccrItemDataValue.TrimEnd(" "c)

                        Case 32 'Abstracts_6

                            newItemRowSS10v2(sFieldName) = sNaaccrItemDataValue.TrimEnd(" "c)

                        ' Items coded 31 are key columns that receive the new sequence number in
                        ' all six rows, not the item's own value. Any other code writes nothing,
                        ' but the loop still continues normally.
                        Case 31 'All
                            newItemRowOrig(sFieldName) = lNewSeqNo
                            newItemRowFollowup(sFieldName) = lNewSeqNo
                            newItemRowLF(sFieldName) = lNewSeqNo
                            newItemRowSS4(sFieldName) = lNewSeqNo
                            newItemRowSS14(sFieldName) = lNewSeqNo
                            newItemRowSS10v2(sFieldName) = lNewSeqNo

                    End Select
                    ' Jumping past the log line means only items missing from the control table
                    ' are reported.
                    GoTo NextLoop
                End If

                Log.Write("AbstractPlus.DAL\DataManager.DBManager.SaveNewAbstract", "NAACCR Item " & itemNumber & " xml Naaccr ID " & sNaaccrId & " is not selected for Abstracts Plus in Control Table ", True)

NextLoop:
                ' The six AbsRefID assignments are repeated for every item. If the buffer is
                ' empty, the loop body never runs and they are not made.
                newItemRowOrig("AbsRefID") = lNewSeqNo
                newItemRowFollowup("AbsRefID") = lNewSeqNo
                newItemRowLF("AbsRefID") = lNewSeqNo
                newItemRowSS4("AbsRefID") = lNewSeqNo
                newItemRowSS14("AbsRefID") = lNewSeqNo
                newItemRowSS10v2("AbsRefID") = lNewSeqNo

            Next

            ' A non-blank DATEEXPORTED overrides any DateOffloaded value written during the loop.
            If sDateOffloaded.Trim <> "" Then
                newItemRowOrig("DateOffloaded") = sDateOffloaded
            End If

            newItemRowLF("DateLastChgd") = Format(Today, "yyyyMMdd")
            ' NameX is "Last, First" built from trimmed parts. Two blank names give ", ".
            newItemRowOrig("NameX") = String.Format("{0}, {1}", sLastName.Trim, sFirstName.Trim)

            newItemRowOrig("Completed") = iStatus
            ' DtCaseComp is stamped with today's date only for the two completed statuses. Any
            ' other status leaves whatever the buffer supplied.
            Select Case iStatus
                Case AbstractCompleted.Yes, AbstractCompleted.YesEditOverride : newItemRowOrig("DtCaseComp") = Format(Today, "yyyyMMdd")
            End Select
            newItemRowFollowup("NAACCRRecVer") = sNAACCRVer

            ' DateCreated is always replaced with the current timestamp, whatever the buffer held.
            newItemRowOrig("DateCreated") = Date.Now

            ' Yields "AP " followed by major.minor.build.minorrevision of the running application.
            newItemRowFollowup("VendorName") = "AP " & String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)

            ' Concatenating String.Empty makes an unset (DBNull) column test as empty. The user id
            ' is filled in only when the buffer gave no abstractor and auto-fill is enabled.
            If String.IsNullOrEmpty(newItemRowOrig("abstractor") & String.Empty) AndAlso App.AutoFillAbstractor Then
                newItemRowOrig("abstractor") = String.Format("{0}", UserID)
            End If

            If String.IsNullOrEmpty(newItemRowOrig("DateCaseInitiated") & String.Empty) Then
                newItemRowOrig("DateCaseInitiated") = String.Format("{0}", Format(Today, "yyyyMMdd"))
            End If

            ' The recodes are computed from the ICD-O-3 histology, ICD-O-2 histology and primary
            ' site captured in the loop. Any of these is empty if its item was absent.
            Dim recode As New AbstractPlus.InterOp.Recodes() With {.HistologyICDO3 = sHistType3, .HistologyICDO2 = sHistType2, .Site = sPSite}
            recode.Compute()

            newItemRowOrig("grpSite3") = recode.Recode
            newItemRowOrig("grpSite2") = recode.SubAggregateRecode
            newItemRowOrig("grpSite1") = recode.AggregateRecode

            ' EndEdit must come before Rows.Add so each row enters its table with all proposed
            ' values committed.
            newItemRowOrig.EndEdit()
            newItemRowFollowup.EndEdit()
            newItemRowLF.EndEdit()
            newItemRowSS4.EndEdit()
            newItemRowSS14.EndEdit()
            newItemRowSS10v2.EndEdit()

            dtAbstracts.Rows.Add(newItemRowOrig)
            dtAbstracts_2.Rows.Add(newItemRowFollowup)
            dtAbstracts_3.Rows.Add(newItemRowLF)
            dtAbstracts_4.Rows.Add(newItemRowSS4)
            dtAbstracts_5.Rows.Add(newItemRowSS14)
            dtAbstracts_6.Rows.Add(newItemRowSS10v2)

            ' Each Update issues one INSERT through the builder's command. A failure in any of
            ' them goes to Catch, and the rollback also undoes the base-id increment, so that
            ' number is not used up.
            daAbstracts.Update(dtAbstracts)
            daAbstracts_2.Update(dtAbstracts_2)
            daAbstracts_3.Update(dtAbstracts_3)
            daAbstracts_4.Update(dtAbstracts_4)
            daAbstracts_5.Update(dtAbstracts_5)
            daAbstracts_6.Update(dtAbstracts_6)

            ' Nothing is permanent until this Commit, and the sequence number is returned only
            ' after it succeeds.
            transAbstracts.Commit()

            Return lNewSeqNo
        Catch ex As Exception
            ' Rolling back first releases the transaction before any message box blocks the
            ' thread.
            transAbstracts.Rollback()

            Dim tbName As String = String.Empty
            ' The name comes from the last item's table code. For an exception raised during
            ' Update it therefore reflects the final loop item, not necessarily the failing
            ' insert.
            Select Case lAbsTable
                Case 1 : tbName = "Abstracts"
                Case 2 : tbName = "Abstracts_2"
                Case 4 : tbName = "Abstracts_3"
                Case 8 : tbName = "Abstracts_4"
                Case 16 : tbName = "Abstracts_5"
                Case 32 : tbName = "Abstracts_6"
                Case 31 : tbName = "All Abstracts Table"

            End Select

            ' cmd.CommandText is the SELECT if the failure happened before the base-id update, and
            ' the UPDATE text afterwards.
            Log.Write("AbstractPlus.DAL\DataManager.DBManager.SaveNewAbstract", ex.Message & vbNewLine & cmd.CommandText, True)

            MessageBox.Show(ex.Message & vbCrLf & "Table Name " & tbName, My.Resources.SaveRecordFailureTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ' A return of 0 is the failure signal, since a successful save always returns the
            ' incremented base id.
            Return 0
        Finally
            ' The Finally block runs on both paths, after the Return value has been decided.
            dtAbstracts.Dispose()
            dtAbstracts_2.Dispose()
            dtAbstracts_3.Dispose()
            dtAbstracts_4.Dispose()
            dtAbstracts_5.Dispose()
            dtAbstracts_6.Dispose()

            daAbstracts.Dispose()
            daAbstracts_2.Dispose()
            daAbstracts_3.Dispose()
            daAbstracts_4.Dispose()
            daAbstracts_5.Dispose()
            daAbstracts_6.Dispose()


            cmd.Dispose()
        End Try

    End Function


#End Region

End Class
