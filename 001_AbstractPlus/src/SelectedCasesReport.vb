' Searches the ABSTRACTS table using the filter fields, shows the matching cases in a grid with a
' check column, and passes the checked cases to the shared report generator as one SQL statement.
' Query builds a SELECT for the current database type, and BuildWhereClause turns the fields into
' a WHERE clause, which is saved for later. Print builds a narrower SELECT and reuses that saved
' filter. It narrows it to the checked IDs and takes the ORDER BY from the last grid sort. Paired
' KeyDown and KeyPress handlers share a flag to block non-digit keys in the ID fields. A second
' flag stops the select-all box from clearing every row when a single cell is clicked.
Imports AbstractPlus.StringHandlers
Imports AbstractPlus.General
Public Class SelectedCasesReport
    ''' <summary>
    ''' Filter built by BuildWhereClause: either empty or a string starting with " WHERE ", so it
    ''' can be appended directly after "FROM ABSTRACTS".
    ''' </summary>
    Private SQLWhere As String = String.Empty
    Private SQLstr As String = String.Empty
    ''' <summary>
    ''' Reset to NAMEX by each query and replaced by tblResults_Sorted, so Print orders rows the way
    ''' the grid currently shows them.
    ''' </summary>
    Private SQLOrder As String = String.Empty
    ''' <summary>
    ''' Copy of the filter from the last query, so Print reports the rows that were fetched even if
    ''' the fields were edited afterwards.
    ''' </summary>
    Private SQLQueryWhere As String = String.Empty
    ''' <summary>
    ''' Set by KeyDown and read by the KeyPress that follows for the same key, so each key is judged
    ''' on its own.
    ''' </summary>
    Private nonNumberEntered As Boolean
    ''' <summary>
    ''' One-shot flag set by tblResults_CellContentClick and consumed by the next
    ''' chkSelectDeselect_CheckedChanged.
    ''' </summary>
    Private bFreezeRows As Boolean

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub btnQuery_Click(sender As System.Object, e As System.EventArgs) Handles btnQuery.Click
        Dim sQuery As String
        Dim nAbstractCount As Int64

        Try
            ' There is no Catch, so a failed fill propagates to the caller, but Finally still
            ' restores the cursor.
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            Me.lblResultCount.Text = My.Resources.StatusLabelSearching
            ' Lets the "searching" label repaint before the blocking fill below.
            My.Application.DoEvents()

            ' Access uses Mid and Switch, other databases SubString and CASE; both branches
            ' produce the same column names.
            If GlobalVariables.objApp.DBType = My.Resources.DBTypeAccess Then

                ' "(1) as DeleteRec" gives every row a constant 1 column. SocSec is split 3-2-4,
                ' so a stored ABCDEFGHI shows as ABC-DE-FGHI. Switch yields Null for a code not
                ' listed.
                SQLstr = "SELECT (1) as DeleteRec, NameX, ABSTRACTS.AbsRefID, " & _
                        " (Mid(SocSec,1,3) + '-' + Mid(SocSec,4,2) + '-' + Mid(SocSec,6,4)) as SocSec," & _
                        " Switch(Sex = '1','Male',Sex='2','Female',Sex='3','Other (hermaphrodite)',Sex='4','Transsexual',Sex='9','Not Stated/Unknown') AS Sex," & _
                        " AccNumHosp, SeqNumHosp, PSite, RepHosp, Lateral, (HistTypeICDO3 + ' / ' + BehaviorICDO3) AS HistTypeICDO3, MedRecNum, Switch(VitalStatus = '1', 'Alive',VitalStatus = '0','Dead',VitalStatus = '','') AS VitalStatus, Switch(Completed = '0', 'Incomplete',Completed = '1','Complete',Completed = '2','Incomplete/Held',Completed = '3','Complete/Held') AS Completed, "
                ' {0} is the substring function and {1} the column, used both in the expression
                ' and as the alias so the column keeps its name; a stored ABCDEFGH becomes
                ' ABCD/EF/GH.
                sQuery = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "BirthDate")
                SQLstr &= sQuery & ", "

                sQuery = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "DxDate")
                SQLstr &= sQuery & ", "

                sQuery = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "Date1stCont")
                SQLstr &= sQuery & ", "

                sQuery = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "DateLastContact")
                SQLstr &= sQuery & " "

                SQLstr &= "FROM ABSTRACTS"
            Else
                SQLstr = "SELECT (1) as DeleteRec, NameX, ABSTRACTS.AbsRefID, " & _
                        "(SubString(SocSec,1,3) + '-' + SubString(SocSec,4,2) + '-' + SubString(SocSec,6,4)) as SocSec, " & _
                        "CASE Sex WHEN '1' THEN 'Male' WHEN '2' THEN 'Female' WHEN '3' THEN " & _
                        "'Other (Hermaphrodite)' WHEN '4' THEN 'Transsexual' WHEN '9' THEN 'Not Stated/Unknown' END AS Sex, " & _
                        "AccNumHosp, SeqNumHosp, PSite, RepHosp, Lateral, (HistTypeICDO3 + ' / ' + BehaviorICDO3) AS HistTypeICDO3, " & _
                        "MedRecNum, " & _
                        "CASE VitalStatus WHEN '1' THEN 'Alive' WHEN  '0' THEN 'Dead' WHEN  '' THEN ''END AS VitalStatus, " & _
                        "CASE Completed " & _
                        "WHEN '0' THEN 'Incomplete' " & _
                        "WHEN '1' THEN 'Complete' " & _
                        "WHEN '2' THEN 'Incomplete/Held' " & _
                        "WHEN '3'THEN 'Complete/Held' " & _
                        "END AS Completed, "
                sQuery = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "SubString", "BirthDate")
                SQLstr &= sQuery & ", "

                sQuery = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "SubString", "DxDate")
                SQLstr &= sQuery & ", "

                sQuery = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "SubString", "Date1stCont")
                SQLstr &= sQuery & ", "

                sQuery = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "SubString", "DateLastContact")
                SQLstr &= sQuery & " "

                SQLstr &= "FROM ABSTRACTS"
            End If

            ' Resetting the order here drops any grid sort from the previous result set, matching
            ' the fresh sort by name.
            SQLWhere = String.Empty
            SQLOrder = " ORDER BY NAMEX"
            BuildWhereClause()
            SQLQueryWhere = SQLWhere

            If SQLWhere.Length > 0 Then
                SQLstr = SQLstr & SQLWhere & SQLOrder
            Else
                SQLstr = SQLstr & SQLOrder
            End If

            ' Fill opens and closes the connection itself when it is closed, and creates the
            ' Abstracts table in the DataSet.
            Dim OleDataAdaptor As New OleDbDataAdapter(SQLstr, GlobalVariables.dbConnection.AbsPlus)
            Dim ds As New System.Data.DataSet
            OleDataAdaptor.Fill(ds, "Abstracts")
            tblResults.DataSource = ds.Tables("Abstracts")
            nAbstractCount = tblResults.RowCount

            ' With no rows the select-all box is left as it was; otherwise checking it makes
            ' chkSelectDeselect_CheckedChanged set every row's fldReportCase to 1.
            Select Case nAbstractCount
                Case 0
                    lblResultCount.Text = My.Resources.NoAbstractsFound

                Case 1
                    lblResultCount.Text = My.Resources.OneAbstractFound
                    'Check the one Abstract found
                    chkSelectDeselect.CheckState = CheckState.Checked
                    ' Focusing the grid lets Enter go straight to tblResults_KeyDown and print.
                    tblResults.Focus()

                Case Is > 1
                    lblResultCount.Text = nAbstractCount & My.Resources.AbstractsFound
                    chkSelectDeselect.CheckState = CheckState.Checked
                    tblResults.Focus()
            End Select

            ' Leaving from inside Try still runs the Finally block.
            Exit Sub

        Finally
            AbstractPlusMDI.Cursor = Cursors.Default
        End Try


    End Sub

    Private Sub btnPrint_Click(sender As System.Object, e As System.EventArgs) Handles btnPrint.Click

        Dim sAbsRefID As String = String.Empty
        Dim AbstractItem As DataGridViewRow
        Dim nSelectedCount As Integer
        Dim sSQLstr As String

        ' Same columns as the query but without DeleteRec and Completed; dates are formatted by
        ' General.FormatDatesWithinSQLforReports instead of inline.
        If GlobalVariables.objApp.DBType = My.Resources.DBTypeAccess Then

            SQLstr = "SELECT  NameX, ABSTRACTS.AbsRefID, " & _
                     "(Mid(SocSec,1,3) + '-' + Mid(SocSec,4,2) + '-' + Mid(SocSec,6,4)) as SocSec, " & _
                     "Switch(Sex = '1','Male',Sex='2','Female',Sex='3','Other (hermaphrodite)',Sex='4','Transsexual',Sex='9','Not Stated/Unknown') AS Sex, " & _
                     "AccNumHosp, SeqNumHosp, PSite, RepHosp, Lateral, (HistTypeICDO3 + ' / ' + BehaviorICDO3) AS HistTypeICDO3, " & _
                     "MedRecNum, Switch(VitalStatus = '1', 'Alive',VitalStatus = '0','Dead',VitalStatus = '','') AS VitalStatus, "

            sSQLstr = General.FormatDatesWithinSQLforReports("BirthDate", "Mid", "")
            SQLstr &= sSQLstr & ", "
            sSQLstr = General.FormatDatesWithinSQLforReports("DxDate", "Mid", "")
            SQLstr &= sSQLstr & ", "
            sSQLstr = General.FormatDatesWithinSQLforReports("Date1stCont", "Mid", "")
            SQLstr &= sSQLstr & ", "
            sSQLstr = General.FormatDatesWithinSQLforReports("DateLastContact", "Mid", "")
            SQLstr &= sSQLstr & " "
            SQLstr &= "FROM ABSTRACTS"
        Else
            SQLstr = "SELECT  NameX, ABSTRACTS.AbsRefID, " & _
                "(SubString(SocSec,1,3) + '-' + SubString(SocSec,4,2) + '-' + SubString(SocSec,6,4)) as SocSec, " & _
                "CASE Sex WHEN '1' THEN 'Male' WHEN '2' THEN 'Female' WHEN '3' THEN " & _
                "'Other(Hermaphrodite)' WHEN '4' THEN 'Transsexual' WHEN '9' THEN 'Not Stated/Unknown' END AS Sex, " & _
                "AccNumHosp, SeqNumHosp, PSite, RepHosp, Lateral, (HistTypeICDO3 + ' / ' + BehaviorICDO3) AS HistTypeICDO3, " & _
                "MedRecNum, " & _
                " CASE VitalStatus WHEN '1' THEN 'Alive' WHEN '0' THEN 'Dead' WHEN NULL THEN ''END AS VitalStatus, "

            sSQLstr = General.FormatDatesWithinSQLforReports("BirthDate", "SubString", "")
            SQLstr &= sSQLstr & ", "
            sSQLstr = General.FormatDatesWithinSQLforReports("DxDate", "SubString", "")
            SQLstr &= sSQLstr & ", "
            sSQLstr = General.FormatDatesWithinSQLforReports("Date1stCont", "SubString", "")
            SQLstr &= sSQLstr & ", "
            sSQLstr = General.FormatDatesWithinSQLforReports("DateLastContact", "SubString", "")
            SQLstr &= sSQLstr & " "
            SQLstr &= "FROM ABSTRACTS"
        End If
        ' The filter is the one used by the last query, not rebuilt from the current field
        ' contents.
        SQLWhere = SQLQueryWhere

        nSelectedCount = 0
        sAbsRefID = String.Empty

        ' Builds a comma list of checked IDs; rows 12 and 40 checked give "12,40," and the
        ' trailing comma is cut off below.
        For Each AbstractItem In tblResults.Rows
            If AbstractItem.Cells("fldReportCase").Value = 1 Then
                sAbsRefID = String.Format("{0}{1},", sAbsRefID, AbstractItem.Cells("fldAbstractID").Value)
                nSelectedCount += 1
            End If
        Next

        ' Nothing checked means no report is produced.
        If nSelectedCount = 0 Then
            MessageBox.Show(My.Resources.SelectCasesReportMsg, My.Resources.SelectCasesReportTitle, _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' When every row is checked, the saved filter alone reproduces them, so no IN list is
        ' added. With 2 of 3 rows checked after a last-name search, the result is " WHERE LastName
        ' LIKE 'S%' AND AbsRefID IN (12,40) ".
        If nSelectedCount <> tblResults.RowCount Then
            If String.IsNullOrEmpty(SQLWhere) Then
                SQLWhere = String.Format(" WHERE AbsRefID IN ({0}) ", sAbsRefID.Substring(0, sAbsRefID.Length - 1))
            Else
                SQLWhere = String.Format("{0} AND AbsRefID IN ({1}) ", SQLWhere, sAbsRefID.Substring(0, sAbsRefID.Length - 1))
            End If
        End If

        ' SQLOrder carries any sort the user applied in the grid after the query.
        If SQLWhere.Length > 0 Then
            SQLstr = SQLstr & SQLWhere & SQLOrder
        Else
            SQLstr = SQLstr & SQLOrder
        End If

        ' The report generator is shared; all its properties are set before ConfigureReports runs
        ' the report.
        With GlobalVariables.g_ReportsGenerator
            .bDBAudit = False
            .strReportName = String.Format("{0}\{1}", GlobalVariables.objAppConfig.ReportTempaltePath, My.Resources.ReportSelectedCases)
            .strFullReportName = My.Resources.ReportSelectedCases
            .strSQL = SQLstr
            .ConfigureReports()
        End With


    End Sub

    ''' <summary>
    ''' Flags every key other than top-row digits, keypad digits, Backspace and Delete; the KeyPress
    ''' handler then rejects the character.
    ''' </summary>
    Private Sub txtAbsIDFrom_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAbsIDFrom.KeyDown
        nonNumberEntered = False
        If (e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9) _
     AndAlso (e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9) _
    AndAlso e.KeyCode <> Keys.Back AndAlso e.KeyCode <> Keys.Delete Then
            nonNumberEntered = True
        End If
    End Sub

    Private Sub txtAbsIDTo_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAbsIDTo.KeyDown
        nonNumberEntered = False
        If (e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9) _
     AndAlso (e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9) _
    AndAlso e.KeyCode <> Keys.Back AndAlso e.KeyCode <> Keys.Delete Then
            nonNumberEntered = True
        End If
    End Sub

    Private Sub btnHelp_Click(sender As System.Object, e As System.EventArgs) Handles btnHelp.Click
        ' Opens the help file at topic ID 151.
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "151")
    End Sub

    ''' <summary>
    ''' Enter in the grid prints the checked cases, as the Print button does.
    ''' </summary>
    Private Sub tblResults_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles tblResults.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnPrint_Click(sender, e)
        End If
    End Sub

    Private Sub SelectedCasesReport_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' This runs on every activation, including when focus returns from a message box or the
        ' report, so the status filter is set to All once, at Load.
        txtLastName.Focus()
    End Sub

    Private Sub SelectedCasesReport_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        MyBase.Dispose()
        ' Returns focus to the main window after this form is gone.
        AbstractPlusMDI.Focus()
    End Sub

    Private Sub SelectedCasesReport_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RefreshMDI()
    End Sub

    Private Sub SelectedCasesReport_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' KeyPreview lets the form see keys before its controls. With rbAll checked, neither the
        ' Complete nor the Incomplete condition is added to the filter.
        Me.KeyPreview = True
        Me.rbAll.Checked = True

    End Sub

    Private Sub tblResults_Sorted(sender As Object, e As System.EventArgs) Handles tblResults.Sorted
        ' The column's DataPropertyName is used, uppercased, so a descending sort on NameX sets "
        ' ORDER BY NAMEX DESC" for the next Print.
        Dim strColumnToSort As String = tblResults.SortedColumn.DataPropertyName.ToUpper

        If tblResults.SortOrder = SortOrder.Ascending Then
            SQLOrder = String.Format(" ORDER BY {0} ASC", strColumnToSort)
        Else
            SQLOrder = String.Format(" ORDER BY {0} DESC", strColumnToSort)
        End If

    End Sub

    ''' <summary>
    ''' Cancels the character flagged by txtAbsIDFrom_KeyDown and tells the user why.
    ''' </summary>
    Private Sub txtAbsIDFrom_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtAbsIDFrom.KeyPress
        If nonNumberEntered = True Then
            MessageBox.Show(My.Resources.NumbersOnly, My.Resources.InvalidCharacterTitle, _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Same check for the upper ID field, relying on txtAbsIDTo_KeyDown.
    ''' </summary>
    Private Sub txtAbsIDTo_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtAbsIDTo.KeyPress
        If nonNumberEntered = True Then
            MessageBox.Show(My.Resources.NumbersOnly, My.Resources.InvalidCharacterTitle, _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Handled = True
        End If
    End Sub

    ' Doubles the quote character so that the value stays inside its SQL literal.
    Private Function EscapeSql(ByVal value As String, ByVal quote As String) As String
        ' For example, O'Neil with a single quote becomes O''Neil.
        Return value.Replace(quote, quote & quote)
    End Function

    ' Converts the text to a whole-number literal; text that is not a number becomes 0.
    Private Function ToIdLiteral(ByVal value As String) As String
        Dim nId As Int64
        ' A failed parse leaves nId at 0, so " 42 " gives "42" and "4a" gives "0".
        Int64.TryParse(value.Trim, nId)
        Return nId.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Starts from " WHERE " and adds one condition per filled field, joined by " AND " once
    ''' bNeedAnd is set; if nothing was added it ends empty.
    ''' </summary>
    Private Sub BuildWhereClause()
        Dim bNeedAnd As Boolean

        SQLWhere = " WHERE "

        'Name
        With txtLastName
            If .Text.Length > 0 Then
                ' Text after the first asterisk is dropped and written back into the box, so
                ' "Smi*th" searches for names starting "Smi". An asterisk in the first position is
                ' kept, because IndexOf must be greater than 0.
                If .Text.IndexOf("*") > 0 Then
                    .Text = (.Text.Substring(0, .Text.IndexOf("*")))
                End If
                bNeedAnd = True
                If GlobalVariables.objApp.DBType = My.Resources.DBTypeAccess Then
                    ' Access literals here use double quotes, so the double quote is the character
                    ' escaped; the trailing % makes this a prefix match.
                    SQLWhere = String.Format("{0}LastName LIKE ""{1}%""", SQLWhere, EscapeSql(.Text.Trim, """"))
                Else
                    SQLWhere = String.Format("{0}LastName LIKE '{1}%'", SQLWhere, EscapeSql(.Text.Trim, "'"))
                End If
            End If
        End With

        With txtFirstName
            If .Text.Length > 0 Then
                If .Text.IndexOf("*") > 0 Then
                    .Text = (.Text.Substring(0, .Text.IndexOf("*")))
                End If
                If bNeedAnd Then SQLWhere &= " AND "
                bNeedAnd = True
                If GlobalVariables.objApp.DBType = My.Resources.DBTypeAccess Then
                    SQLWhere = String.Format("{0}FirstName LIKE ""{1}%""", SQLWhere, EscapeSql(.Text.Trim, """"))
                Else
                    SQLWhere = String.Format("{0}FirstName LIKE '{1}%'", SQLWhere, EscapeSql(.Text.Trim, "'"))
                End If
            End If
        End With

        With txtSSN
            If .Text.Length > 0 Then
                If bNeedAnd Then SQLWhere &= " AND "
                bNeedAnd = True
                ' Social security number is matched exactly, trimmed but otherwise as typed.
                SQLWhere = String.Format("{0}SOCSEC = '{1}'", SQLWhere, EscapeSql(.Text.Trim, "'"))
            End If
        End With

        With txtRepHosp
            If .Text.Length > 0 Then
                If bNeedAnd Then SQLWhere &= " AND "
                bNeedAnd = True
                ' The hospital code is left-padded with zeros to 10 characters, so "123" matches
                ' "0000000123"; longer text is unchanged.
                SQLWhere = String.Format("{0}RepHosp = '{1}'", SQLWhere, EscapeSql(.Text.PadLeft(10, "0"), "'"))
            End If
        End With

        With txtAbsIDFrom
            If .Text.Length > 0 Then
                If bNeedAnd Then SQLWhere &= " AND "
                bNeedAnd = True
                ' From and To together give an inclusive BETWEEN, e.g. 10 and 20 give
                ' "ABSTRACTS.AbsRefID between 10 AND 20". From alone gives equality, and To
                ' without From adds nothing. The "= 0" branch is taken only when From holds just
                ' spaces.
                If txtAbsIDTo.Text.Trim.Length > 0 Then
                    SQLWhere &= IIf(.Text.Trim.Length > 0, _
                        String.Format("ABSTRACTS.AbsRefID between {0} AND {1}", ToIdLiteral(.Text), ToIdLiteral(txtAbsIDTo.Text)), _
                        "ABSTRACTS.AbsRefID = 0")
                Else
                    SQLWhere &= IIf(.Text.Trim.Length > 0, _
                         "ABSTRACTS.AbsRefID = " & ToIdLiteral(.Text), _
                         "ABSTRACTS.AbsRefID = 0")
                End If

            End If

        End With

        ' DOB
        With txtDOB
            If .Text.Length > 0 Then
                If bNeedAnd Then SQLWhere &= " AND "
                bNeedAnd = True
                ' Birth date is compared untrimmed, exactly as typed.
                SQLWhere = String.Format("{0}BirthDate = '{1}'", SQLWhere, EscapeSql(.Text, "'"))
            End If
        End With

        'Medico Record No
        If txtMedRec.Text.Length > 0 Then
            If bNeedAnd Then SQLWhere &= " AND "
            bNeedAnd = True
            ' Matched as typed, as the entry screen and the import store it (e.g. MR10002).
            SQLWhere = String.Format("{0}MedRecNum = '{1}'", SQLWhere, EscapeSql(txtMedRec.Text.Trim, "'"))
        End If

        ' Incomplete means any code other than '1', so held cases '2' and '3' are included;
        ' Complete accepts only '1'.
        If Me.rbIncomplete.Checked = True Then
            If bNeedAnd Then SQLWhere &= " AND "
            bNeedAnd = True
            SQLWhere &= "COMPLETED <> '1'"
        End If

        If Me.rbComplete.Checked = True Then
            If bNeedAnd Then SQLWhere &= " AND "
            bNeedAnd = True
            SQLWhere &= "COMPLETED = '1'"
        End If

        ' No field contributed, so the bare prefix is cleared and callers add no WHERE at all.
        If SQLWhere = " WHERE " Then SQLWhere = String.Empty

    End Sub

    Private Sub chkSelectDeselect_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkSelectDeselect.CheckedChanged
        Dim nSelectAll As Integer
        Dim AbstractItem As DataGridViewRow
        ' Bypass this event if from the Private Sub tblResults_CellContentClick Event

        If bFreezeRows Then
            bFreezeRows = False
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor
        If chkSelectDeselect.CheckState = CheckState.Checked Then
            nSelectAll = 1
        Else
            nSelectAll = 0
        End If

        ' Writes 1 or 0 into every row's fldReportCase cell, which Print reads to pick the cases.
        For Each AbstractItem In tblResults.Rows
            AbstractItem.Cells("fldReportCase").Value = nSelectAll
        Next
        Cursor = Cursors.Default
    End Sub

    Private Sub txtDOB_Leave(sender As Object, e As System.EventArgs) Handles txtDOB.Leave
        ' Only warns: focus still moves on and the text stays, so the query uses it as typed.
        If Not StringHandlers.CheckDateFormat(txtDOB.Text) Then
            MessageBox.Show(My.Resources.InvalidDate, _
                        My.Resources.InvalidDateTitle, _
                          MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub tblResults_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tblResults.CellContentClick
        ' A click on any cell's content unchecks the select-all box without changing the rows
        ' already checked.
        If chkSelectDeselect.CheckState = CheckState.Checked Then
            bFreezeRows = True ' Prevent the Checkstate from "de-Selecting" if the user subsequently checks a row in the grid.
            chkSelectDeselect.CheckState = CheckState.Unchecked
        End If
    End Sub
End Class
