' Builds one new abstract from an imported buffer of field rows and inserts it into the six
' Abstracts tables in a single OleDb transaction. The routine first takes the next reference ID
' from the AbsBaseID counter. Each buffer row names a column, a target table code and a value; the
' value is padded, reformatted or converted, then written into one of six empty rows shaped from
' the tables' schemas. Derived values such as NameX, DateCreated, the optional vendor stamp and
' the site recodes are added after the loop. The six inserts then run and commit together, or the
' whole save rolls back and False is returned.
Imports System.Data.OleDb
Imports AbstractPlus.Utility
Imports AbstractPlus.Entities
Imports AbstractPlus.Logger

Partial Public Class DataManager

    Public Function SaveImportedAbstract(objBuffer As DataTable, iStatus As Integer, ByRef AbsRefID As Long, _
                                         Optional bOffLoad As Boolean = False) As Boolean
        Dim iCtr As Integer, iTbl As Integer, sFldName As String, sNewVal As String
        Dim sName As String = String.Empty, sLName As String = String.Empty, sICDO3 As String = String.Empty, _
            sICDO2 As String = String.Empty, sPSite As String = String.Empty

        ' Every command below must be enlisted in this transaction, because OleDb rejects commands
        ' run on a connection with a pending transaction unless they carry it.
        Dim txAbsPlus As OleDbTransaction = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)
        ' The 1=2 filter returns no rows, so Fill only supplies the column schema for NewRow, and
        ' the command builders derive their INSERT statements from these SELECTs.
        Dim adAbstracts As New OleDbDataAdapter("SELECT * FROM Abstracts WHERE 1=2", _conAbsPlus)
        Dim adAbstracts_2 As New OleDbDataAdapter("SELECT * FROM Abstracts_2 WHERE 1=2", _conAbsPlus)
        Dim adAbstracts_3 As New OleDbDataAdapter("SELECT * FROM Abstracts_3 WHERE 1=2", _conAbsPlus)
        Dim adAbstracts_4 As New OleDbDataAdapter("SELECT * FROM Abstracts_4 WHERE 1=2", _conAbsPlus)
        Dim adAbstracts_5 As New OleDbDataAdapter("SELECT * FROM Abstracts_5 WHERE 1=2", _conAbsPlus)
        Dim adAbstracts_6 As New OleDbDataAdapter("SELECT * FROM Abstracts_6 WHERE 1=2", _conAbsPlus)
        Dim cbIns1 As New OleDbCommandBuilder(adAbstracts)
        Dim cbIns2 As New OleDbCommandBuilder(adAbstracts_2)
        Dim cbIns3 As New OleDbCommandBuilder(adAbstracts_3)
        Dim cbIns4 As New OleDbCommandBuilder(adAbstracts_4)
        Dim cbIns5 As New OleDbCommandBuilder(adAbstracts_5)
        Dim cbIns6 As New OleDbCommandBuilder(adAbstracts_6)
        Dim cmdBaseID As New OleDbCommand("SELECT BaseID FROM AbsBaseID", _conAbsPlus, txAbsPlus)
        Dim tblAbstracts As New DataTable, tblAbstracts_2 As New DataTable, tblAbstracts_3 As New DataTable, _
            tblAbstracts_4 As New DataTable, tblAbstracts_5 As New DataTable, tblAbstracts_6 As New DataTable

        Try
            ' The counter is read, incremented and written back inside the transaction, so a
            ' rollback also undoes the increment. AbsRefID is ByRef and keeps the new number even
            ' when the save fails, so callers should use it only when True is returned.
            AbsRefID = CLng(cmdBaseID.ExecuteScalar)
            AbsRefID += 1
            cmdBaseID.CommandText = String.Format("UPDATE AbsBaseID SET BaseID = {0}", AbsRefID)
            cmdBaseID.ExecuteNonQuery()

            adAbstracts.SelectCommand.Transaction = txAbsPlus
            adAbstracts_2.SelectCommand.Transaction = txAbsPlus
            adAbstracts_3.SelectCommand.Transaction = txAbsPlus
            adAbstracts_4.SelectCommand.Transaction = txAbsPlus
            adAbstracts_5.SelectCommand.Transaction = txAbsPlus
            adAbstracts_6.SelectCommand.Transaction = txAbsPlus

            ' These are the insert commands the builders generate for Update, so they need the
            ' same transaction as the SELECTs.
            cbIns1.GetInsertCommand.Transaction = txAbsPlus
            cbIns2.GetInsertCommand.Transaction = txAbsPlus
            cbIns3.GetInsertCommand.Transaction = txAbsPlus
            cbIns4.GetInsertCommand.Transaction = txAbsPlus
            cbIns5.GetInsertCommand.Transaction = txAbsPlus
            cbIns6.GetInsertCommand.Transaction = txAbsPlus

            adAbstracts.Fill(tblAbstracts)
            adAbstracts_2.Fill(tblAbstracts_2)
            adAbstracts_3.Fill(tblAbstracts_3)
            adAbstracts_4.Fill(tblAbstracts_4)
            adAbstracts_5.Fill(tblAbstracts_5)
            adAbstracts_6.Fill(tblAbstracts_6)

            Dim rowAbstracts As DataRow = tblAbstracts.NewRow, rowAbstracts_2 As DataRow = tblAbstracts_2.NewRow, _
                rowAbstracts_3 As DataRow = tblAbstracts_3.NewRow, rowAbstracts_4 As DataRow = tblAbstracts_4.NewRow, _
                rowAbstracts_5 As DataRow = tblAbstracts_5.NewRow, rowAbstracts_6 As DataRow = tblAbstracts_6.NewRow

            rowAbstracts.BeginEdit()
            rowAbstracts_2.BeginEdit()
            rowAbstracts_3.BeginEdit()
            rowAbstracts_4.BeginEdit()
            rowAbstracts_5.BeginEdit()
            rowAbstracts_6.BeginEdit()

            ' Each buffer row supplies FieldName, FieldAbstractTable, FieldValue, FieldJustify and
            ' FieldLength, and it writes one column, or for table code 31, one column in all six
            ' rows.
            For iCtr = 0 To objBuffer.Rows.Count - 1
                sFldName = objBuffer.Rows(iCtr).Item("FieldName").ToString.ToUpper
                iTbl = CInt(objBuffer.Rows(iCtr).Item("FieldAbstractTable"))
                ' A DBNull value becomes an empty string, so the padding and trimming below always
                ' work on a string.
                sNewVal = CStr(IIf(IsDBNull(objBuffer.Rows(iCtr).Item("FieldValue")), String.Empty, objBuffer.Rows(iCtr).Item("FieldValue")))

                ' "R" right-aligns with spaces and "Y" left-fills non-empty values with zeros,
                ' both to FieldLength. For example, with FieldLength 5 the value "42" becomes "
                ' 42" or "00042". FieldLength must be at least the trimmed length, otherwise Space
                ' or StrDup raises an error and the save rolls back.
                If Not IsDBNull(objBuffer.Rows(iCtr).Item("FieldJustify")) Then
                    If objBuffer.Rows(iCtr).Item("FieldJustify") = "R" Then sNewVal = String.Format("{0}{1}", Space(objBuffer.Rows(iCtr).Item("FieldLength") - sNewVal.Trim.Length), sNewVal.Trim)
                    If objBuffer.Rows(iCtr).Item("FieldJustify") = "Y" AndAlso sNewVal.Trim.Length > 0 Then sNewVal = String.Format("{0}{1}", StrDup(CInt(objBuffer.Rows(iCtr).Item("FieldLength") - sNewVal.Trim.Length), "0"), sNewVal.Trim)
                End If

                Select Case sFldName.ToUpper
                    ' The names are taken from the raw FieldValue rather than the padded value; a
                    ' DBNull gives an empty string.
                    Case "FIRSTNAME" : sName = objBuffer.Rows(iCtr).Item("FieldValue").ToString
                    Case "LASTNAME" : sLName = objBuffer.Rows(iCtr).Item("FieldValue").ToString
                    ' Converts an eight-character YYYYMMDD value to MM/DD/YYYY by taking
                    ' characters 4–5, 6–7 and then 0–3. DATECREATED is overwritten with the
                    ' current time after the loop in any case.
                    Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED" : If sNewVal <> String.Empty Then sNewVal = String.Format("{0}/{1}/{2}", sNewVal.Substring(4, 2), sNewVal.Substring(6, 2), sNewVal.Substring(0, 4))
                    Case Else 'Do Nothing
                End Select

                ' Table code 1 is Abstracts. Histology and primary site values are collected here
                ' for the recode computation after the loop.
                If iTbl = 1 Then '1
                    If sFldName = "HISTTYPEICDO3" Then sICDO3 = sNewVal.Trim
                    If sFldName = "HISTTYPEICDO2" Then sICDO2 = sNewVal.Trim
                    If sFldName = "PSITE" Then sPSite = sNewVal
                    ' When iStatus is 0, sNewVal is blanked, so the later generic assignment
                    ' overwrites DtCaseComp with an empty string. Otherwise it stores the same
                    ' trimmed value again. Completed always receives the status as text.
                    If sFldName = "DTCASECOMP" Then rowAbstracts.Item(sFldName) = sNewVal.TrimEnd(" ") : rowAbstracts.Item("Completed") = CStr(iStatus) : If iStatus = 0 Then sNewVal = New String(" "c, 8)

                    ' A blank project value stores 0, and any other value must be numeric, because
                    ' a failed CInt aborts the whole save.
                    If sFldName.IndexOf("PROJECT") >= 0 And sNewVal.Trim = String.Empty Then ' Project ids must be stored as integers
                        rowAbstracts.Item(sFldName) = 0
                    ElseIf sFldName.IndexOf("PROJECT") >= 0 Then
                        rowAbstracts.Item(sFldName) = CInt(sNewVal)
                    Else
                        rowAbstracts.Item(sFldName) = sNewVal.TrimEnd(" ")
                    End If
                ElseIf iTbl = 2 Then '2
                    ' Table code 2 is Abstracts_2. Each CSSSFn value that is written resets its
                    ' matching CSSSFnFlag column to 0.
                    rowAbstracts_2.Item(sFldName) = sNewVal.TrimEnd(" ")
                    Select Case sFldName.ToUpper
                        ' VendorName keeps its untrimmed value here. AutoFillVendor can replace it
                        ' after the loop.
                        Case "VENDORNAME" : rowAbstracts_2.Item("VendorName") = sNewVal
                        Case "CSSSF1" : rowAbstracts_2.Item("CSSSF1Flag") = 0
                        Case "CSSSF2" : rowAbstracts_2.Item("CSSSF2Flag") = 0
                        Case "CSSSF3" : rowAbstracts_2.Item("CSSSF3Flag") = 0
                        Case "CSSSF4" : rowAbstracts_2.Item("CSSSF4Flag") = 0
                        Case "CSSSF5" : rowAbstracts_2.Item("CSSSF5Flag") = 0
                        Case "CSSSF6" : rowAbstracts_2.Item("CSSSF6Flag") = 0
                        Case "CSSSF7" : rowAbstracts_2.Item("CSSSF7Flag") = 0
                        Case "CSSSF8" : rowAbstracts_2.Item("CSSSF8Flag") = 0
                        Case "CSSSF9" : rowAbstracts_2.Item("CSSSF9Flag") = 0
                        Case "CSSSF10" : rowAbstracts_2.Item("CSSSF10Flag") = 0
                        Case "CSSSF11" : rowAbstracts_2.Item("CSSSF11Flag") = 0
                        Case "CSSSF12" : rowAbstracts_2.Item("CSSSF12Flag") = 0
                        Case "CSSSF13" : rowAbstracts_2.Item("CSSSF13Flag") = 0
                        Case "CSSSF14" : rowAbstracts_2.Item("CSSSF14Flag") = 0
                        Case "CSSSF15" : rowAbstracts_2.Item("CSSSF15Flag") = 0
                        Case "CSSSF16" : rowAbstracts_2.Item("CSSSF16Flag") = 0
                        Case "CSSSF17" : rowAbstracts_2.Item("CSSSF17Flag") = 0
                        Case "CSSSF18" : rowAbstracts_2.Item("CSSSF18Flag") = 0
                        Case "CSSSF19" : rowAbstracts_2.Item("CSSSF19Flag") = 0
                        Case "CSSSF20" : rowAbstracts_2.Item("CSSSF20Flag") = 0
                        Case "CSSSF21" : rowAbstracts_2.Item("CSSSF21Flag") = 0
                        Case "CSSSF22" : rowAbstracts_2.Item("CSSSF22Flag") = 0
                        Case "CSSSF23" : rowAbstracts_2.Item("CSSSF23Flag") = 0
                        Case "CSSSF24" : rowAbstracts_2.Item("CSSSF24Flag") = 0
                        Case "CSSSF25" : rowAbstracts_2.Item("CSSSF25Flag") = 0
                    End Select
                ElseIf iTbl = 4 Then '4
                    ' Code 4 targets Abstracts_3. In offload mode, the YYYYMMDD export date
                    ' (1-based Mid positions 5–6, 7–8, 1–4) is also stored as DateOffLoaded on the
                    ' main row when it parses. An unparsable value is blanked, which stores an
                    ' empty DATEEXPORTED.
                    If sFldName = "DATEEXPORTED" Then
                        If bOffLoad Then
                            Dim sDateOffLoaded As String = Mid(sNewVal, 5, 2) & "/" & Mid(sNewVal, 7, 2) & "/" & Mid(sNewVal, 1, 4)
                            If IsDate(sDateOffLoaded) Then
                                rowAbstracts.Item("DateOffLoaded") = CDate(sDateOffLoaded)
                            Else
                                sNewVal = New String(" "c, 8)
                            End If
                        End If
                    End If
                    If sFldName = "DATELASTCHGD" Then rowAbstracts_3.Item("DateLastChgd") = sNewVal.TrimEnd(" ")
                    ' Stops only under an attached debugger, when the value is longer than its
                    ' declared FieldLength.
                    If Debugger.IsAttached AndAlso objBuffer.Rows(iCtr).Item("FieldLength") < sNewVal.Length Then Stop
                    rowAbstracts_3.Item(sFldName) = sNewVal.TrimEnd(" ")
                ElseIf iTbl = 8 Then '8
                    rowAbstracts_4.Item(sFldName) = sNewVal.TrimEnd(" ")
                ElseIf iTbl = 16 Then '16
                    rowAbstracts_5.Item(sFldName) = sNewVal.TrimEnd(" ")
                ElseIf iTbl = 32 Then '32
                    rowAbstracts_6.Item(sFldName) = sNewVal.TrimEnd(" ")
                ElseIf iTbl = 31 Then
                    rowAbstracts.Item(sFldName) = AbsRefID
                    rowAbstracts_2.Item(sFldName) = AbsRefID
                    rowAbstracts_3.Item(sFldName) = AbsRefID
                    rowAbstracts_4.Item(sFldName) = AbsRefID
                    rowAbstracts_5.Item(sFldName) = AbsRefID
                    rowAbstracts_6.Item(sFldName) = AbsRefID
                End If
            Next iCtr

            ' Produces "Last, First". When both names are missing, it is ", ".
            rowAbstracts.Item("NameX") = String.Format("{0}, {1}", sLName.Trim, sName.Trim)
            rowAbstracts.Item("DateCreated") = Date.Now
            ' The vendor stamp is built from the running assembly's
            ' Major.Minor.Build.MinorRevision version.
            If App.AutoFillVendor Then rowAbstracts_2.Item("VendorName") = String.Format("AP {0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)

            ' The recodes are computed from the trimmed ICD-O-3 and ICD-O-2 histologies and the
            ' site gathered in the loop. When those fields are absent, the values passed are empty
            ' strings.
            Dim objRecodes As New InterOp.Recodes With {.HistologyICDO3 = sICDO3, .HistologyICDO2 = sICDO2, .Site = sPSite}
            objRecodes.Compute()
            rowAbstracts.Item("grpSite3") = objRecodes.Recode
            rowAbstracts.Item("grpSite2") = objRecodes.SubAggregateRecode
            rowAbstracts.Item("grpSite1") = objRecodes.AggregateRecode

            ' Rows must finish editing and be added to their tables so that they are in the Added
            ' state, which makes Update issue an INSERT for each one.
            rowAbstracts.EndEdit()
            rowAbstracts_2.EndEdit()
            rowAbstracts_3.EndEdit()
            rowAbstracts_4.EndEdit()
            rowAbstracts_5.EndEdit()
            rowAbstracts_6.EndEdit()

            tblAbstracts.Rows.Add(rowAbstracts)
            tblAbstracts_2.Rows.Add(rowAbstracts_2)
            tblAbstracts_3.Rows.Add(rowAbstracts_3)
            tblAbstracts_4.Rows.Add(rowAbstracts_4)
            tblAbstracts_5.Rows.Add(rowAbstracts_5)
            tblAbstracts_6.Rows.Add(rowAbstracts_6)

            ' The inserts run in table order, starting with Abstracts. A failure at any point
            ' leaves nothing committed, because the catch rolls back every earlier insert and the
            ' counter update.
            adAbstracts.Update(tblAbstracts)
            adAbstracts_2.Update(tblAbstracts_2)
            adAbstracts_3.Update(tblAbstracts_3)
            adAbstracts_4.Update(tblAbstracts_4)
            adAbstracts_5.Update(tblAbstracts_5)
            adAbstracts_6.Update(tblAbstracts_6)

            txAbsPlus.Commit()
            Return True
        Catch ex As Exception
            txAbsPlus.Rollback()
            Log.Write("AbstractPlus.DAL\DataManager.DBManager.SaveImportedAbstract" & Environment.NewLine & _
                      "Transaction Rolledback", ex.Message, True)
            MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle, _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Finally
            tblAbstracts.Dispose()
            tblAbstracts_2.Dispose()
            tblAbstracts_3.Dispose()
            tblAbstracts_4.Dispose()
            tblAbstracts_5.Dispose()
            tblAbstracts_6.Dispose()

            adAbstracts.Dispose()
            adAbstracts_2.Dispose()
            adAbstracts_3.Dispose()
            adAbstracts_4.Dispose()
            adAbstracts_5.Dispose()
            adAbstracts_6.Dispose()
            cmdBaseID.Dispose()
        End Try
    End Function

End Class
