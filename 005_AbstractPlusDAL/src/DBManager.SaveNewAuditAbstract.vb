' Saves a brand-new audit abstract inside one OleDb transaction on the shared _conAbsPlus
' connection. A layout table lists each field with its value, target table number, justification
' and length. Each value is padded, reformatted or converted and written into one of five blank
' rows whose schemas come from zero-row selects. The method then adds computed values (name,
' completion date, site recodes, vendor string, reference ID), inserts the five rows through
' command-builder adapters, and hands six child buffers to SaveRecords in the same transaction.
' Any exception, including a False from SaveRecords, shows a message box, rolls everything back
' and is rethrown to the caller.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports AbstractPlus.InterOp
Imports AbstractPlus.Entities
Partial Public Class DBManager

    ''' <summary>
    ''' Inserts one audit abstract across five audit tables, then stores its child rows, all in one
    ''' transaction. It returns AbsRefID when the save succeeds and rethrows when it fails. The
    ''' connection must already be open.
    ''' </summary>
    Public Function SaveNewAuditAbstract(ByVal AbsRefID As Long,
                                         ByVal objAComBuffer As DataTable,
                                         ByVal objClsBuffer As DataTable,
                                         ByVal objDisBuffer As DataTable,
                                         ByVal objRComBuffer As DataTable,
                                         ByVal objTypBuffer As DataTable,
                                         ByVal objErrBuffer As DataTable,
                                         ByVal objNAACCRLayout As DataTable,
                                         ByVal UserID As String,
                                         ByVal iStatus As Integer,
                                         ByVal sNAACCRVer As String,
                                         ByVal iErrorCount As Integer) As Long
        Dim i As Integer
        Dim iTableNo As Integer
        Dim sFieldValue As String
        Dim sFieldName As String

        ' These three keep the padded field values from the loop so that Recodes can use them
        ' afterwards. They stay empty when the layout has no such field routed to the AUDITV2
        ' table.
        Dim sHistologyICDO3 As String = String.Empty ' field 521
        Dim sHistologyICDO2 As String = String.Empty 'field 522
        Dim sPrimarySite As String = String.Empty 'Primary Site field 400
        Dim sPatientFirstName As String = String.Empty
        Dim sPatientLastName As String = String.Empty

        ' Each select and insert command below is given this transaction, because OleDb refuses to
        ' run a command on a connection with a pending transaction unless the command is enlisted
        ' in it. BeginTransaction sits outside the Try, so if the connection is not open the
        ' exception goes straight to the caller with nothing to roll back.
        Dim transCurrent As OleDbTransaction = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)

        ' The always-false condition returns no rows, so Fill below loads only each table's column
        ' schema. NewRow then yields a blank row with the columns of that audit table, and the
        ' command builders derive their INSERT statements from these selects.
        Dim cmdRec As New OleDbCommand("SELECT * FROM Audit WHERE 1=2", _conAbsPlus)
        Dim cmdRecC As New OleDbCommand("SELECT * FROM Audit_2 WHERE 1=2", _conAbsPlus)
        Dim cmdRecD As New OleDbCommand("SELECT * FROM Audit_3 WHERE 1=2", _conAbsPlus)
        Dim cmdRecT As New OleDbCommand("SELECT * FROM Audit_4 WHERE 1=2", _conAbsPlus)
        Dim cmdRecE As New OleDbCommand("SELECT * FROM Audit_5 WHERE 1=2", _conAbsPlus)

        Dim dataM As New OleDbDataAdapter(cmdRec)
        Dim dataC As New OleDbDataAdapter(cmdRecC)
        Dim dataD As New OleDbDataAdapter(cmdRecD)
        Dim dataT As New OleDbDataAdapter(cmdRecT)
        Dim dataE As New OleDbDataAdapter(cmdRecE)

        Dim objBuilderRec As New OleDbCommandBuilder(dataM)
        Dim objBuilderRecC As New OleDbCommandBuilder(dataC)
        Dim objBuilderRecD As New OleDbCommandBuilder(dataD)
        Dim objBuilderRecT As New OleDbCommandBuilder(dataT)
        Dim objBuilderRecE As New OleDbCommandBuilder(dataE)

        dataM.SelectCommand.Transaction = transCurrent
        dataC.SelectCommand.Transaction = transCurrent
        dataD.SelectCommand.Transaction = transCurrent
        dataT.SelectCommand.Transaction = transCurrent
        dataE.SelectCommand.Transaction = transCurrent

        ' Asking for the insert command generates it now, so its Transaction can be set before
        ' Update runs it. Without this enlistment the insert would fail while the transaction is
        ' open.
        objBuilderRec.GetInsertCommand.Transaction = transCurrent
        objBuilderRecC.GetInsertCommand.Transaction = transCurrent
        objBuilderRecD.GetInsertCommand.Transaction = transCurrent
        objBuilderRecT.GetInsertCommand.Transaction = transCurrent
        objBuilderRecE.GetInsertCommand.Transaction = transCurrent

        Dim dtRec As New DataTable
        Dim dtRecC As New DataTable
        Dim dtRecD As New DataTable
        Dim dtRecT As New DataTable
        Dim dtRecE As New DataTable

        Try
            ' Only the schema is loaded here. Any layout field name that is not a column of its
            ' target table makes the row indexer below throw, which rolls the whole save back.
            dataM.Fill(dtRec)
            dataC.Fill(dtRecC)
            dataD.Fill(dtRecD)
            dataT.Fill(dtRecT)
            dataE.Fill(dtRecE)

            Dim drRec As DataRow = dtRec.NewRow
            Dim drRecC As DataRow = dtRecC.NewRow
            Dim drRecD As DataRow = dtRecD.NewRow
            Dim drRecT As DataRow = dtRecT.NewRow
            Dim drRecE As DataRow = dtRecE.NewRow

            drRec.BeginEdit()
            drRecC.BeginEdit()
            drRecD.BeginEdit()
            drRecT.BeginEdit()
            drRecE.BeginEdit()


            ' Each layout row describes one field. The name is upper-cased here so the Select Case
            ' comparisons below match.
            For i = 0 To objNAACCRLayout.Rows.Count - 1
                sFieldName = objNAACCRLayout.Rows(i).Item("FieldName").ToString.ToUpper()
                iTableNo = objNAACCRLayout.Rows(i).Item("FieldAbstractTable")
                ' A DBNull value becomes an empty string, so the padding and string calls below
                ' never see a null.
                sFieldValue = IIf(IsDBNull(objNAACCRLayout.Rows(i).Item("FieldValue")),
                                  String.Empty,
                                  objNAACCRLayout.Rows(i).Item("FieldValue"))
                'Justify any values by Justification setting
                If Not IsDBNull(objNAACCRLayout.Rows(i).Item("FieldJustify")) Then
                    If objNAACCRLayout.Rows(i).Item("FieldJustify") = "R" Then
                        ' Right justification left-pads with spaces to FieldLength: a length of 5
                        ' and the value "42" give "   42". An empty value becomes all spaces,
                        ' which TrimEnd later reduces to an empty string.
                        sFieldValue = Space(CInt(objNAACCRLayout.Rows(i).Item("FieldLength") - sFieldValue.Trim.Length)) & sFieldValue.Trim
                    End If
                    If objNAACCRLayout.Rows(i).Item("FieldJustify") = "Y" Then
                        If sFieldValue.Trim.Length > 0 Then
                            ' Zero fill applies only to non-empty values: a length of 5 and "42"
                            ' give "00042". An empty value stays empty, so it is not stored as a
                            ' run of zeros.
                            sFieldValue = StrDup(CInt(objNAACCRLayout.Rows(i).Item("FieldLength") - sFieldValue.Trim.Length), "0") & sFieldValue.Trim
                        End If
                    End If
                End If

                'To build name and number.
                Select Case sFieldName.ToUpper
                    Case "FIRSTNAME"
                        ' The names take the raw FieldValue and skip the justification above; a
                        ' DBNull becomes an empty string through ToString. They are combined into
                        ' NameX after the loop.
                        sPatientFirstName = objNAACCRLayout.Rows(i).Item("FieldValue").ToString
                    Case "LASTNAME"
                        sPatientLastName = objNAACCRLayout.Rows(i).Item("FieldValue").ToString
                    Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                        If sFieldValue <> String.Empty Then
                            ' Dates arrive as eight characters in year-month-day order, and
                            ' characters 4-5, 6-7 and 0-3 are rearranged into month/day/year. A
                            ' non-empty value shorter than eight characters makes Substring throw.
                            sFieldValue = String.Format("{0}/{1}/{2}",
                                                        sFieldValue.Substring(4, 2),
                                                        sFieldValue.Substring(6, 2),
                                                        sFieldValue.Substring(0, 4))
                        End If
                End Select

                ' The table number routes the value to one of the five rows. A number that matches
                ' no case is skipped.
                Select Case iTableNo
                    Case NAACCRFieldTables.AUDITV2
                        ' These three fields are also kept in their padded form for the recode
                        ' step. The Else branch below then writes the same trimmed value into the
                        ' column again.
                        If sFieldName = "HISTTYPEICDO3" Then
                            sHistologyICDO3 = sFieldValue
                            drRec(sFieldName) = sFieldValue.TrimEnd(CChar(" "))
                        End If
                        If sFieldName = "HISTTYPEICDO2" Then
                            sHistologyICDO2 = sFieldValue
                            drRec(sFieldName) = sFieldValue.TrimEnd(CChar(" "))
                        End If
                        If sFieldName = "PSITE" Then
                            sPrimarySite = sFieldValue
                            drRec(sFieldName) = sFieldValue.TrimEnd(CChar(" "))
                        End If

                        ' A field whose name contains PROJECT is numeric: a blank value stores 0,
                        ' otherwise CInt converts the text. Non-numeric text throws and aborts the
                        ' save.
                        If sFieldName.IndexOf("PROJECT") >= 0 And sFieldValue.Trim = String.Empty Then
                            drRec(sFieldName) = 0
                        ElseIf sFieldName.IndexOf("PROJECT") >= 0 Then
                            drRec(sFieldName) = CInt(sFieldValue)
                        Else
                            drRec(sFieldName) = sFieldValue.TrimEnd(CChar(" "))
                        End If
                    Case NAACCRFieldTables.AUDITV1
                        drRecC(sFieldName) = sFieldValue.TrimEnd(CChar(" "))

                        Select Case sFieldName.ToUpper
                            Case "CSSSF1"
                                ' Each site-specific factor from CSSSF1 to CSSSF25 also stores its
                                ' protection state in the matching Flag column. CInt of a VB
                                ' Boolean gives -1 for True and 0 for False, so a protected field
                                ' is saved as -1.
                                drRecC("CSSSF1Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF2"
                                drRecC("CSSSF2Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF3"
                                drRecC("CSSSF3Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF4"
                                drRecC("CSSSF4Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF5"
                                drRecC("CSSSF5Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF6"
                                drRecC("CSSSF6Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF7"
                                drRecC("CSSSF7Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF8"
                                drRecC("CSSSF8Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF9"
                                drRecC("CSSSF9Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF10"
                                drRecC("CSSSF10Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF11"
                                drRecC("CSSSF11Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF12"
                                drRecC("CSSSF12Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF13"
                                drRecC("CSSSF13Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF14"
                                drRecC("CSSSF14Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF15"
                                drRecC("CSSSF15Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF16"
                                drRecC("CSSSF16Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF17"
                                drRecC("CSSSF17Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF18"
                                drRecC("CSSSF18Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF19"
                                drRecC("CSSSF19Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF20"
                                drRecC("CSSSF20Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF21"
                                drRecC("CSSSF21Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF22"
                                drRecC("CSSSF22Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF23"
                                drRecC("CSSSF23Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF24"
                                drRecC("CSSSF24Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                            Case "CSSSF25"
                                drRecC("CSSSF25Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))
                        End Select
                    Case NAACCRFieldTables.ABSTRACTOR
                        ' These three tables store the value with only trailing spaces removed, so
                        ' right-justified values keep their leading spaces.
                        drRecD(sFieldName) = sFieldValue.TrimEnd(CType(" ", Char))
                    Case NAACCRFieldTables.PHONES
                        drRecT(sFieldName) = sFieldValue.TrimEnd(CType(" ", Char))
                    Case NAACCRFieldTables.ABSTRACTREGISTRY
                        drRecE(sFieldName) = sFieldValue.TrimEnd(CType(" ", Char))
                    Case NAACCRFieldTables.AVARCHAR, NAACCRFieldTables.ADECIMAL
                        ' Fields of these two kinds are written as the same integer into all five
                        ' rows, so each of the five tables must have that column. An empty or
                        ' non-numeric value throws.
                        drRec(sFieldName) = CType(sFieldValue, Integer)
                        drRecC(sFieldName) = CType(sFieldValue, Integer)
                        drRecD(sFieldName) = CType(sFieldValue, Integer)
                        drRecT(sFieldName) = CType(sFieldValue, Integer)
                        drRecE(sFieldName) = CType(sFieldValue, Integer)
                End Select
            Next

            ' Values set after the loop overwrite anything the layout wrote to the same column.
            drRec("AuditErrorCount") = iErrorCount

            ' DateLastChgd uses the eight-character yyyyMMdd form, not the month/day/year form the
            ' loop produces.
            drRecD("DateLastChgd") = Format(Today(), "yyyyMMdd")

            ' The name is stored as "Last, First"; if both names are missing the result is just ",
            ' ".
            drRec("NameX") = String.Format("{0}, {1}",
                                           sPatientLastName.Trim, sPatientFirstName.Trim)

            drRec("Completed") = iStatus 'Status-1 Completed, 2-Incomplete, 
            ' DtCaseComp is stamped with today's date only for the two completed statuses. Other
            ' statuses keep whatever the layout supplied.
            Select Case iStatus
                Case AbstractStatus.Completed, AbstractStatus.CompletedButReadyToPrint 'Completed Status
                    drRec("DtCaseComp") = Format(Today(), "yyyyMMdd") 'this field is used for completeness calculation.
            End Select
            drRecC("RecType") = "A"

            drRecC("NAACCRRecVer") = sNAACCRVer
            ' DateCreated gets the current date and time as a Date value, replacing any value the
            ' loop put in this column.
            drRec("DateCreated") = Date.Now
            ' The vendor name is "AP " followed by the running application's
            ' Major.Minor.Build.MinorRevision numbers.
            drRecC("VendorName") = "AP " & String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)

            ' An abstractor supplied by the layout is kept. An empty one is filled with the
            ' current user only when the AutoFillAbstractor setting is on, and appending
            ' String.Empty turns a Nothing UserID into an empty string.
            If String.IsNullOrEmpty(drRec("abstractor").ToString) Then
                If App.AutoFillAbstractor Then drRec("abstractor") = UserID & String.Empty
            End If

            'Calculate Recodes
            Dim recodes As New Recodes With {
                            .HistologyICDO3 = sHistologyICDO3,
                            .HistologyICDO2 = sHistologyICDO2,
                            .Site = sPrimarySite}
            ' Compute works on the padded values captured during the loop and fills the three
            ' recode properties read below.
            recodes.Compute()

            drRec("grpSite3") = recodes.Recode
            drRec("grpSite2") = recodes.SubAggregateRecode
            drRec("grpSite1") = recodes.AggregateRecode

            ' Every row carries the caller's AbsRefID, which links the five audit rows to the
            ' child records and is also the method's return value.
            drRec("AbsRefID") = AbsRefID
            drRecC("AbsRefID") = AbsRefID
            drRecD("AbsRefID") = AbsRefID
            drRecT("AbsRefID") = AbsRefID
            drRecE("AbsRefID") = AbsRefID

            ' EndEdit must come before Rows.Add. The rows then sit in the Added state, which
            ' Update turns into INSERT statements.
            drRec.EndEdit()
            drRecC.EndEdit()
            drRecD.EndEdit()
            drRecT.EndEdit()
            drRecE.EndEdit()

            dtRec.Rows.Add(drRec)
            dtRecC.Rows.Add(drRecC)
            dtRecD.Rows.Add(drRecD)
            dtRecT.Rows.Add(drRecT)
            dtRecE.Rows.Add(drRecE)

            ' The inserts run in this order, all inside the uncommitted transaction. A failure in
            ' any one skips the rest and goes to the Catch.
            dataM.Update(dtRec)
            dataC.Update(dtRecC)
            dataD.Update(dtRecD)
            dataT.Update(dtRecT)
            dataE.Update(dtRecE)

            ' Each child buffer is saved by SaveRecords under the same transaction and AbsRefID. A
            ' False result becomes an exception, so the Catch rolls back the audit rows as well.
            If Not SaveRecords(transCurrent, objAComBuffer, UserID, sNAACCRVer, "AuditorComments", AbsRefID) Then Throw New Exception("An exception has occurred Saving New Audit Abstract, in Auditor Comments Fields.")
            If Not SaveRecords(transCurrent, objClsBuffer, UserID, sNAACCRVer, "Classifications", AbsRefID) Then Throw New Exception("An exception has occurred Saving New Audit Abstract, in Classification Fields.")
            If Not SaveRecords(transCurrent, objDisBuffer, UserID, sNAACCRVer, "Discrepancys", AbsRefID) Then Throw New Exception("An exception has occurred Saving New Audit Abstract, in Discrepancy Fields.")
            If Not SaveRecords(transCurrent, objRComBuffer, UserID, sNAACCRVer, "Reconcile_Comments", AbsRefID) Then Throw New Exception("An exception has occurred Saving New Audit Abstract, in Reconcile Comment Fields.")
            If Not SaveRecords(transCurrent, objTypBuffer, UserID, sNAACCRVer, "Types", AbsRefID) Then Throw New Exception("An exception has occurred Saving New Audit Abstract, in Type Fields.")
            If Not SaveRecords(transCurrent, objErrBuffer, UserID, sNAACCRVer, "AuditErrors", AbsRefID) Then Throw New Exception("An exception has occurred Saving New Audit Abstract, in Error Fields.")

            ' The commit happens only after all five inserts and all six child saves have
            ' succeeded.
            transCurrent.Commit()

            Return AbsRefID
        Catch ex As Exception
            ' The user is told before the rollback. Throw without an argument then passes the
            ' original exception and its stack trace on to the caller.
            MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            transCurrent.Rollback()
            Throw
        Finally
            ' Finally runs on success and failure alike and releases the tables, builders,
            ' adapters and commands. The connection itself is left open for the caller.
            dtRec.Dispose()
            dtRecC.Dispose()
            dtRecD.Dispose()
            dtRecT.Dispose()
            dtRecE.Dispose()

            objBuilderRec.Dispose()
            objBuilderRecC.Dispose()
            objBuilderRecD.Dispose()
            objBuilderRecT.Dispose()
            objBuilderRecE.Dispose()

            dataM.Dispose()
            dataC.Dispose()
            dataD.Dispose()
            dataT.Dispose()
            dataE.Dispose()

            cmdRec.Dispose()
            cmdRecC.Dispose()
            cmdRecD.Dispose()
            cmdRecT.Dispose()
            cmdRecE.Dispose()
        End Try
    End Function
End Class
