' Saves one imported abstract, given as a buffer with one row per field, into the five Abstracts
' tables as a single transaction. It reserves the next ID from AbsBaseID, builds one empty new row
' per table from schema-only fills, then walks the buffer: it pads each value by its justify code,
' reformats dates and sends each value to a row chosen by its FieldAbstractTable code. After the
' loop it fills the combined name, creation time, optional vendor tag and group-site recodes, then
' inserts all five rows and commits. Any exception rolls everything back, logs it, shows a warning
' and returns False.
Imports System.Data.OleDb
Imports AbstractPlus.Utility
Imports AbstractPlus.Entities
Imports AbstractPlus.InterOp
Partial Public Class DBManager
    ''' <summary>
    ''' objBuffer must have the columns FieldName, FieldAbstractTable, FieldValue, FieldJustify and
    ''' FieldLength. iStatus is stored in Completed. AbsRefID returns the reserved ID, and it keeps
    ''' the incremented value even when the save fails and the counter update is rolled back.
    ''' </summary>
    Public Function SaveImportedAbstract(ByVal objBuffer As DataTable, ByVal iStatus As Integer, ByRef AbsRefID As Long, Optional ByVal bOffLoad As Boolean = False) As Boolean
        Dim sFieldName As String
        Dim iTableNo As Integer
        Dim sFieldValue As String
        Dim bRetVal As Boolean
        Dim iRowCount As Integer
        Dim sPatientFirstname As String = String.Empty
        Dim sPatientLastname As String = String.Empty
        Dim sHisTypeICDO3Code As String = String.Empty
        Dim sHisTypeICDO2Code As String = String.Empty
        Dim sPSiteCode As String = String.Empty
#Region "Object Declaration"
        ' The transaction starts on _conAbsPlus, so that connection must already be open. Every
        ' command and adapter below is enlisted in it, so the ID counter and all five inserts
        ' commit or roll back together.
        Dim odtTrans As OleDbTransaction = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)
        ' WHERE 1=2 matches no rows, so Fill brings back only the column schema. That schema gives
        ' NewRow its columns and lets the command builders generate the INSERT statements.
        Dim oData1 As New OleDbDataAdapter("SELECT * FROM Abstracts WHERE 1=2", _conAbsPlus)
        Dim oData2 As New OleDbDataAdapter("SELECT * FROM Abstracts_2 WHERE 1=2", _conAbsPlus)
        Dim oData3 As New OleDbDataAdapter("SELECT * FROM Abstracts_3 WHERE 1=2", _conAbsPlus)
        Dim oData4 As New OleDbDataAdapter("SELECT * FROM Abstracts_4 WHERE 1=2", _conAbsPlus)
        Dim oData5 As New OleDbDataAdapter("SELECT * FROM Abstracts_5 WHERE 1=2", _conAbsPlus)
        Dim ocb1 As New OleDbCommandBuilder(oData1)
        Dim ocb2 As New OleDbCommandBuilder(oData2)
        Dim ocb3 As New OleDbCommandBuilder(oData3)
        Dim ocb4 As New OleDbCommandBuilder(oData4)
        Dim ocb5 As New OleDbCommandBuilder(oData5)
        Dim ocmd As New OleDbCommand("SELECT BaseID FROM AbsBaseID", _conAbsPlus, odtTrans)
        Dim odt1 As New DataTable
        Dim odt2 As New DataTable
        Dim odt3 As New DataTable
        Dim odt4 As New DataTable
        Dim odt5 As New DataTable
        Dim odr1 As DataRow
        Dim odr2 As DataRow
        Dim odr3 As DataRow
        Dim odr4 As DataRow
        Dim odr5 As DataRow
#End Region
        Try
            ' The counter is read, incremented and written back inside the transaction. For
            ' example, BaseID 41 gives AbsRefID 42, and AbsBaseID is then set to 42.
            AbsRefID = ocmd.ExecuteScalar
            AbsRefID = AbsRefID + 1
            ocmd.CommandText = String.Format("UPDATE AbsBaseID SET BaseID = {0}", AbsRefID)
            ocmd.ExecuteNonQuery()
            ' OleDb rejects commands run on a connection with a pending transaction unless they
            ' are enlisted in it. So each select and generated insert command is given odtTrans
            ' before Fill and Update run.
            oData1.SelectCommand.Transaction = odtTrans
            oData2.SelectCommand.Transaction = odtTrans
            oData3.SelectCommand.Transaction = odtTrans
            oData4.SelectCommand.Transaction = odtTrans
            oData5.SelectCommand.Transaction = odtTrans

            ocb1.GetInsertCommand.Transaction = odtTrans
            ocb2.GetInsertCommand.Transaction = odtTrans
            ocb3.GetInsertCommand.Transaction = odtTrans
            ocb4.GetInsertCommand.Transaction = odtTrans
            ocb5.GetInsertCommand.Transaction = odtTrans

            oData1.Fill(odt1)
            oData2.Fill(odt2)
            oData3.Fill(odt3)
            oData4.Fill(odt4)
            oData5.Fill(odt5)
            odr1 = odt1.NewRow()
            odr2 = odt2.NewRow()
            odr3 = odt3.NewRow()
            odr4 = odt4.NewRow()
            odr5 = odt5.NewRow()
            ' BeginEdit keeps all field assignments pending until the EndEdit calls after the
            ' loop.
            odr1.BeginEdit()
            odr2.BeginEdit()
            odr3.BeginEdit()
            odr4.BeginEdit()
            odr5.BeginEdit()

            For iRowCount = 0 To objBuffer.Rows.Count - 1

                ' Names are uppercased so the Select Case branches match. The same name is then
                ' used as the column name, and DataRow column lookup ignores case.
                sFieldName = objBuffer.Rows(iRowCount)("FieldName").ToString.ToUpper
                iTableNo = CInt(objBuffer.Rows(iRowCount)("FieldAbstractTable"))
                ' A DBNull value becomes an empty string, so the padding and trimming below always
                ' get a string.
                sFieldValue = CStr(IIf(IsDBNull(objBuffer.Rows(iRowCount)("FieldValue")), String.Empty, objBuffer.Rows(iRowCount)("FieldValue")))

                If Not IsDBNull(objBuffer.Rows(iRowCount)("FieldJustify")) Then
                    If objBuffer.Rows(iRowCount)("FieldJustify") = "R" Then
                        ' "R" right-justifies with spaces to FieldLength, so "12" with length 5
                        ' becomes "   12". A trimmed value longer than FieldLength gives Space a
                        ' negative count, which throws and rolls back the whole save.
                        sFieldValue = Space(CInt(objBuffer.Rows(iRowCount)("FieldLength") - sFieldValue.Trim.Length)) & sFieldValue.Trim

                    ElseIf objBuffer.Rows(iRowCount)("FieldJustify") = "Y" Then

                        ' "Y" and "B" zero-pad, so "7" with length 3 becomes "007". A blank value
                        ' is left blank rather than turned into zeros.
                        If sFieldValue.Trim.Length > 0 Then
                            sFieldValue = StrDup(CInt(objBuffer.Rows(iRowCount)("FieldLength") - sFieldValue.Trim.Length), "0") & sFieldValue.Trim
                        End If

                    ElseIf objBuffer.Rows(iRowCount)("FieldJustify") = "B" Then
                        If sFieldValue.Trim.Length > 0 Then
                            sFieldValue = StrDup(CInt(objBuffer.Rows(iRowCount)("FieldLength") - sFieldValue.Trim.Length), "0") & sFieldValue.Trim
                        End If

                    End If
                End If

                ' The first and last names are kept raw, without padding, for NameX, and they are
                ' still routed to a table below. The three date fields arrive as year, month, day
                ' in character positions 1-4, 5-6 and 7-8, and are rewritten as month/day/year. A
                ' non-blank value shorter than 8 characters makes Substring throw.
                Select Case sFieldName.ToUpper

                    Case "FIRSTNAME"
                        sPatientFirstname = objBuffer.Rows(iRowCount)("FieldValue").ToString

                    Case "LASTNAME"
                        sPatientLastname = objBuffer.Rows(iRowCount)("FieldValue").ToString

                    Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                        If sFieldValue <> String.Empty Then
                            sFieldValue = String.Format("{0}/{1}/{2}", sFieldValue.Substring(4, 2), sFieldValue.Substring(6, 2), sFieldValue.Substring(0, 4))

                        End If

                End Select

                ' Codes 1, 2, 4, 8 and 16 go to Abstracts, Abstracts_2, Abstracts_3, Abstracts_4
                ' and Abstracts_5. Code 31, which is 1+2+4+8+16, writes the field to all five
                ' rows. Any other code is ignored.
                Select Case iTableNo
                    Case 1
                        Select Case sFieldName
                            ' The histology and site codes are captured here for the recode
                            ' computation. They still fall through and are written to Abstracts by
                            ' the If block below.
                            Case "HISTTYPEICDO3"
                                sHisTypeICDO3Code = sFieldValue.Trim

                            Case "HISTTYPEICDO2"
                                sHisTypeICDO2Code = sFieldValue.Trim

                            Case "PSITE"
                                sPSiteCode = sFieldValue

                            ' Completed takes iStatus. When iStatus is 0 the value is blanked, and
                            ' the final Else then overwrites DTCASECOMP with an empty string, so
                            ' an incomplete abstract keeps no completion date.
                            Case "DTCASECOMP"
                                odr1(sFieldName) = sFieldValue.TrimEnd(" ")
                                odr1("Completed") = CStr(iStatus)
                                If iStatus = 0 Then
                                    sFieldValue = New String(" "c, 8)
                                End If

                        End Select


                        ' A PROJECT column gets 0 when blank and CInt of the value otherwise. A
                        ' non-numeric value throws, which rolls back the whole save.
                        If sFieldName.IndexOf("PROJECT") >= 0 And sFieldValue.Trim = String.Empty Then
                            'Above to check if the sFieldValue if null so that straight value will be save as 0
                            odr1(sFieldName) = 0
                        ElseIf sFieldName.IndexOf("PROJECT") >= 0 Then
                            'Most likely value from fields with 2 underscores like PROJECT63_2
                            'no sense in casting it to 2 byte integer.
                            odr1(sFieldName) = CInt(sFieldValue)
                        Else
                            odr1(sFieldName) = sFieldValue.TrimEnd(" ")
                        End If


                    Case 2
                        ' Each CSSSF1 to CSSSF25 value is stored, and its matching Flag column is
                        ' set to 0 in the same row.
                        odr2(sFieldName) = sFieldValue.TrimEnd(" ")
                        Select Case sFieldName.ToUpper
                            Case "CSSSF1"
                                odr2("CSSSF1Flag") = 0

                            Case "CSSSF2"
                                odr2("CSSSF2Flag") = 0

                            Case "CSSSF3"
                                odr2("CSSSF3Flag") = 0

                            Case "CSSSF4"
                                odr2("CSSSF4Flag") = 0

                            Case "CSSSF5"
                                odr2("CSSSF5Flag") = 0

                            Case "CSSSF6"
                                odr2("CSSSF6Flag") = 0

                            Case "CSSSF7"
                                odr2("CSSSF7Flag") = 0

                            Case "CSSSF8"
                                odr2("CSSSF8Flag") = 0

                            Case "CSSSF9"
                                odr2("CSSSF9Flag") = 0

                            Case "CSSSF10"
                                odr2("CSSSF10Flag") = 0

                            Case "CSSSF11"
                                odr2("CSSSF11Flag") = 0

                            Case "CSSSF12"
                                odr2("CSSSF12Flag") = 0

                            Case "CSSSF13"
                                odr2("CSSSF13Flag") = 0

                            Case "CSSSF14"
                                odr2("CSSSF14Flag") = 0

                            Case "CSSSF15"
                                odr2("CSSSF15Flag") = 0

                            Case "CSSSF16"
                                odr2("CSSSF16Flag") = 0

                            Case "CSSSF17"
                                odr2("CSSSF17Flag") = 0

                            Case "CSSSF18"
                                odr2("CSSSF18Flag") = 0

                            Case "CSSSF19"
                                odr2("CSSSF19Flag") = 0

                            Case "CSSSF20"
                                odr2("CSSSF20Flag") = 0

                            Case "CSSSF21"
                                odr2("CSSSF21Flag") = 0

                            Case "CSSSF22"
                                odr2("CSSSF22Flag") = 0

                            Case "CSSSF23"
                                odr2("CSSSF23Flag") = 0

                            Case "CSSSF24"
                                odr2("CSSSF24Flag") = 0

                            Case "CSSSF25"
                                odr2("CSSSF25Flag") = 0

                        End Select

                    Case 4
                        ' This runs only when bOffLoad is set. The export date, given as year,
                        ' month, day, is parsed into Abstracts.DateOffLoaded. If it is not a valid
                        ' date it is blanked before being stored in Abstracts_3 below. A
                        ' DATEOFFLOADED field routed to table 1 later in the buffer would replace
                        ' this value.
                        If sFieldName = "DATEEXPORTED" Then
                            If bOffLoad Then
                                'replace DateOffLoaded to DateExported
                                Dim strDate As String = Mid(sFieldValue, 5, 2) & "/" & _
                                                        Mid(sFieldValue, 7, 2) & "/" & _
                                                        Mid(sFieldValue, 1, 4)
                                If IsDate(strDate) Then
                                    odr1("DateOffLoaded") = CDate(strDate)
                                Else
                                    'because DateOffLoaded belong to table 1 and datatype is date
                                    'the value should be either blank or valid date
                                    'for assurance just in case the field value is not blank
                                    'but not datevalue could cause the failure since it somehow
                                    'got into previous condition branch evaluation.
                                    sFieldValue = New String(" "c, 8)
                                End If
                            End If
                        End If

                        If sFieldName = "DATELASTCHGD" Then
                            odr3("DateLastChgd") = sFieldValue.TrimEnd(" ")
                        End If

                        ' When a debugger is attached, this stops on any value longer than its
                        ' declared FieldLength, before it reaches the column.
                        If Debugger.IsAttached AndAlso objBuffer.Rows(iRowCount)("FieldLength") < sFieldValue.Length Then
                            Debugger.Break()
                        End If
                        ' Every code-4 field, including a blanked DATEEXPORTED, ends up in
                        ' Abstracts_3.
                        odr3(sFieldName) = sFieldValue.TrimEnd(" ")

                    Case 8
                        odr4(sFieldName) = sFieldValue.TrimEnd(" ")

                    Case 16
                        odr5(sFieldName) = sFieldValue.TrimEnd(" ")

                    Case 31
                        ' The key field gets the reserved ID in all five rows, which links them.
                        ' This requires a column with that name in every table.
                        odr1(sFieldName) = AbsRefID
                        odr2(sFieldName) = AbsRefID
                        odr3(sFieldName) = AbsRefID
                        odr4(sFieldName) = AbsRefID
                        odr5(sFieldName) = AbsRefID

                End Select
            Next
            'Concat Patient Firstname and Patient Lastname on Abstract Table
            odr1("NameX") = String.Format("{0}, {1}", sPatientLastname.Trim, sPatientFirstname.Trim)
            ' This is set after the loop, so it always replaces any imported DATECREATED with the
            ' current time.
            odr1("DateCreated") = Date.Now
            If Me.App.AutoFillVendor Then
                odr2("VendorName") = "AP " & String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)
            End If

            'Automatic computation for Group sites
            Dim odRecodes As New Recodes() With {
                .HistologyICDO3 = sHisTypeICDO3Code,
                .HistologyICDO2 = sHisTypeICDO2Code,
                .Site = sPSiteCode}
            ' The grpSite columns are filled from Recodes, which is computed from the histology
            ' and site codes captured in the loop. The captured codes stay blank if the buffer has
            ' no such fields.
            odRecodes.Compute()
            odr1("grpSite3") = odRecodes.Recode
            odr1("grpSite2") = odRecodes.SubAggregateRecode
            odr1("grpSite1") = odRecodes.AggregateRecode

            ' Each row's edits are ended before it is added. The added rows are in the Added
            ' state, so Update sends an INSERT for each one.
            odr1.EndEdit()
            odr2.EndEdit()
            odr3.EndEdit()
            odr4.EndEdit()
            odr5.EndEdit()

            odt1.Rows.Add(odr1)
            odt2.Rows.Add(odr2)
            odt3.Rows.Add(odr3)
            odt4.Rows.Add(odr4)
            odt5.Rows.Add(odr5)

            ' The inserts run in table order. A failure in any of them skips the Commit, and the
            ' rollback then also undoes the earlier inserts and the counter update.
            oData1.Update(odt1)
            oData2.Update(odt2)
            oData3.Update(odt3)
            oData4.Update(odt4)
            oData5.Update(odt5)
            odtTrans.Commit()
            bRetVal = True
        Catch ex As Exception
            ' On any failure, the rollback restores the AbsBaseID counter, the message goes to the
            ' log, and the user sees a warning box.
            odtTrans.Rollback()
            Logger.Log.Write("Problem occured in DBManager.SaveImportedAbstract", ex.Message, True)
            MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            bRetVal = False
        Finally
            odt1.Dispose()
            odt2.Dispose()
            odt3.Dispose()
            odt4.Dispose()
            odt5.Dispose()

            oData1.Dispose()
            oData2.Dispose()
            oData3.Dispose()
            oData4.Dispose()
            oData5.Dispose()
            ocmd.Dispose()
        End Try
        ' The result is True only when Commit has completed.
        Return bRetVal
    End Function
End Class
