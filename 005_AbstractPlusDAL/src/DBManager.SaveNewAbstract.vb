' Saves one new cancer abstract as a single database transaction spread over five tables. It first
' increments the shared AbsBaseID counter and takes the new value as the case key. It then reads
' an empty copy of each Abstracts table to get its columns and lets command builders generate the
' INSERT statements. Each layout row's value is formatted and routed into one of five new rows by
' its FieldAbstractTable bit value. Derived columns (name, dates, status, vendor, site recodes)
' are added last, before all five inserts are committed or the whole save is rolled back.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports AbstractPlus.Utility
Imports AbstractPlus.Entities
Imports AbstractPlus.InterOp
Imports AbstractPlus.Logger
Imports Microsoft.VisualBasic.FileIO

Partial Public Class DBManager

    ''' <summary>
    ''' This saves a new abstract
    ''' </summary>
    ''' <param name="AbsRefID">This is the abstract reference number</param>
    ''' <param name="objNAACCRLayout">This is a data table containing a copy of the NAACCR
    ''' layout that has already been populated with user input.</param>
    ''' <param name="UserID">This is the abstractors ID that must be updated as the abstractor</param>
    ''' <param name="iStatus">This is the status of the case</param>
    ''' <param name="sNAACCRVer">This is the NAACCR version to be recorded in
    ''' this abstract.</param>
    ''' <returns>Returns the Abstract number that was saved. If the reference number
    ''' returned is different from he one originally passed in, the system has assigned
    ''' a new number to the case</returns>
    Public Function SaveNewAbstract(ByVal AbsRefID As Long,
                             ByVal objNAACCRLayout As DataTable,
                             ByVal UserID As String,
                             ByVal iStatus As Int32,
                             ByVal sNAACCRVer As String) As Long

        Dim sValue As String
        Dim iTable As Int32
        Dim sNAACCRFldNme As String
        Dim sFirstName As String = String.Empty
        Dim sLastName As String = String.Empty
        Dim sHIST3 As String = String.Empty
        Dim sHIST2 As String = String.Empty
        Dim sPSITE As String = String.Empty
        ' Kept so the Catch block can hand back the caller's number when the save fails; on
        ' success the caller's value is replaced by the counter value.
        Dim lPassedRefID As Long = AbsRefID

        ' One ReadCommitted transaction covers the counter update and all five inserts, so a
        ' failure anywhere also undoes the counter increment.
        Dim trnBaseID As OleDbTransaction = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)

        ' Created with a SELECT but reused for the UPDATE below; it is bound to the transaction
        ' from the start.
        Dim cmdBaseID As New OleDbCommand("SELECT baseid FROM AbsBaseID", _conAbsPlus, trnBaseID)
        ' The WHERE 1=2 filter returns no rows, so Fill only loads each table's column schema for
        ' building new rows and INSERT commands.
        Dim daAbstracts As New OleDbDataAdapter("SELECT * FROM Abstracts WHERE 1=2", _conAbsPlus)
        Dim daAbstracts_2 As New OleDbDataAdapter("SELECT * FROM Abstracts_2 WHERE 1=2", _conAbsPlus)
        Dim daAbstracts_3 As New OleDbDataAdapter("SELECT * FROM Abstracts_3 WHERE 1=2", _conAbsPlus)
        Dim daAbstracts_4 As New OleDbDataAdapter("SELECT * FROM Abstracts_4 WHERE 1=2", _conAbsPlus)
        Dim daAbstracts_5 As New OleDbDataAdapter("SELECT * FROM Abstracts_5 WHERE 1=2", _conAbsPlus)

        ' Each command builder derives its adapter's INSERT command from the schema that adapter's
        ' SELECT returns.
        Dim cb As New OleDbCommandBuilder(daAbstracts)
        Dim cb2 As New OleDbCommandBuilder(daAbstracts_2)
        Dim cb3 As New OleDbCommandBuilder(daAbstracts_3)
        Dim cb4 As New OleDbCommandBuilder(daAbstracts_4)
        Dim cb5 As New OleDbCommandBuilder(daAbstracts_5)

        Dim dtAbsText As New DataTable
        Dim dtAbsText2 As New DataTable
        Dim dtAbsText3 As New DataTable
        Dim dtAbsText4 As New DataTable
        Dim dtAbsText5 As New DataTable

        Try
            'increment the base id
            cmdBaseID.CommandText = "UPDATE absbaseid SET baseid = baseid + 1"
            cmdBaseID.ExecuteNonQuery()

            cmdBaseID.CommandText = "SELECT baseid FROM AbsBaseID"
            ' The scalar is converted implicitly to Long and overwrites the parameter.
            AbsRefID = cmdBaseID.ExecuteScalar

            ' OleDb requires every command on a connection with a pending transaction to carry
            ' that transaction, so both the schema SELECTs and the generated INSERTs are bound to
            ' it before use.
            daAbstracts.SelectCommand.Transaction = trnBaseID
            daAbstracts_2.SelectCommand.Transaction = trnBaseID
            daAbstracts_3.SelectCommand.Transaction = trnBaseID
            daAbstracts_4.SelectCommand.Transaction = trnBaseID
            daAbstracts_5.SelectCommand.Transaction = trnBaseID

            cb.GetInsertCommand.Transaction = trnBaseID
            cb2.GetInsertCommand.Transaction = trnBaseID
            cb3.GetInsertCommand.Transaction = trnBaseID
            cb4.GetInsertCommand.Transaction = trnBaseID
            cb5.GetInsertCommand.Transaction = trnBaseID

            ' Fill runs here, after the SELECT commands were bound to the transaction.
            daAbstracts.Fill(dtAbsText)
            daAbstracts_2.Fill(dtAbsText2)
            daAbstracts_3.Fill(dtAbsText3)
            daAbstracts_4.Fill(dtAbsText4)
            daAbstracts_5.Fill(dtAbsText5)

            Dim rowAbsText As DataRow = dtAbsText.NewRow
            Dim rowAbsText2 As DataRow = dtAbsText2.NewRow
            Dim rowAbsText3 As DataRow = dtAbsText3.NewRow
            Dim rowAbsText4 As DataRow = dtAbsText4.NewRow
            Dim rowAbsText5 As DataRow = dtAbsText5.NewRow

            'NAACCR arrays
            rowAbsText.BeginEdit()
            rowAbsText2.BeginEdit()
            rowAbsText3.BeginEdit()
            rowAbsText4.BeginEdit()
            rowAbsText5.BeginEdit()

            Dim i As Int32

            Dim sDate As String

            ' Each layout row names one column, its value, its formatting rules and the table
            ' bitmask that decides which new row gets it.
            For i = 0 To objNAACCRLayout.Rows.Count - 1

                sNAACCRFldNme = objNAACCRLayout.Rows(i).Item("FieldName").ToString.ToUpper
                iTable = CInt(objNAACCRLayout.Rows(i).Item("FieldAbstractTable"))

                'Get the value 
                sValue = IIf(IsDBNull(objNAACCRLayout.Rows(i).Item("FieldValue")), String.Empty, objNAACCRLayout.Rows(i).Item("FieldValue"))

                'If the FIELD is a fixedfield that HAS a white space, show that value as 
                '0 IF JUSTIFY=Y AND THERE IS NON WHITESPACE VALUE
                '0 IF JUSTIFY=B AND THERE IS NON WHITESPACE VALUE
                If Not IsDBNull(objNAACCRLayout.Rows(i).Item("FieldJustify")) Then

                    If objNAACCRLayout.Rows(i).Item("FieldJustify") = "R" Then

                        'Right justified , left fill with spaces
                        sValue = Space(objNAACCRLayout.Rows(i).Item("FieldLength") - sValue.Trim.Length) & sValue.Trim

                    End If

                    If objNAACCRLayout.Rows(i).Item("FieldJustify") = "Y" Then

                        'FIXED field that HAS a white space convert to 0
                        'FIXED field that is EMPTY do not convert to 0
                        'The FIELD cannot be empty as that would also mean whitespace
                        'The ONLY condition that remains is whitespace has a non whitespace value present

                        If sValue.Trim.Length > 0 Then

                            'FIXED field, fill left with zero                           
                            sValue = StrDup(objNAACCRLayout.Rows(i).Item("FieldLength") - sValue.Trim.Length, "0") & sValue.Trim

                        End If

                    End If

                    ' "B" is handled exactly like "Y": non-blank values are left-filled with zeros
                    ' to FieldLength.
                    If objNAACCRLayout.Rows(i).Item("FieldJustify") = "B" Then

                        'FIXED field that HAS a white space convert to 0
                        'FIXED field that is EMPTY do not convert to 0
                        'The FIELD cannot be empty as that would also mean whitespace
                        'The ONLY condition that remains is whitespace has a non whitespace value present

                        If sValue.Trim.Length > 0 Then

                            'FIXED field, fill left with zero                           
                            sValue = StrDup(objNAACCRLayout.Rows(i).Item("FieldLength") - sValue.Trim.Length, "0") & sValue.Trim

                        End If

                    End If

                End If

                Select Case sNAACCRFldNme.ToUpper

                    Case "FIRSTNAME"

                        'Store for building NameX column
                        sFirstName = objNAACCRLayout.Rows(i).Item("FieldValue") & String.Empty

                    Case "LASTNAME"

                        'Store for building NameX column
                        sLastName = objNAACCRLayout.Rows(i).Item("FieldValue") & String.Empty

                    ' These fields arrive as CCYYMMDD and are rearranged into MM/DD/CCYY by taking
                    ' characters 4-5, 6-7 and 0-3; a non-empty value shorter than eight characters
                    ' throws and the whole save rolls back.
                    Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"

                        If sValue <> String.Empty Then

                            'Since all these dates are character, convert
                            'each date to MM/DD/YYYY from the NAACCR
                            'standard of CCYYMMDD
                            sDate = String.Format("{0}/{1}/{2}",
                                sValue.Substring(4, 2),
                                sValue.Substring(6, 2),
                                sValue.Substring(0, 4))

                            sValue = sDate

                        End If

                End Select

                ' FieldAbstractTable is a bit value: 1, 2, 4, 8 and 16 map to Abstracts through
                ' Abstracts_5, and 31 (1+2+4+8+16) marks a field written to all five rows; any
                ' other value is not stored.
                Select Case iTable

                    '*************************************************************************
                    'abstracts
                    '*************************************************************************

                    Case 1

                        ' Histology and primary site values are held until after the loop, because
                        ' the group-site recode needs all three together.
                        Select Case sNAACCRFldNme

                            Case "HISTTYPEICDO3"

                                'Store for Grp_site recode derivation
                                sHIST3 = sValue

                            Case "HISTTYPEICDO2"

                                'Store for Grp_site recode derivation
                                sHIST2 = sValue

                            Case "PSITE"

                                'Store for Grp_site recode derivation
                                sPSITE = sValue

                        End Select

                        ' Columns whose name contains PROJECT are numeric: a blank value is stored
                        ' as 0, anything else goes through CInt, so a non-numeric value throws and
                        ' rolls back the save.
                        If sNAACCRFldNme.IndexOf("PROJECT") >= 0 And sValue.Trim = String.Empty Then
                            rowAbsText.Item(sNAACCRFldNme) = 0
                        ElseIf sNAACCRFldNme.IndexOf("PROJECT") >= 0 Then
                            rowAbsText.Item(sNAACCRFldNme) = CInt(sValue)
                        Else
                            rowAbsText.Item(sNAACCRFldNme) = sValue.TrimEnd(" "c)
                        End If

                        '********************************************************************
                        'add the protection flags to the ABSTRACTS_2 table
                        '********************************************************************

                    Case 2

                        ' The value is stored first, then CSSSF1 to CSSSF25 also record their
                        ' FieldProtected state in a matching Flag column.
                        rowAbsText2.Item(sNAACCRFldNme) = sValue.TrimEnd(" "c)

                        Select Case sNAACCRFldNme.ToUpper

                            ' CInt(CBool(True)) in Visual Basic is -1, so a protected field stores
                            ' -1 and an unprotected one stores 0.
                            Case "CSSSF1" : rowAbsText2.Item("CSSSF1Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF2" : rowAbsText2.Item("CSSSF2Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF3" : rowAbsText2.Item("CSSSF3Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF4" : rowAbsText2.Item("CSSSF4Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF5" : rowAbsText2.Item("CSSSF5Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF6" : rowAbsText2.Item("CSSSF6Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF7" : rowAbsText2.Item("CSSSF7Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF8" : rowAbsText2.Item("CSSSF8Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF9" : rowAbsText2.Item("CSSSF9Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF10" : rowAbsText2.Item("CSSSF10Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF11" : rowAbsText2.Item("CSSSF11Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF12" : rowAbsText2.Item("CSSSF12Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF13" : rowAbsText2.Item("CSSSF13Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF14" : rowAbsText2.Item("CSSSF14Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF15" : rowAbsText2.Item("CSSSF15Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF16" : rowAbsText2.Item("CSSSF16Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF17" : rowAbsText2.Item("CSSSF17Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF18" : rowAbsText2.Item("CSSSF18Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF19" : rowAbsText2.Item("CSSSF19Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF20" : rowAbsText2.Item("CSSSF20Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF21" : rowAbsText2.Item("CSSSF21Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF22" : rowAbsText2.Item("CSSSF22Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF23" : rowAbsText2.Item("CSSSF23Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF24" : rowAbsText2.Item("CSSSF24Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                            Case "CSSSF25" : rowAbsText2.Item("CSSSF25Flag") = CInt(CBool(objNAACCRLayout.Rows(i).Item("FieldProtected")))

                        End Select

                    Case 4

                        rowAbsText3.Item(sNAACCRFldNme) = sValue.TrimEnd(" "c)

                    Case 8

                        rowAbsText4.Item(sNAACCRFldNme) = sValue.TrimEnd(" "c)

                    Case 16

                        rowAbsText5.Item(sNAACCRFldNme) = sValue.TrimEnd(" "c)

                    ' The key field gets the new counter value rather than any value from the
                    ' layout, so all five rows share the same key.
                    Case 31

                        'Insert key
                        rowAbsText.Item(sNAACCRFldNme) = AbsRefID
                        rowAbsText2.Item(sNAACCRFldNme) = AbsRefID
                        rowAbsText3.Item(sNAACCRFldNme) = AbsRefID
                        rowAbsText4.Item(sNAACCRFldNme) = AbsRefID
                        rowAbsText5.Item(sNAACCRFldNme) = AbsRefID

                End Select

            Next

            ' Set after the loop, so it always overrides any DateLastChgd value the layout
            ' supplied.
            rowAbsText3.Item("DateLastChgd") = Format(Today, "yyyyMMdd")
            ' Built as "LAST, FIRST" from trimmed names; if both names are missing the column gets
            ' ", ".
            rowAbsText.Item("NameX") = String.Format("{0}, {1}", sLastName.Trim, sFirstName.Trim)

            ' The status is stored as given, and only the two completed statuses also stamp the
            ' completion date.
            rowAbsText.Item("Completed") = iStatus

            Select Case iStatus

                Case AbstractStatus.Completed, AbstractStatus.CompletedButReadyToPrint

                    'Complete
                    rowAbsText.Item("DtCaseComp") = Format(Today, "yyyyMMdd")

            End Select

            rowAbsText2.Item("RecType") = "A"
            ' NAACCRRecVer comes from the caller, not from the layout, overriding any layout value
            ' for that column.
            rowAbsText2.Item("NAACCRRecVer") = sNAACCRVer

            ' This replaces any DATECREATED value converted in the loop with the current date and
            ' time.
            rowAbsText.Item("DateCreated") = Now

            ' The vendor string is "AP " followed by the running assembly's
            ' Major.Minor.Build.MinorRevision numbers.
            rowAbsText2.Item("VendorName") = "AP " &
                String.Format("{0}.{1}.{2}.{3}",
                              My.Application.Info.Version.Major,
                              My.Application.Info.Version.Minor,
                              My.Application.Info.Version.Build,
                              My.Application.Info.Version.MinorRevision)


            ' The user ID is only filled in when the layout left the abstractor empty and the
            ' application setting allows auto-fill; a supplied abstractor is never replaced.
            If String.IsNullOrEmpty(rowAbsText.Item("abstractor") & String.Empty) Then
                If App.AutoFillAbstractor Then
                    rowAbsText.Item("abstractor") = String.Format("{0}", UserID)
                End If
            End If

            ' Defaults the initiation date to today in yyyyMMdd form only when the layout gave
            ' none.
            If String.IsNullOrEmpty(rowAbsText.Item("DateCaseInitiated") & String.Empty) Then
                rowAbsText.Item("DateCaseInitiated") = String.Format("{0}", Format(Today, "yyyyMMdd"))
            End If

            ' Uses the histology and site values captured from table 1 fields; any of them missing
            ' from the layout is passed as an empty string.
            Dim grpSite As New Recodes() With {.HistologyICDO3 = sHIST3, .HistologyICDO2 = sHIST2, .Site = sPSITE}
            grpSite.Compute()

            ' The three recode outputs fill grpSite3, grpSite2 and grpSite1 from most specific to
            ' aggregate.
            rowAbsText.Item("grpSite3") = grpSite.Recode
            rowAbsText.Item("grpSite2") = grpSite.SubAggregateRecode
            rowAbsText.Item("grpSite1") = grpSite.AggregateRecode

            rowAbsText.EndEdit()
            rowAbsText2.EndEdit()
            rowAbsText3.EndEdit()
            rowAbsText4.EndEdit()
            rowAbsText5.EndEdit()

            ' Rows.Add marks each row as Added, which is what makes Update issue an INSERT for it.
            dtAbsText.Rows.Add(rowAbsText)
            dtAbsText2.Rows.Add(rowAbsText2)
            dtAbsText3.Rows.Add(rowAbsText3)
            dtAbsText4.Rows.Add(rowAbsText4)
            dtAbsText5.Rows.Add(rowAbsText5)

            'Update the database
            daAbstracts.Update(dtAbsText)
            daAbstracts_2.Update(dtAbsText2)
            daAbstracts_3.Update(dtAbsText3)
            daAbstracts_4.Update(dtAbsText4)
            daAbstracts_5.Update(dtAbsText5)

            ' Commit also makes the counter increment permanent, so the returned number is
            ' reserved for this case.
            trnBaseID.Commit()

            'Return the reference number
            Return AbsRefID

        Catch ex As Exception
            ' Rollback undoes the counter increment and any inserts already sent; the error is
            ' logged and shown to the user instead of being rethrown.
            trnBaseID.Rollback()
            Log.Write("Problem occurred in DBManager.SaveNewAbstract", ex.Message, True)
            MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Returning the caller's original number lets the caller tell a failed save from a
            ' successful one, which returns the new counter value.
            Return lPassedRefID
        Finally
            ' Runs on both paths, releasing the schema tables, adapters and counter command after
            ' the commit or rollback.
            dtAbsText.Dispose()
            dtAbsText2.Dispose()
            dtAbsText3.Dispose()
            dtAbsText4.Dispose()
            dtAbsText5.Dispose()
            daAbstracts.Dispose()
            daAbstracts_2.Dispose()
            daAbstracts_3.Dispose()
            daAbstracts_4.Dispose()
            daAbstracts_5.Dispose()
            cmdBaseID.Dispose()

        End Try

    End Function
End Class
