' Saves one new abstract, given as NAACCR item/value rows, as a single row in each of six tables
' (Abstracts, Abstracts_2 to Abstracts_6) under one OleDb transaction. A control table maps each
' NAACCR item number to a column name, a target table, a length and a justification rule.
' SaveV210Abstract first takes a new AbsRefID from the AbsBaseID counter and loads empty schemas
' for the six tables. It then fills one row per table from the items, adds derived and default
' columns, and inserts all six rows before committing. On any failure it rolls everything back,
' shows a warning and returns 0 instead of an id.
Imports System.Data.OleDb
Imports AbstractPlus
Imports AbstractPlus.DAL.ImportFieldsEdit
Imports AbstractPlus.Constants
Imports AbstractPlus.Logger
Imports XMLExchangePlus
Imports AbstractPlus.Utility
Imports AbstractPlus.InterOp
Imports AbstractPlus.Entities
Imports AbstractPlus.Messaging

Partial Public Class DataManager

    ''' <summary>
    ''' Returns the new AbsRefID on success and 0 on any exception, so callers can treat 0 as "not
    ''' saved". Every command runs on _conAbsPlus inside oTransaction, so the counter bump and all
    ''' six inserts are committed together or discarded together. The connection must already be
    ''' open, because BeginTransaction is called while the locals are set up, before the Try block.
    ''' </summary>
    Public Function SaveV210Abstract(ByVal AbstractsItemsValues As DataTable, ByVal controlTable As DataTable,
                        ByVal UserID As String, ByVal iStatus As Integer, ByVal sNAACCRVer As String) As Long
        Dim AbsRefID As Long
        Dim Table As Integer
        Dim FieldValue As String
        Dim FieldName As String
        ' The name parts are gathered across the loop and only combined into NameX after every
        ' item has been read.
        Dim FirstNameItem As String = ""
        Dim LastNameItem As String = ""
        ' The histology and site values are captured while items are written to the Abstracts
        ' table and are used later for the site-group recodes; any item missing from the input
        ' stays empty.
        Dim histtypeicdo3 As String = String.Empty
        Dim histtypeicdo2 As String = String.Empty
        Dim site As String = String.Empty
        Dim i As Integer
        Dim xmlNaaccrID As String = ""
        Dim oTransaction As OleDbTransaction = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)

        Dim cmdCount As New OleDbCommand("SELECT baseid FROM AbsBaseID", _conAbsPlus, oTransaction)
        ' WHERE 1=2 returns no rows, so Fill only loads each table's column schema, and NewRow
        ' gets exactly the database columns. The command builders derive their INSERT statements
        ' from these same SELECTs.
        Dim cmdInsPart1 As New OleDbDataAdapter("SELECT * FROM Abstracts WHERE 1=2", _conAbsPlus)
        Dim cmdInsPart2 As New OleDbDataAdapter("SELECT * FROM Abstracts_2 WHERE 1=2", _conAbsPlus)
        Dim cmdInsPart3 As New OleDbDataAdapter("SELECT * FROM Abstracts_3 WHERE 1=2", _conAbsPlus)
        Dim cmdInsPart4 As New OleDbDataAdapter("SELECT * FROM Abstracts_4 WHERE 1=2", _conAbsPlus)
        Dim cmdInsPart5 As New OleDbDataAdapter("SELECT * FROM Abstracts_5 WHERE 1=2", _conAbsPlus)
        Dim cmdInsPart6 As New OleDbDataAdapter("SELECT * FROM Abstracts_6 WHERE 1=2", _conAbsPlus)


        '' 'In .net all update and inserts depends on commandbuilder
        ''BE AWARE: Field Data Type should be exact
        Dim cbPart1 As New OleDbCommandBuilder(cmdInsPart1)
        Dim cbPart2 As New OleDbCommandBuilder(cmdInsPart2)
        Dim cbPart3 As New OleDbCommandBuilder(cmdInsPart3)
        Dim cbPart4 As New OleDbCommandBuilder(cmdInsPart4)
        Dim cbPart5 As New OleDbCommandBuilder(cmdInsPart5)
        Dim cbPart6 As New OleDbCommandBuilder(cmdInsPart6)


        Dim dtPart1 As New DataTable()
        Dim dtPart2 As New DataTable()
        Dim dtPart3 As New DataTable()
        Dim dtPart4 As New DataTable()
        Dim dtPart5 As New DataTable()
        Dim dtPart6 As New DataTable()
        Dim row1, row2, row3, row4, row5, row6 As DataRow

        Try
            Log.Write("Saving new Abstracts ", True)
            ' The counter is raised and read back inside the transaction, so a rollback also
            ' undoes the increment, and a second save waits for this one.
            cmdCount.CommandText = "UPDATE absbaseid SET baseid = baseid + 1"
            cmdCount.ExecuteNonQuery()
            cmdCount.CommandText = "SELECT baseid FROM AbsBaseID"
            AbsRefID = cmdCount.ExecuteScalar

            Dim colControlPaths As DataColumn
            ' Adds an AbsRefID column, defaulting to 0, to the caller's control table when it
            ' lacks one. This changes the DataTable the caller passed in.
            If Not controlTable.Columns.Contains("AbsRefID") Then
                colControlPaths = New DataColumn("AbsRefID", GetType(System.Int32))
                colControlPaths.DefaultValue = 0
                controlTable.Columns.Add(colControlPaths)
            End If
            Log.Write("New AbsRefID " & AbsRefID.ToString, True)

            ' OleDb refuses to run a command on a connection with a pending transaction unless the
            ' command is enlisted in it, so both the schema SELECTs and the generated INSERTs are
            ' given oTransaction before use.
            cmdInsPart1.SelectCommand.Transaction = oTransaction
            cmdInsPart2.SelectCommand.Transaction = oTransaction
            cmdInsPart3.SelectCommand.Transaction = oTransaction
            cmdInsPart4.SelectCommand.Transaction = oTransaction
            cmdInsPart5.SelectCommand.Transaction = oTransaction
            cmdInsPart6.SelectCommand.Transaction = oTransaction


            '' Setting Transaction
            cbPart1.GetInsertCommand.Transaction = oTransaction
            cbPart2.GetInsertCommand.Transaction = oTransaction
            cbPart3.GetInsertCommand.Transaction = oTransaction
            cbPart4.GetInsertCommand.Transaction = oTransaction
            cbPart5.GetInsertCommand.Transaction = oTransaction
            cbPart6.GetInsertCommand.Transaction = oTransaction


            cmdInsPart1.Fill(dtPart1)
            cmdInsPart2.Fill(dtPart2)
            cmdInsPart3.Fill(dtPart3)
            cmdInsPart4.Fill(dtPart4)
            cmdInsPart5.Fill(dtPart5)
            cmdInsPart6.Fill(dtPart6)

            row1 = dtPart1.NewRow
            row2 = dtPart2.NewRow
            row3 = dtPart3.NewRow
            row4 = dtPart4.NewRow
            row5 = dtPart5.NewRow
            row6 = dtPart6.NewRow

            ' The six rows stay in edit mode for the whole loop and are only closed with EndEdit
            ' just before they are added to their tables.
            row1.BeginEdit()
            row2.BeginEdit()
            row3.BeginEdit()
            row4.BeginEdit()
            row5.BeginEdit()
            row6.BeginEdit()


            For i = 0 To AbstractsItemsValues.Rows.Count - 1 'loop in all Edited Values
                ' CInt throws on a blank or non-numeric item number, and the Catch then rolls back
                ' the whole save.
                Dim currentNAACCRItem As Integer = CInt(AbstractsItemsValues.Rows(i).Item("NAACCRItemNumber").ToString)
                xmlNaaccrID = AbstractsItemsValues.Rows(i).Item("XML_NAACCR_ID").ToString

                ' FieldNumber is compared as a quoted string, and only the first matching control
                ' row is used. Items with no match are logged and skipped rather than failing the
                ' save.
                Dim filteredRow() = controlTable.Select("FieldNumber= '" & currentNAACCRItem & "'")

                If filteredRow.Length > 0 Then
                    FieldName = filteredRow(0)("FieldName").ToString.ToUpper

                    ' A control row with a blank target table makes the save fail: the user sees
                    ' this message, and the thrown exception leads to the rollback and a second
                    ' message from the Catch.
                    If filteredRow(0)("FieldAbstractTable").ToString.Trim = "" Then
                        MessageBox.Show(FieldName & " is Not mapped to Abstract Table")
                        Throw New Exception(FieldName & " is Not mapped to Abstract Table")
                    End If

                    Table = CInt(filteredRow(0)("FieldAbstractTable"))
                    ' A DBNull value becomes an empty string, so the rules below always get a
                    ' string.
                    FieldValue = CStr(IIf(IsDBNull(AbstractsItemsValues.Rows(i).Item("FieldValue")), String.Empty, AbstractsItemsValues.Rows(i).Item("FieldValue")))

                    If Not IsDBNull(filteredRow(0)("FieldJustify")) Then
                        ' R pads on the left with spaces to FieldLength. For example, length 5 and
                        ' value "42" give "   42".
                        If filteredRow(0)("FieldJustify").ToString = "R" Then
                            FieldValue = Space(filteredRow(0)("FieldLength") - FieldValue.Trim.Length) & FieldValue.Trim
                        End If
                        ' Y pads on the left with zeros, but only when the value is not blank. For
                        ' example, length 4 and value "7" give "0007". A blank value stays empty
                        ' instead of becoming all zeros.
                        If filteredRow(0)("FieldJustify").ToString = "Y" Then
                            If FieldValue.Trim.Length > 0 Then
                                FieldValue = StrDup(CInt(filteredRow(0)("FieldLength") - FieldValue.Trim.Length), "0") & FieldValue.Trim
                            End If

                        End If
                    End If

                    Select Case FieldName.ToUpper
                        Case "FIRSTNAME"
                            ' Both names take the raw FieldValue from the input, not the justified
                            ' value above, so NameX is built from the unpadded text.
                            FirstNameItem = AbstractsItemsValues.Rows(i).Item("FieldValue") & String.Empty
                        Case "LASTNAME"
                            LastNameItem = AbstractsItemsValues.Rows(i).Item("FieldValue") & String.Empty
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If FieldValue <> String.Empty Then
                                ' Reorders an eight-character yyyyMMdd value into MM/dd/yyyy:
                                ' characters 4-5 give the month, 6-7 the day and 0-3 the year. Any
                                ' non-empty value shorter than eight characters throws and rolls
                                ' back the save.
                                FieldValue = String.Format("{0}/{1}/{2}", FieldValue.Substring(4, 2), FieldValue.Substring(6, 2), FieldValue.Substring(0, 4))

                            End If
                    End Select

                    ' Table picks which of the six rows gets the value. A value that matches no
                    ' case is dropped without notice.
                    Select Case Table
                        Case Abstract.PreCSSAbstractTable
                            If FieldName = "HISTTYPEICDO3" Then
                                histtypeicdo3 = FieldValue
                            End If
                            If FieldName = "HISTTYPEICDO2" Then
                                histtypeicdo2 = FieldValue
                            End If
                            If FieldName = "PSITE" Then
                                site = FieldValue
                            End If

                            ' Columns whose names contain PROJECT are stored as integers: blank
                            ' becomes 0, and a non-numeric value makes CInt throw.
                            If FieldName.IndexOf("PROJECT") >= 0 And FieldValue.Trim = String.Empty Then
                                row1(FieldName) = 0
                            ElseIf FieldName.IndexOf("PROJECT") >= 0 Then
                                row1(FieldName) = CInt(FieldValue)
                            Else
                                ' Only trailing spaces are trimmed, so the leading spaces added by
                                ' right justification are kept.
                                row1(FieldName) = FieldValue.TrimEnd(CType(" ", Char))
                            End If

                        Case Abstract.FirstCSSTable
                            row2(FieldName) = FieldValue.TrimEnd(CType(" ", Char))
                            Select Case FieldName.ToUpper
                                Case "CSSSF1"
                                    ' Each CSS site-specific factor also sets its matching Flag
                                    ' column to -1 (VB True) when the control row marks the field
                                    ' as protected, and to 0 otherwise.
                                    row2("CSSSF1Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF2"
                                    row2("CSSSF2Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF3"
                                    row2("CSSSF3Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF4"
                                    row2("CSSSF4Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF5"
                                    row2("CSSSF5Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF6"
                                    row2("CSSSF6Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF7"
                                    row2("CSSSF7Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF8"
                                    row2("CSSSF8Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF9"
                                    row2("CSSSF9Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF10"
                                    row2("CSSSF10Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF11"
                                    row2("CSSSF11Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF12"
                                    row2("CSSSF12Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF13"
                                    row2("CSSSF13Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF14"
                                    row2("CSSSF14Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF15"
                                    row2("CSSSF15Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF16"
                                    row2("CSSSF16Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF17"
                                    row2("CSSSF17Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF18"
                                    row2("CSSSF18Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF19"
                                    row2("CSSSF19Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF20"
                                    row2("CSSSF20Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF21"
                                    row2("CSSSF21Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF22"
                                    row2("CSSSF22Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF23"
                                    row2("CSSSF23Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF24"
                                    row2("CSSSF24Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                                Case "CSSSF25"
                                    row2("CSSSF25Flag") = IIf(filteredRow(0)("FieldProtected"), -1, 0)
                            End Select

                        Case Abstract.SecondCSSTable
                            row3(FieldName) = FieldValue.TrimEnd(CType(" ", Char))

                        Case Abstract.ThirdCSSTable
                            row4(FieldName) = FieldValue.TrimEnd(CType(" ", Char))

                        Case Abstract.FirstDIAGLABTable
                            row5(FieldName) = FieldValue.TrimEnd(CType(" ", Char))
                        Case Abstract.SecondDIAGLABTable
                            row6(FieldName) = FieldValue.TrimEnd(CType(" ", Char))

                        ' For fields mapped to every table, the column with that name gets the new
                        ' AbsRefID in all six rows, whatever the incoming value was.
                        Case Abstract.ALLTables
                            row1(FieldName) = AbsRefID
                            row2(FieldName) = AbsRefID
                            row3(FieldName) = AbsRefID
                            row4(FieldName) = AbsRefID
                            row5(FieldName) = AbsRefID
                            row6(FieldName) = AbsRefID

                    End Select
                Else
                    Log.Write("AbstractPlus.DAL\DataManager.DBManager.SaveNewAbstract", "NAACCR Item " & currentNAACCRItem & " xml Naaccr ID " & xmlNaaccrID & " is not selected for Abstracts Plus in Control Table ", True)
                End If
                ' AbsRefID is set on all six rows on every pass, so it links the six inserted rows
                ' even when no item maps to that column. This only happens when the input has at
                ' least one row.
                row1("AbsRefID") = AbsRefID
                row2("AbsRefID") = AbsRefID
                row3("AbsRefID") = AbsRefID
                row4("AbsRefID") = AbsRefID
                row5("AbsRefID") = AbsRefID
                row6("AbsRefID") = AbsRefID


            Next


            ' DateLastChgd is always today, in yyyyMMdd form, replacing any incoming value.
            row3("DateLastChgd") = Format(Today, "yyyyMMdd")
            'for some odd reason command builder changes the order of columns
            '' so if data type are not matched it throws error- I buldozed by making all colums are text
            row1("NameX") = String.Format("{0}, {1}", LastNameItem.Trim, FirstNameItem.Trim)
            ' The caller's status is stored as Completed, and the case-completion date is stamped
            ' only for the two completed statuses.
            row1.Item("Completed") = iStatus

            Select Case iStatus
                Case AbstractCompleted.Yes, AbstractCompleted.YesEditOverride
                    row1("DtCaseComp") = Format(Today, "yyyyMMdd")
            End Select

            'F2LMappings
            row2.Item("RecType") = "A"
            ' Every saved row is marked as record type A with the NAACCR version passed in by the
            ' caller.
            row2.Item("NAACCRRecVer") = sNAACCRVer

            ' This is set after the loop, so it replaces any DateCreated value from the input,
            ' including one reformatted above.
            row1("DateCreated") = Date.Now
            ' VendorName is "AP " followed by the running application's
            ' Major.Minor.Build.MinorRevision.
            row2("VendorName") = "AP " & String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)
            ' The abstractor is filled with the user id only when the input left it blank and the
            ' AutoFillAbstractor setting is on. Concatenating String.Empty turns a DBNull column
            ' into an empty string for the test.
            If String.IsNullOrEmpty(row1("abstractor") & String.Empty) AndAlso App.AutoFillAbstractor Then
                row1("abstractor") = String.Format("{0}", UserID)
            End If


            ' A missing case-initiated date defaults to today, in yyyyMMdd form.
            If String.IsNullOrEmpty(row1("DateCaseInitiated") & String.Empty) Then
                row1("DateCaseInitiated") = String.Format("{0}", Format(Today, "yyyyMMdd"))
            End If
            ' The three site-group columns are derived from the ICD-O-3 histology, the ICD-O-2
            ' histology and the primary site captured during the loop.
            Dim oRecode As New Recodes With {.HistologyICDO3 = histtypeicdo3, .HistologyICDO2 = histtypeicdo2, .Site = site}
            oRecode.Compute()
            row1("grpSite3") = oRecode.Recode
            row1("grpSite2") = oRecode.SubAggregateRecode
            row1("grpSite1") = oRecode.AggregateRecode
            row1.EndEdit()
            row2.EndEdit()
            row3.EndEdit()
            row4.EndEdit()
            row5.EndEdit()
            row6.EndEdit()

            ' Rows must be added to their tables after EndEdit so that Update sees each one as an
            ' added row and runs the builder's INSERT for it.
            dtPart1.Rows.Add(row1)
            dtPart2.Rows.Add(row2)
            dtPart3.Rows.Add(row3)
            dtPart4.Rows.Add(row4)
            dtPart5.Rows.Add(row5)
            dtPart6.Rows.Add(row6)

            ' Inserts run in table order, Abstracts first. A failure in any of them skips Commit
            ' and goes to the rollback.
            cmdInsPart1.Update(dtPart1)
            cmdInsPart2.Update(dtPart2)
            cmdInsPart3.Update(dtPart3)
            cmdInsPart4.Update(dtPart4)
            cmdInsPart5.Update(dtPart5)
            cmdInsPart6.Update(dtPart6)

            oTransaction.Commit()

            Return AbsRefID

        Catch ex As Exception
            ' Rolling back also undoes the AbsBaseID increment, so a failed save does not use up
            ' an id.
            oTransaction.Rollback()

            Dim tableName = String.Empty
            ' The reported table comes from Table as the loop last left it, which is the mapping
            ' of the last item processed.
            Select Case Table
                Case Abstract.PreCSSAbstractTable
                    tableName = "Abstracts"
                Case Abstract.FirstCSSTable
                    tableName = "Abstracts_2"
                Case Abstract.SecondCSSTable
                    tableName = "Abstracts_3"
                Case Abstract.ThirdCSSTable
                    tableName = "Abstracts_4"
                Case Abstract.FirstDIAGLABTable
                    tableName = "Abstracts_5"
                Case Abstract.SecondDIAGLABTable
                    tableName = "Abstracts_6"
                Case Abstract.ALLTables
                    tableName = "All Abstracts Table"
            End Select


            ' The logged command text is the baseid SELECT, not the failing insert.
            Log.Write("AbstractPlus.DAL\DataManager.DBManager.SaveNewAbstract", ex.Message & Chr(13) & Chr(10) & cmdCount.CommandText, True)
            MessageBox.Show(ex.Message & Chr(13) & Chr(10) & "Table Name " & tableName, My.Resources.SaveRecordFailureTitle, _
                                       MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' 0 is the failure result. The user has already been warned here, so callers do not
            ' need to show a second message.
            Return 0
        Finally
            ' The tables, adapters and counter command are disposed on both the success and the
            ' failure paths.
            dtPart1.Dispose()
            dtPart2.Dispose()
            dtPart3.Dispose()
            dtPart4.Dispose()
            dtPart5.Dispose()
            dtPart6.Dispose()
            cmdInsPart1.Dispose()
            cmdInsPart2.Dispose()
            cmdInsPart3.Dispose()
            cmdInsPart4.Dispose()
            cmdInsPart5.Dispose()
            cmdInsPart6.Dispose()
            cmdCount.Dispose()
        End Try

    End Function

End Class
