Imports System.Text


''' <summary>
''' Dialog for the completion reports. Tag must equal either the summary or the monthly report label
''' from the resources: it chooses which report OK prints and which help topic Help opens.
''' </summary>
Public Class CompletionReport
    ''' <summary>
    ''' Set in btnOk_Click from FormatDatesforReportTitles. MonthlyStatusReport overwrites these
    ''' fields with raw yyyyMMdd text when it falls back to its default window.
    ''' </summary>
    Private PrintStartDate As String
    ''' <summary>
    ''' Paired with PrintStartDate. The date-range headers of both reports print them as start then
    ''' end, so the two must be set together before a header is built. A stale pair from an earlier
    ''' OK press would appear in the next header.
    ''' </summary>
    Private PrintEndDate As String

    ''' <summary>
    ''' Validates both masked boxes and splits each into year, month and day. From those pieces it
    ''' builds two forms of each date: a display form for the header and an eight-digit yyyyMMdd
    ''' form for the SQL. It then sends the compact pair to one report, chosen by Tag, or calls that
    ''' report with no arguments when Select All is checked.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' strFrom and strTo receive the compact yyyyMMdd text. They are the only values that reach
        ' either report's query.
        Dim strFrom As String
        Dim strTo As String
        ' strYear, strMonth and strDay are shared scratch values. The start box fills them, and
        ' PrintStartDate and strFrom use them before the end box overwrites them. Swapping the two
        ' With blocks would mix the start and end dates.
        Dim strYear As String
        Dim strMonth As String
        Dim strDay As String

        ' Both dates are checked even when Select All is checked, because the substring parsing
        ' below runs in every case.
        If Not IsDate(dtpStart.Text) Or Not dtpStart.MaskCompleted Then
            ' Or evaluates both sides, so MaskCompleted is read even when IsDate has already
            ' failed. Either failure alone shows this message. The return comes before any field
            ' or report is touched, so PrintStartDate keeps its previous value.
            MsgBox("Please enter the start date in the YYYY/MM/DD format")
            Exit Sub
        End If

        ' The end box is checked only after the start box has passed, so the user sees at most one
        ' message per OK press, and the start date's message comes first.
        If Not IsDate(dtpEnd.Text) Or Not dtpEnd.MaskCompleted Then
            MsgBox("Please enter the end date in the YYYY/MM/DD format")
            Exit Sub
        End If

        ' Substring reads the year at 0-3, the month at 5-6 and the day at 8-9, so the mask must be
        ' complete: a seven-digit entry such as 2023/04/5 passes IsDate but is refused above.
        With dtpStart
            strYear = .Text.Substring(0, 4)
            strMonth = .Text.Substring(5, 2)
            strDay = .Text.Substring(8, 2)
            ' FormatDatesforReportTitles takes the pieces in month, day, year order, not in the
            ' year-first order of the box. Its result goes only into PrintStartDate, which feeds
            ' the header and never the query text.
            PrintStartDate = FormatDatesforReportTitles(strMonth, strDay, strYear)
            ' The compact form is eight digits, e.g. "2023/04/15" becomes "20230415". The queries
            ' compare this form against date1stcont as text, and Val turns it into a number for
            ' the range check.
            strFrom = String.Format("{0}{1}{2}", strYear, strMonth, strDay)
        End With

        With dtpEnd
            ' The same split for the end box. After these three lines the start date's pieces are
            ' gone, and only strFrom and PrintStartDate keep it.
            strYear = .Text.Substring(0, 4)
            strMonth = .Text.Substring(5, 2)
            strDay = .Text.Substring(8, 2)
            PrintEndDate = FormatDatesforReportTitles(strMonth, strDay, strYear)
            ' strTo is the inclusive upper bound. Its day digits matter wherever the summary
            ' report compares the full date1stcont against it.
            strTo = String.Format("{0}{1}{2}", strYear, strMonth, strDay)
        End With

        ' The bounds compare as numbers because both are yyyyMMdd digits. For example, 20230415 >
        ' 20221231 marks a reversed range. A reversed range is rejected only when Select All is
        ' unchecked, since the typed dates are not used then.
        If Val(strFrom) > Val(strTo) Then
            ' Only the strictly reversed case reaches this test. An equal pair such as 20230415 to
            ' 20230415 passes and yields a one-day range.
            If chkSelectAll.Checked = False Then
                ' The message body is the compact start value itself, for example 20230415, under
                ' the program title. The handler then returns and runs neither report.
                MessageBox.Show(strFrom, My.Resources.ProgramTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        ' The two Tag tests are independent. A Tag matching neither label makes OK do nothing.
        If Tag = My.Resources.SummaryStatusReportLabel Then
            ' Unchecked passes the typed range. Checked calls with no arguments, so the optional
            ' parameters stay empty and the report covers all dates.
            If chkSelectAll.CheckState = CheckState.Unchecked Then
                ' Both arguments are the compact yyyyMMdd strings, never the display forms. The
                ' summary report's filters depend on their fixed eight-character width.
                SummaryStatusReport(strFrom, strTo)
            Else
                SummaryStatusReport()
            End If
        End If
        ' This is a separate If, not an ElseIf. Each Tag comparison is made on its own, and a Tag
        ' equal to neither resource label makes OK do nothing.
        If Tag = My.Resources.MonthlyStatusReportLabel Then
            If chkSelectAll.CheckState = CheckState.Unchecked Then
                ' A non-empty strFrom makes MonthlyStatusReport take its date-range branch and use
                ' the date-range header built from PrintStartDate and PrintEndDate.
                MonthlyStatusReport(strFrom, strTo)
            Else
                ' With no arguments, MonthlyStatusReport computes its own default window. It then
                ' writes raw yyyyMMdd text into PrintStartDate and PrintEndDate in place of the
                ' values formatted above.
                MonthlyStatusReport()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Closing raises FormClosed, which disposes the form.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' No field is reset here. Closing leads to disposal, so the next use of the dialog gets a
        ' new instance.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Any Tag other than the summary label opens the monthly report's topic. The values are topic
    ''' IDs looked up in the help file behind g_ContextSensitive_HelpProvider.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        If Tag = My.Resources.SummaryStatusReportLabel Then
            ' HelpNamespace of the shared provider supplies the help file. HelpNavigator.TopicId
            ' makes ShowHelp read the last argument as a topic identifier rather than as a
            ' keyword.
            Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "154")
        Else
            Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "55")
        End If
    End Sub

    ''' <summary>
    ''' Builds the monthly completed/incomplete breakdown. Access has no FULL OUTER JOIN, so every
    ''' variant unions a RIGHT JOIN (months that have incomplete abstracts) with a LEFT JOIN (months
    ''' that have completed abstracts). Together the two halves cover every month that appears on
    ''' either side. bDateRange is True only when a date range was passed in; with no arguments it
    ''' is False and the "all dates" queries and header are used.
    ''' </summary>
    Private Sub MonthlyStatusReport(Optional ByVal strFrom As String = "", Optional ByVal strTo As String = "")
        ' The whole query is built up in this builder. It reaches the report generator as a single
        ' string at the end of the method.
        Dim strSql As StringBuilder = New StringBuilder()
        Dim strHowLong As String = String.Empty
        ' Starts as False. Only the branch on strFrom below sets it, and it then chooses between
        ' the range and no-range queries and headers.
        Dim bDateRange As Boolean
        Dim strLowYear As String = String.Empty
        ' strCurYear is set only on the default-window path. With a caller-supplied range it stays
        ' empty, so Val gives 0 in the loop test below, and no positive lowest year passes it.
        Dim strCurYear As String = String.Empty
        Dim IndateTime As Date
        Dim dDefaultStart As Date
        ' strHighYear becomes a comma-separated list of quoted years. The SQL Server no-range
        ' query uses it as the IN list of its 'AND earlier' row.
        Dim strHighYear As String = String.Empty

        ' Stops before any SQL is built when there are no abstracts, so the report generator is
        ' never invoked on an empty table.
        If objDBManager.GetAbstractCount() = 0 Then
            MessageBox.Show(My.Resources.NoAbstracts, My.Resources.ProgramTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If


        ' With no range passed, the default window runs from 1 January two years back to 31
        ' December of the current year. For example, on 10 June 2024 it gives "20220101" to
        ' "20241231".
        If String.IsNullOrEmpty(strFrom) Then
            ' Only an empty strFrom leads here. A non-empty strTo passed with an empty strFrom is
            ' overwritten too, because both bounds are recomputed.
            bDateRange = False
            ' Today's date is read once, so the lower bound, the upper bound and the cutoff year
            ' all come from the same day even if the clock passes midnight.
            IndateTime = Date.Today
            ' 730 days back from 10 June 2024 is 11 June 2022, because the period includes 29
            ' February 2024. On this path, dDefaultStart is used only to derive strCurYear.
            dDefaultStart = DateAdd(DateInterval.Day, -730, IndateTime)
            ' Str puts a leading space before a positive number, hence Trim. The "-" binds tighter
            ' than "&", so "2024" is converted to a number, reduced to 2022, and then joined to
            ' "0101".
            strFrom = Str(DatePart("YYYY", IndateTime)).Trim - 2 & String.Format("0101")
            ' The upper bound is 31 December of the current year, for example 20241231. Only the
            ' range queries read it, and this path takes the no-range queries.
            strTo = String.Format("{0}1231", Str(DatePart("YYYY", IndateTime)).Trim)

            ' These raw strings replace whatever btnOk_Click formatted. With bDateRange False, the
            ' header below uses the 'all' caption and never reads them.
            PrintStartDate = strFrom
            PrintEndDate = strTo

            ' strCurYear is the year of dDefaultStart minus one year. On 10 June 2024 that is 11
            ' June 2021, which gives 2021. It becomes the upper limit of the year loop and the
            ' label of the 'AND earlier' row.
            strCurYear = Str(DatePart("YYYY", (DateAdd(DateInterval.Year, -1, dDefaultStart)))).Trim
        Else
            ' A supplied range is used exactly as passed. strCurYear stays empty on this path, and
            ' strHighYear therefore starts as two quotes with no year between them.
            bDateRange = True
        End If

        ' When Select All is checked, btnOk_Click calls this method with no arguments. strFrom is
        ' then already empty, so this repeats the default window set above.
        If chkSelectAll.Checked = True Then
            IndateTime = Date.Today
            dDefaultStart = DateAdd(DateInterval.Day, -730, IndateTime)
            ' Subtracting 2 from the trimmed year string makes VB convert the text to a number and
            ' then join the result back to text. Those implicit conversions compile only with
            ' Option Strict off.
            strFrom = Str(DatePart("YYYY", IndateTime)).Trim - 2 & String.Format("0101")
            strTo = String.Format("{0}1231", Str(DatePart("YYYY", IndateTime)).Trim)

            ' bDateRange is left alone here, so it keeps whatever the first branch decided. If a
            ' caller passed a range with Select All checked, this window would replace the range
            ' while the range query and header stay selected.
            PrintStartDate = strFrom
            PrintEndDate = strTo
        End If

        ' Row 0 is read without a row-count check, so GetLowestDate1stCont must return at least
        ' one row. Only the first four characters of "lowest" are kept as the year.
        With objDBManager.GetLowestDate1stCont().Rows(0)
            ' And does not short-circuit, so both tests run even on DBNull. Joining with
            ' String.Empty turns a DBNull into an empty string for the second test.
            If Not IsDBNull(.Item("lowest")) And (Not String.IsNullOrEmpty(.Item("lowest") & String.Empty)) Then
                ' Item returns Object, so Substring here is a late-bound call on the stored value.
                ' A stored value shorter than four characters makes Substring throw before any SQL
                ' is built.
                strLowYear = .Item("lowest").Substring(0, 4)
            Else
                strLowYear = String.Empty
            End If
            ' The list is seeded with the quoted strCurYear, '2021' in the 10 June 2024 example.
            ' The cutoff year therefore heads the IN list whether or not the loop runs.
            strHighYear = String.Format("'{0}'", strCurYear)

            ' Val turns an empty year into 0. No pass runs unless strLowYear is numerically below
            ' strCurYear, and each pass appends one more quoted year to strHighYear.
            While Val(strLowYear) < Val(strCurYear)
                If Not String.IsNullOrEmpty(strHighYear) Then
                    ' Each pass appends the current low year and then steps it. With a lowest
                    ' stored year of 2019 and a cutoff of 2021, the list grows to '2021', '2019'
                    ' and then to '2021', '2019', '2020', and stops when the low year reaches
                    ' 2021.
                    strHighYear = String.Format("{0}, '{1}'", strHighYear, strLowYear)
                Else
                    strHighYear = String.Format("'{0}'", strLowYear)
                End If

                ' Str adds a leading space for non-negative numbers, so Trim keeps the year usable
                ' inside the quoted list. For example, Str(2020) is " 2020".
                strLowYear = Str(Val(strLowYear) + 1).Trim
            End While
        End With

        ' Four queries are possible: a date range or none, crossed with Access or SQL Server. Each
        ' one unions a RIGHT JOIN half with a LEFT JOIN half, and only the SQL Server no-range
        ' query adds a third 'AND earlier' row.
        With strSql
            If bDateRange = True Then
                ' Any DBType other than the Access resource value gets the SQL Server syntax.
                If objApp.DBType = My.Resources.DBTypeAccess Then
                    ' The first SELECT fixes the names of the result's columns: year1, monthno,
                    ' month1, completed, incomplete and total. monthno keeps the two-digit code,
                    ' while month1 holds the spelled-out name.
                    .Append("SELECT incomplete.year1 AS year1, incomplete.month1 as monthno,")
                    ' Every nested IIF opened in this chain is closed on the December line. Adding
                    ' or removing a month means adding or removing both an IIF and one closing
                    ' parenthesis there.
                    .Append(" IIF(incomplete.month1 = '01','January',")
                    ' An empty month is labelled Unknown Month only when the year is not empty. An
                    ' empty month with an empty year matches none of these tests.
                    .Append(" IIF(incomplete.month1 = '' AND incomplete.year1 <> '', 'Unknown Month',")
                    .Append(" IIF(incomplete.month1 ='02','February',")
                    .Append(" IIF(incomplete.month1 ='03','March',")
                    .Append(" IIF(incomplete.month1 ='04','April',")
                    .Append(" IIF(incomplete.month1 ='05','May',")
                    .Append(" IIF(incomplete.month1 ='06','June',")
                    .Append(" IIF(incomplete.month1 ='07','July',")
                    .Append(" IIF(incomplete.month1 ='08','August',")
                    .Append(" IIF(incomplete.month1 ='09','September',")
                    .Append(" IIF(incomplete.month1 ='10','October',")
                    .Append(" IIF(incomplete.month1 ='11','November',")
                    .Append(" IIF(incomplete.month1 ='12','December')))))))))))))")
                    ' Each count is replaced by 0 when its side of the outer join has no row for
                    ' that month. Total tests for Null separately because Null plus a number is
                    ' Null in SQL. Adding the raw counts would blank the total of any month that
                    ' is missing on one side.
                    .Append(" AS month1, IIF(ISNULL(complete.reccount),0,complete.reccount) AS completed,")
                    .Append(" IIF(ISNULL(incomplete.reccount),0,incomplete.reccount) AS incomplete,")
                    ' For a month with 3 completed and 2 incomplete abstracts, total is 3 + 2 = 5.
                    ' With 3 completed and no incomplete row, the first test returns
                    ' complete.reccount, which is 3.
                    .Append(" IIF(ISNULL(incomplete.reccount),complete.reccount, IIF(ISNULL(complete.reccount),incomplete.reccount,complete.reccount+incomplete.reccount)) AS total")

                    ' Each derived table groups Abstracts by the first four characters of
                    ' date1stcont and the two after them, so date1stcont is read as yyyyMMdd text.
                    ' For example, '20230415' gives year1 '2023' and month1 '04'.
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    ' completed is compared as text. In this report, incomplete means anything
                    ' other than '1', while SummaryStatusReport counts only '0' as incomplete.
                    ' Rows whose completed is NULL match neither '=' nor '<>', so they fall
                    ' outside both sides.
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    ' Abstracts with no first-contact value are dropped in each derived table, so
                    ' they are counted in neither half of this query.
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    ' The final row order comes only from the ORDER BY after the UNION. This inner
                    ' ordering does not decide what the report receives.
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS complete ")

                    ' The RIGHT JOIN keeps every incomplete month. The complete.* columns are Null
                    ' for a month with no completed abstract, and the IIF(ISNULL(...)) columns
                    ' turn that into 0.
                    .Append(" RIGHT JOIN (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS incomplete")

                    ' The join needs both year and month so each output row stands for one
                    ' calendar month. Joining on month alone would pair the same month across
                    ' different years.
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")

                    ' Year and month are bounded together, as yyyyMM text, so a range over
                    ' two years keeps the months of each year that fall inside it.
                    .Append(" WHERE incomplete.year1 & incomplete.month1 >= '" & Mid(strFrom, 1, 6) & "'")
                    ' Mid(strTo, 1, 6) drops the day, so the whole end month is included. From
                    ' 20230415 to 20230620, for example, months '202304' through '202306' are
                    ' kept.
                    .Append(" AND incomplete.year1 & incomplete.month1 <= '" & Mid(strTo, 1, 6) & "'")

                    ' UNION rather than UNION ALL is needed here. A month with both completed and
                    ' incomplete abstracts comes out identical from both halves, and UNION
                    ' collapses it to one row. UNION ALL would print such months twice.
                    .Append(" UNION SELECT complete.year1 as year1, complete.month1 as monthno,")

                    ' This half repeats the month-name chain but keys it on complete.month1,
                    ' because here the incomplete side is the one that may be Null.
                    .Append(" IIF(complete.month1 = '01','January',")
                    .Append(" IIF(complete.month1 = '' AND complete.year1<>'', 'Unknown Month',")
                    .Append(" IIF(complete.month1='02','February',")
                    .Append(" IIF(complete.month1='03','March',")
                    .Append(" IIF(complete.month1='04','April',")
                    .Append(" IIF(complete.month1='05','May',")
                    .Append(" IIF(complete.month1='06','June',")
                    .Append(" IIF(complete.month1='07','July',")
                    .Append(" IIF(complete.month1='08','August',")
                    .Append(" IIF(complete.month1='09','September',")
                    .Append(" IIF(complete.month1='10','October',")
                    .Append(" IIF(complete.month1='11','November',")
                    .Append(" IIF(complete.month1='12','December'))))))))))))) as month1,")

                    ' These columns carry no alias. UNION takes its column names from the first
                    ' SELECT, so the report still sees completed, incomplete and total. The column
                    ' order must stay the same as in the first half.
                    .Append(" IIF(ISNULL(complete.reccount),0,complete.reccount),")
                    .Append(" IIF(ISNULL(incomplete.reccount),0,incomplete.reccount),")
                    ' The same null-safe total as the first half. A month with only 4 completed
                    ' abstracts gets a total of 4 rather than Null.
                    .Append(" IIF(ISNULL(incomplete.reccount),complete.reccount, IIF(ISNULL(complete.reccount),incomplete.reccount,complete.reccount+incomplete.reccount)) AS total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS complete")
                    ' The LEFT JOIN keeps every completed month, including months with no
                    ' incomplete abstract. The RIGHT JOIN half cannot produce those months.
                    .Append(" LEFT JOIN")
                    .Append(" (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")

                    ' The bounds apply to the complete side here. A month present on both sides
                    ' gives identical year, month and counts in both halves, which lets UNION
                    ' merge the two rows into one.
                    .Append(" WHERE complete.year1 & complete.month1 >= '" & Mid(strFrom, 1, 6) & "'")
                    .Append(" AND complete.year1 & complete.month1 <= '" & Mid(strTo, 1, 6) & "'")

                    ' This ORDER BY applies to the whole UNION result. monthno is the zero-padded
                    ' month text, so '01' to '12' sort in calendar order even as strings.
                    .Append(" ORDER BY year1 DESC, monthno ")
                Else
                    ' The SQL Server variant of the range query has the same two-half shape. It
                    ' uses CASE for the month names, SUBSTRING where Access uses Mid, and COALESCE
                    ' where Access uses IIF(ISNULL(...)).
                    .Append("SELECT incomplete.year1 AS year1, incomplete.month1 as monthno,")
                    .Append(" CASE incomplete.month1 ")
                    .Append(" WHEN '01' THEN 'January'")
                    .Append(" WHEN '02' THEN 'February'")
                    .Append(" WHEN '03' THEN 'March'")
                    .Append(" WHEN '04' THEN 'April'")
                    .Append(" WHEN '05' THEN 'May'")
                    .Append(" WHEN '06' THEN 'June'")
                    .Append(" WHEN '07' THEN 'July'")
                    .Append(" WHEN '08' THEN 'August'")
                    .Append(" WHEN '09' THEN 'September'")
                    .Append(" WHEN '10' THEN 'October'")
                    .Append(" WHEN '11' THEN 'November'")
                    .Append(" WHEN '12' THEN 'December'")
                    ' A CASE with no ELSE gives NULL for any month code outside '01' to '12' and
                    ' ''. Such rows print with a blank month name but keep their counts.
                    .Append(" WHEN ''  THEN 'Unknown Month' END AS month1,")

                    ' COALESCE gives 0 for a missing side. The total can therefore add the two
                    ' coalesced counts directly, without the nested test the Access query needs.
                    .Append(" COALESCE(complete.reccount,0) as completed,")
                    .Append(" COALESCE(incomplete.reccount, 0) as incomplete,")
                    .Append(" COALESCE(complete.reccount, 0) + COALESCE(incomplete.reccount, 0) as total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    ' SQL Server rejects ORDER BY in a derived table unless TOP or a similar
                    ' clause is present, so these subqueries carry none. Order comes from the
                    ' clause after the UNION.
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS complete")
                    .Append(" RIGHT JOIN (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")
                    ' Year and month are joined with a '00' day so a month compares as text
                    ' against the eight-digit yyyyMMdd bound. For example, '2023' and '04' give
                    ' '20230400'. The lower bound takes strFrom's year and month with the same
                    ' '00' day, so its first month is counted; Val(strTo) keeps all eight digits.
                    .Append(" WHERE convert(varchar(4),incomplete.year1) + convert(varchar(2),incomplete.month1) +'00' >= '" & Mid(strFrom, 1, 6) & "00")

                    ' The leading quote here closes the string literal opened at the end of the
                    ' line above, around the lower bound. The two Append calls must stay
                    ' paired. The same split happens before each UNION and ORDER BY below.
                    .Append("' AND convert(varchar(4),incomplete.year1) + convert(varchar(2),incomplete.month1) +'00' <= '" & Val(strTo))

                    .Append("' UNION SELECT complete.year1 as year1, complete.month1 as monthno,")

                    .Append(" CASE complete.month1 ")
                    .Append(" WHEN '01' THEN 'January'")
                    .Append(" WHEN '02' THEN 'February'")
                    .Append(" WHEN '03' THEN 'March'")
                    .Append(" WHEN '04' THEN 'April'")
                    .Append(" WHEN '05' THEN 'May'")
                    .Append(" WHEN '06' THEN 'June'")
                    .Append(" WHEN '07' THEN 'July'")
                    .Append(" WHEN '08' THEN 'August'")
                    .Append(" WHEN '09' THEN 'September'")
                    .Append(" WHEN '10' THEN 'October'")
                    .Append(" WHEN '11' THEN 'November'")
                    .Append(" WHEN '12' THEN 'December'")
                    ' Unlike the Access chain, this CASE labels an empty month Unknown Month
                    ' whatever the year is.
                    .Append(" WHEN '' THEN 'Unknown Month' END AS month1,")

                    .Append(" COALESCE(complete.reccount,0) as completed,")
                    .Append(" COALESCE(incomplete.reccount, 0) as incomplete,")
                    .Append(" COALESCE(complete.reccount, 0) + COALESCE(incomplete.reccount, 0) as total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS complete")
                    ' As in the Access query, the LEFT JOIN half supplies the months that have
                    ' completed abstracts, with the incomplete count wherever one exists.
                    .Append(" LEFT JOIN")
                    .Append(" (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")
                    ' The complete side is filtered with the same '00'-day form, so both halves
                    ' keep the same set of months.
                    .Append(" WHERE convert(varchar(4),complete.year1) + convert(varchar(2),complete.month1) +'00' >= '" & Mid(strFrom, 1, 6) & "00")
                    .Append("' AND convert(varchar(4), complete.year1) + convert(varchar(2),complete.month1) +'00' <= '" & Val(strTo))
                    ' year1 DESC puts the newest year first. Within a year, monthno ascends, from
                    ' '01' to '12'.
                    .Append("' ORDER BY year1 DESC, monthno ")
                End If

            Else
                ' Without a range, neither half of the Access query has a WHERE clause. Every year
                ' and month group found in either half appears.
                If objApp.DBType = My.Resources.DBTypeAccess Then
                    ' The leading space in ' Unknown Year' makes the label sort below every digit.
                    ' With ORDER BY year1 DESC, the undated group therefore lands after all real
                    ' years.
                    .Append("SELECT IIF(incomplete.year1='',' Unknown Year',incomplete.year1) AS year1, incomplete.month1 as monthno,")
                    .Append(" IIF(incomplete.month1 = '01','January',")
                    .Append(" IIF(incomplete.month1 = '' AND incomplete.year1<>'', 'Unknown Month',")
                    .Append(" IIF(incomplete.month1 ='02','February',")
                    .Append(" IIF(incomplete.month1 ='03','March',")
                    .Append(" IIF(incomplete.month1 ='04','April',")
                    .Append(" IIF(incomplete.month1 ='05','May',")
                    .Append(" IIF(incomplete.month1 ='06','June',")
                    .Append(" IIF(incomplete.month1 ='07','July',")
                    .Append(" IIF(incomplete.month1 ='08','August',")
                    .Append(" IIF(incomplete.month1 ='09','September',")
                    .Append(" IIF(incomplete.month1 ='10','October',")
                    .Append(" IIF(incomplete.month1 ='11','November',")
                    .Append(" IIF(incomplete.month1 ='12','December')))))))))))))")
                    .Append(" AS month1, IIF(ISNULL(complete.reccount),0,complete.reccount) AS completed,")
                    .Append(" IIF(ISNULL(incomplete.reccount),0,incomplete.reccount) AS incomplete,")
                    .Append(" IIF(ISNULL(incomplete.reccount),complete.reccount, IIF(ISNULL(complete.reccount),incomplete.reccount,complete.reccount+incomplete.reccount)) AS total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS complete ")
                    .Append(" RIGHT JOIN (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")
                    ' AND binds tighter than OR, so this OR applies as an alternative to the whole
                    ' year-and-month match, not only to the year test. An incomplete group with an
                    ' empty year meets the join condition for every complete row.
                    .Append(" OR incomplete.year1=''")

                    ' An empty complete.year1 maps to the same ' Unknown Year' label, so undated
                    ' groups from both halves carry one label.
                    .Append(" UNION SELECT IIF(complete.year1='',' Unknown Year',complete.year1) AS year1, complete.month1 as monthno,")

                    .Append(" IIF(complete.month1 = '01','January',")
                    .Append(" IIF(complete.month1 = '' AND complete.year1<>'', 'Unknown Month',")
                    .Append(" IIF(complete.month1='02','February',")
                    .Append(" IIF(complete.month1='03','March',")
                    .Append(" IIF(complete.month1='04','April',")
                    .Append(" IIF(complete.month1='05','May',")
                    .Append(" IIF(complete.month1='06','June',")
                    .Append(" IIF(complete.month1='07','July',")
                    .Append(" IIF(complete.month1='08','August',")
                    .Append(" IIF(complete.month1='09','September',")
                    .Append(" IIF(complete.month1='10','October',")
                    .Append(" IIF(complete.month1='11','November',")
                    .Append(" IIF(complete.month1='12','December'))))))))))))) as month1,")
                    .Append(" IIF(ISNULL(complete.reccount),0,complete.reccount),")
                    .Append(" IIF(ISNULL(incomplete.reccount),0,incomplete.reccount),")
                    .Append(" IIF(ISNULL(incomplete.reccount),complete.reccount, IIF(ISNULL(complete.reccount),incomplete.reccount,complete.reccount+incomplete.reccount)) AS total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS complete")
                    .Append(" LEFT JOIN")
                    .Append(" (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    ' This half also has no WHERE, and the Access no-range query ends here with no
                    ' final ORDER BY. Row order is therefore left to the database.
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")
                Else
                    ' Unlike the Access query, this label has no leading space, so its position
                    ' under year1 DESC differs between the two databases.
                    .Append("SELECT CASE incomplete.year1 WHEN '' THEN 'Unknown Year' ELSE incomplete.year1 END AS year1, incomplete.month1 as monthno,")
                    .Append(" CASE incomplete.month1 ")
                    .Append(" WHEN '01' THEN 'January'")
                    .Append(" WHEN '02' THEN 'February'")
                    .Append(" WHEN '03' THEN 'March'")
                    .Append(" WHEN '04' THEN 'April'")
                    .Append(" WHEN '05' THEN 'May'")
                    .Append(" WHEN '06' THEN 'June'")
                    .Append(" WHEN '07' THEN 'July'")
                    .Append(" WHEN '08' THEN 'August'")
                    .Append(" WHEN '09' THEN 'September'")
                    .Append(" WHEN '10' THEN 'October'")
                    .Append(" WHEN '11' THEN 'November'")
                    .Append(" WHEN '12' THEN 'December'")
                    .Append(" WHEN '' THEN 'Unknown Month' END AS month1,")
                    .Append(" COALESCE(complete.reccount,0) as completed,")
                    .Append(" COALESCE(incomplete.reccount, 0) as incomplete,")
                    .Append(" COALESCE(complete.reccount, 0) + COALESCE(incomplete.reccount, 0) as total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS complete ")
                    .Append(" RIGHT JOIN (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    ' The SQL Server no-range query still filters on strFrom and strTo, which the
                    ' default-window branch filled. On 10 June 2024 they run from 20220101 to
                    ' 20241231.
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")
                    ' The opening parenthesis before convert groups both bounds. The OR
                    ' incomplete.year1='' appended below is then an alternative to the whole
                    ' range, so undated incomplete groups pass.
                    .Append(" WHERE (convert(varchar(4),incomplete.year1) + convert(varchar(2),incomplete.month1) +'00' >= '" & Mid(strFrom, 1, 6) & "00")
                    ' String.Format closes the upper bound's quote and then the group's
                    ' parenthesis, which pairs with the one opened on the previous Append.
                    .Append(String.Format("' AND convert(varchar(4),incomplete.year1) + convert(varchar(2),incomplete.month1) +'00' <= '{0}')", Val(strTo)))

                    .Append(" OR incomplete.year1=''")
                    .Append(" UNION SELECT CASE complete.year1 WHEN '' THEN 'Unknown Year' ELSE complete.year1 END AS year1, complete.month1 as monthno,")
                    .Append(" CASE complete.month1 ")
                    .Append(" WHEN '01' THEN 'January'")
                    .Append(" WHEN '02' THEN 'February'")
                    .Append(" WHEN '03' THEN 'March'")
                    .Append(" WHEN '04' THEN 'April'")
                    .Append(" WHEN '05' THEN 'May'")
                    .Append(" WHEN '06' THEN 'June'")
                    .Append(" WHEN '07' THEN 'July'")
                    .Append(" WHEN '08' THEN 'August'")
                    .Append(" WHEN '09' THEN 'September'")
                    .Append(" WHEN '10' THEN 'October'")
                    .Append(" WHEN '11' THEN 'November'")
                    .Append(" WHEN '12' THEN 'December'")
                    .Append(" WHEN '' THEN  'Unknown Month' END AS month1,")
                    .Append(" COALESCE(complete.reccount,0) as completed,")
                    .Append(" COALESCE(incomplete.reccount, 0) as incomplete,")
                    .Append(" COALESCE(complete.reccount, 0) + COALESCE(incomplete.reccount, 0) as total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS complete")
                    .Append(" LEFT JOIN")
                    .Append(" (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")
                    .Append(" WHERE (convert(varchar(4),complete.year1) + convert(varchar(2),complete.month1) +'00' >= '" & Mid(strFrom, 1, 6) & "00")
                    .Append(String.Format("' AND convert(varchar(4), complete.year1) + convert(varchar(2),complete.month1) +'00' <= '{0}')", Val(strTo)))

                    ' Undated completed groups pass this half's filter in the same way, outside
                    ' the window.
                    .Append(" OR complete.year1=''")

                    ' A third UNION branch adds one total row for the years in strHighYear. Its
                    ' monthno of '0' and its blank month name keep it apart from the monthly rows.
                    .Append(" UNION SELECT")
                    ' With strCurYear 2021, year1 is '2021 AND earlier'. Under year1 DESC this
                    ' sorts after the '2022' rows and before the '2021' rows, because a longer
                    ' string with the same prefix sorts after the shorter one.
                    .Append(String.Format(" '{0} AND earlier' as year1, '0' as monthno, '  ' as month1,", strCurYear.Trim))
                    ' Position, not alias, decides where these counts land. The aliases complete
                    ' and incomplete give way to the first SELECT's names, completed and
                    ' incomplete.
                    .Append(" complete.reccount as complete, ")
                    .Append(" incomplete.reccount as incomplete, ")
                    ' Both counts come from one-row COUNT(*) subqueries, and COUNT(*) yields 0
                    ' rather than Null when nothing matches. This total is therefore a plain sum
                    ' with no null handling.
                    .Append(" complete.reccount+incomplete.reccount as total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount FROM Abstracts")
                    .Append(" WHERE completed = '1'")
                    ' The IN list is strHighYear, for example ('2021', '2019', '2020'). This row
                    ' counts abstracts whose first four date1stcont characters equal the cutoff
                    ' year or any year from the lowest stored year up to it.
                    .Append(String.Format(" AND SUBSTRING(date1stcont,1,4) IN ({0})", strHighYear))
                    ' The comma after this alias forms an implicit cross join of the two one-row
                    ' subqueries, so exactly one row results.
                    .Append(" ) AS complete, ")
                    .Append(" (SELECT COUNT(*) AS reccount FROM Abstracts")
                    .Append(" WHERE completed <> '1'")
                    .Append(String.Format(" AND SUBSTRING(date1stcont,1,4) IN ({0})", strHighYear))
                    .Append(" ) AS incomplete")

                    .Append(" ORDER BY year1 DESC, monthno ")
                End If
            End If
        End With

        ' The template path comes from the application config and the file name from resources.
        ' strSQL must be set before ConfigureReports runs.
        With g_ReportsGenerator
            ' These generator properties are assigned on every call, so no value left from an
            ' earlier report on the same g_ReportsGenerator carries into these fields.
            .bDBAudit = False
            ' The template path joins ReportTempaltePath and the completion-status file name with
            ' a backslash. strFullReportName, set next, keeps the bare file name.
            .strReportName = String.Format("{0}\{1}", objAppConfig.ReportTempaltePath, My.Resources.ReportCompletionStatus)
            .strFullReportName = My.Resources.ReportCompletionStatus

            ' bDateRange False means no range was passed, so the header uses the "all" caption.
            ' Otherwise the header uses PrintStartDate and PrintEndDate as formatted in
            ' btnOk_Click.
            If bDateRange = False Then
                .strHeader = My.Resources.CompletionReportAll
            Else
                ' Two spaces separate the caption from the dates here, while SummaryStatusReport's
                ' header uses none. For example, PrintStartDate and PrintEndDate appear as 'start
                ' To end' after the caption.
                .strHeader = String.Format("{0}  {1} To {2}", My.Resources.CompleteReportDateRange, PrintStartDate, PrintEndDate)
            End If

            .strSQL = strSql.ToString
            ' ConfigureReports is the single hand-off to the generator. Every value it reads for
            ' this report is assigned above it.
            .ConfigureReports()
        End With
    End Sub

    ''' <summary>
    ''' Builds the same completion-status report as MonthlyStatusReport, with the same guard,
    ''' default window, template and header rules. Its Access range queries bound by year alone, its
    ''' Access no-range query keeps the window's years and adds an 'AND earlier' row, and its year
    ''' list is seeded from strYearList rather than strCurYear.
    ''' </summary>
    Private Sub xMonthlyStatusReport(Optional ByVal strFrom As String = "", Optional ByVal strTo As String = "")
        Dim strSql As StringBuilder = New StringBuilder()
        Dim bDateRange As Boolean
        Dim strLowYear As String = String.Empty
        Dim strHighYear As String = String.Empty
        Dim strCurYear As String = String.Empty
        Dim IndateTime As Date
        Dim dDefaultStart As Date
        Dim strYearList As String = String.Empty

        ' The same empty-table guard as MonthlyStatusReport. When GetAbstractCount returns 0, no
        ' query is built and the generator is not called.
        If objDBManager.GetAbstractCount() = 0 Then
            MessageBox.Show(My.Resources.NoAbstracts, My.Resources.ProgramTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If


        If String.IsNullOrEmpty(strFrom) Then
            bDateRange = False
            IndateTime = Date.Today
            dDefaultStart = DateAdd(DateInterval.Day, -730, IndateTime)
            ' On 10 June 2024 this gives '20220101', and the next line gives '20241231', exactly
            ' as in MonthlyStatusReport.
            strFrom = Str(DatePart("YYYY", IndateTime)).Trim - 2 & String.Format("0101")
            strTo = String.Format("{0}1231", Str(DatePart("YYYY", IndateTime)).Trim)

            PrintStartDate = strFrom
            PrintEndDate = strTo

            ' strCurYear again comes out one year before the year of dDefaultStart, 2021 in that
            ' example. Here it is used only as the label of the 'AND earlier' row.
            strCurYear = Str(DatePart("YYYY", (DateAdd(DateInterval.Year, -1, dDefaultStart)))).Trim
        Else
            bDateRange = True
        End If

        ' With Select All checked, the default window is recomputed even when a range was passed.
        ' bDateRange keeps the value chosen above.
        If chkSelectAll.Checked = True Then
            IndateTime = Date.Today
            dDefaultStart = DateAdd(DateInterval.Day, -730, IndateTime)
            strFrom = Str(DatePart("YYYY", IndateTime)).Trim - 2 & String.Format("0101")
            strTo = String.Format("{0}1231", Str(DatePart("YYYY", IndateTime)).Trim)

            PrintStartDate = strFrom
            PrintEndDate = strTo
        End If

        ' The same single-row read of the lowest stored date. Its first four characters give the
        ' year at which the list loop starts.
        With objDBManager.GetLowestDate1stCont().Rows(0)
            If Not IsDBNull(.Item("lowest")) And (Not String.IsNullOrEmpty(.Item("lowest") & String.Empty)) Then
                strLowYear = .Item("lowest").Substring(0, 4)
            Else
                strLowYear = String.Empty
            End If
            ' The list is seeded from strYearList, not from strCurYear. strYearList is declared
            ' empty above and nothing in this method assigns it.
            strHighYear = String.Format("'{0}'", strYearList)

            ' Val(strYearList) is the loop bound. The loop runs only while the lowest year is
            ' numerically below it.
            While Val(strLowYear) < Val(strYearList)
                If Not String.IsNullOrEmpty(strHighYear) Then
                    strHighYear = String.Format("{0}, '{1}'", strHighYear, strLowYear)
                Else
                    strHighYear = String.Format("'{0}'", strLowYear)
                End If

                strLowYear = Str(Val(strLowYear) + 1).Trim
            End While
        End With

        With strSql
            If bDateRange = True Then
                If objApp.DBType = My.Resources.DBTypeAccess Then
                    .Append("SELECT incomplete.year1 AS year1, incomplete.month1 as monthno,")
                    .Append(" IIF(incomplete.month1 = '01','January',")
                    .Append(" IIF(incomplete.month1 = '' AND incomplete.year1 <> '', 'Unknown Month',")
                    .Append(" IIF(incomplete.month1 ='02','February',")
                    .Append(" IIF(incomplete.month1 ='03','March',")
                    .Append(" IIF(incomplete.month1 ='04','April',")
                    .Append(" IIF(incomplete.month1 ='05','May',")
                    .Append(" IIF(incomplete.month1 ='06','June',")
                    .Append(" IIF(incomplete.month1 ='07','July',")
                    .Append(" IIF(incomplete.month1 ='08','August',")
                    .Append(" IIF(incomplete.month1 ='09','September',")
                    .Append(" IIF(incomplete.month1 ='10','October',")
                    .Append(" IIF(incomplete.month1 ='11','November',")
                    .Append(" IIF(incomplete.month1 ='12','December')))))))))))))")
                    .Append(" AS month1, IIF(ISNULL(complete.reccount),0,complete.reccount) AS completed,")
                    .Append(" IIF(ISNULL(incomplete.reccount),0,incomplete.reccount) AS incomplete,")
                    .Append(" IIF(ISNULL(incomplete.reccount),complete.reccount, IIF(ISNULL(complete.reccount),incomplete.reccount,complete.reccount+incomplete.reccount)) AS total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont <> null")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS complete ")
                    .Append(" RIGHT JOIN (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont <> null")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")
                    ' This Access filter compares year1 alone, so the bounds are whole years. From
                    ' 20230415 to 20230620, for example, every month of 2023 is kept.
                    .Append(" WHERE incomplete.year1 >= '" & Mid(strFrom, 1, 4) & "'")
                    .Append(" AND incomplete.year1 <= '" & Mid(strTo, 1, 4) & "'")
                    .Append(" UNION SELECT complete.year1 as year1, complete.month1 as monthno,")
                    .Append(" IIF(complete.month1 = '01','January',")
                    .Append(" IIF(complete.month1 = '' AND complete.year1<>'', 'Unknown Month',")
                    .Append(" IIF(complete.month1='02','February',")
                    .Append(" IIF(complete.month1='03','March',")
                    .Append(" IIF(complete.month1='04','April',")
                    .Append(" IIF(complete.month1='05','May',")
                    .Append(" IIF(complete.month1='06','June',")
                    .Append(" IIF(complete.month1='07','July',")
                    .Append(" IIF(complete.month1='08','August',")
                    .Append(" IIF(complete.month1='09','September',")
                    .Append(" IIF(complete.month1='10','October',")
                    .Append(" IIF(complete.month1='11','November',")
                    .Append(" IIF(complete.month1='12','December'))))))))))))) as month1,")
                    .Append(" IIF(ISNULL(complete.reccount),0,complete.reccount),")
                    .Append(" IIF(ISNULL(incomplete.reccount),0,incomplete.reccount),")
                    .Append(" IIF(ISNULL(incomplete.reccount),complete.reccount, IIF(ISNULL(complete.reccount),incomplete.reccount,complete.reccount+incomplete.reccount)) AS total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont <> null")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS complete")
                    .Append(" LEFT JOIN")
                    .Append(" (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont <> null")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")
                    ' The LEFT JOIN half uses the same year-only bounds, applied to
                    ' complete.year1.
                    .Append(" WHERE complete.year1 >= '" & Mid(strFrom, 1, 4) & "'")
                    .Append(" AND complete.year1 <= '" & Mid(strTo, 1, 4) & "'")

                    .Append(" ORDER BY year1 DESC, monthno ")
                Else
                    ' The SQL Server range query matches MonthlyStatusReport's. Months compare as
                    ' yyyyMM00 text against a lower bound built from strFrom's year and month and
                    ' the full eight-digit strTo.
                    .Append("SELECT incomplete.year1 AS year1, incomplete.month1 as monthno,")
                    .Append(" CASE incomplete.month1 ")
                    .Append(" WHEN '01' THEN 'January'")
                    .Append(" WHEN '02' THEN 'February'")
                    .Append(" WHEN '03' THEN 'March'")
                    .Append(" WHEN '04' THEN 'April'")
                    .Append(" WHEN '05' THEN 'May'")
                    .Append(" WHEN '06' THEN 'June'")
                    .Append(" WHEN '07' THEN 'July'")
                    .Append(" WHEN '08' THEN 'August'")
                    .Append(" WHEN '09' THEN 'September'")
                    .Append(" WHEN '10' THEN 'October'")
                    .Append(" WHEN '11' THEN 'November'")
                    .Append(" WHEN '12' THEN 'December'")
                    .Append(" WHEN ''  THEN 'Unknown Month' END AS month1,")
                    .Append(" COALESCE(complete.reccount,0) as completed,")
                    .Append(" COALESCE(incomplete.reccount, 0) as incomplete,")
                    .Append(" COALESCE(complete.reccount, 0) + COALESCE(incomplete.reccount, 0) as total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS complete")
                    .Append(" RIGHT JOIN (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")
                    .Append(" WHERE convert(varchar(4),incomplete.year1) + convert(varchar(2),incomplete.month1) +'00' >= '" & Mid(strFrom, 1, 6) & "00")
                    .Append("' AND convert(varchar(4),incomplete.year1) + convert(varchar(2),incomplete.month1) +'00' <= '" & Val(strTo))
                    .Append("' UNION SELECT complete.year1 as year1, complete.month1 as monthno,")
                    .Append(" CASE complete.month1 ")
                    .Append(" WHEN '01' THEN 'January'")
                    .Append(" WHEN '02' THEN 'February'")
                    .Append(" WHEN '03' THEN 'March'")
                    .Append(" WHEN '04' THEN 'April'")
                    .Append(" WHEN '05' THEN 'May'")
                    .Append(" WHEN '06' THEN 'June'")
                    .Append(" WHEN '07' THEN 'July'")
                    .Append(" WHEN '08' THEN 'August'")
                    .Append(" WHEN '09' THEN 'September'")
                    .Append(" WHEN '10' THEN 'October'")
                    .Append(" WHEN '11' THEN 'November'")
                    .Append(" WHEN '12' THEN 'December'")
                    .Append(" WHEN '' THEN 'Unknown Month' END AS month1,")
                    .Append(" COALESCE(complete.reccount,0) as completed,")
                    .Append(" COALESCE(incomplete.reccount, 0) as incomplete,")
                    .Append(" COALESCE(complete.reccount, 0) + COALESCE(incomplete.reccount, 0) as total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS complete")
                    .Append(" LEFT JOIN")
                    .Append(" (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")
                    .Append(" WHERE convert(varchar(4),complete.year1) + convert(varchar(2),complete.month1) +'00' >= '" & Mid(strFrom, 1, 6) & "00")
                    .Append("' AND convert(varchar(4), complete.year1) + convert(varchar(2),complete.month1) +'00' <= '" & Val(strTo))
                    .Append("' ORDER BY year1 DESC, monthno ")
                End If
            Else
                If objApp.DBType = My.Resources.DBTypeAccess Then
                    .Append("SELECT IIF(incomplete.year1='',' Unknown Year',incomplete.year1) AS year1, incomplete.month1 as monthno,")
                    .Append(" IIF(incomplete.month1 = '01','January',")
                    .Append(" IIF(incomplete.month1 = '' AND incomplete.year1<>'', 'Unknown Month',")
                    .Append(" IIF(incomplete.month1 ='02','February',")
                    .Append(" IIF(incomplete.month1 ='03','March',")
                    .Append(" IIF(incomplete.month1 ='04','April',")
                    .Append(" IIF(incomplete.month1 ='05','May',")
                    .Append(" IIF(incomplete.month1 ='06','June',")
                    .Append(" IIF(incomplete.month1 ='07','July',")
                    .Append(" IIF(incomplete.month1 ='08','August',")
                    .Append(" IIF(incomplete.month1 ='09','September',")
                    .Append(" IIF(incomplete.month1 ='10','October',")
                    .Append(" IIF(incomplete.month1 ='11','November',")
                    .Append(" IIF(incomplete.month1 ='12','December')))))))))))))")
                    .Append(" AS month1, IIF(ISNULL(complete.reccount),0,complete.reccount) AS completed,")
                    .Append(" IIF(ISNULL(incomplete.reccount),0,incomplete.reccount) AS incomplete,")
                    .Append(" IIF(ISNULL(incomplete.reccount),complete.reccount, IIF(ISNULL(complete.reccount),incomplete.reccount,complete.reccount+incomplete.reccount)) AS total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont <> null")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS complete ")
                    .Append(" RIGHT JOIN (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont <> null")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")
                    ' The parentheses group the two year bounds, so the OR on the second line
                    ' below stands as an alternative to both. Even with no range passed, the
                    ' default window's years filter this half: on 10 June 2024, '2022' to '2024'.
                    .Append(" WHERE (incomplete.year1 >= '" & Mid(strFrom, 1, 4) & "'")

                    .Append(String.Format(" AND incomplete.year1 <= '{0}')", Mid(strTo, 1, 4)))
                    ' Incomplete groups with an empty year pass whatever the bounds.
                    .Append(" OR incomplete.year1=''")

                    .Append(" UNION SELECT IIF(complete.year1='',' Unknown Year',complete.year1) AS year1, complete.month1 as monthno,")

                    .Append(" IIF(complete.month1 = '01','January',")
                    .Append(" IIF(complete.month1 = '' AND complete.year1<>'', 'Unknown Month',")
                    .Append(" IIF(complete.month1='02','February',")
                    .Append(" IIF(complete.month1='03','March',")
                    .Append(" IIF(complete.month1='04','April',")
                    .Append(" IIF(complete.month1='05','May',")
                    .Append(" IIF(complete.month1='06','June',")
                    .Append(" IIF(complete.month1='07','July',")
                    .Append(" IIF(complete.month1='08','August',")
                    .Append(" IIF(complete.month1='09','September',")
                    .Append(" IIF(complete.month1='10','October',")
                    .Append(" IIF(complete.month1='11','November',")
                    .Append(" IIF(complete.month1='12','December'))))))))))))) as month1,")

                    .Append(" IIF(ISNULL(complete.reccount),0,complete.reccount),")
                    .Append(" IIF(ISNULL(incomplete.reccount),0,incomplete.reccount),")
                    .Append(" IIF(ISNULL(incomplete.reccount),complete.reccount, IIF(ISNULL(complete.reccount),incomplete.reccount,complete.reccount+incomplete.reccount)) AS total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont <> null")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS complete")
                    .Append(" LEFT JOIN")
                    .Append(" (SELECT COUNT(*) AS reccount,")
                    .Append(" Mid(date1stcont, 1, 4) AS year1,")
                    .Append(" Mid(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont <> null")
                    .Append(" GROUP BY Mid(date1stcont, 1, 4), Mid(date1stcont, 5, 2)")
                    .Append(" ORDER BY Mid(date1stcont, 1, 4) DESC, Mid(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    ' This LEFT JOIN half has no WHERE, so completed months are not limited to the
                    ' window's years.
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")

                    .Append(" UNION SELECT")
                    .Append(String.Format(" '{0} AND earlier' as year1, '0' as monthno, '  ' as month1,", strCurYear.Trim))
                    .Append(" complete.reccount as complete, ")
                    .Append(" incomplete.reccount as incomplete, ")
                    .Append(" complete.reccount+incomplete.reccount as total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount FROM Abstracts")
                    .Append(" WHERE completed = '1'")
                    ' Access takes the first four characters with Mid where the SQL Server query
                    ' uses SUBSTRING. The IN list comes from strHighYear as built above.
                    .Append(String.Format(" AND Mid(date1stcont,1,4) IN ({0})", strHighYear))
                    .Append(" ) AS complete, ")
                    .Append(" (SELECT COUNT(*) AS reccount FROM Abstracts")
                    .Append(" WHERE completed <> '1'")
                    .Append(String.Format(" AND Mid(date1stcont,1,4) IN ({0})", strHighYear))
                    .Append(" ) AS incomplete")
                    ' year1 DESC and then monthno order the whole three-part UNION, including the
                    ' 'AND earlier' row.
                    .Append(" ORDER BY year1 DESC, monthno ")
                Else
                    ' The SQL Server no-range query has the same structure as
                    ' MonthlyStatusReport's: undated groups pass through the OR tests, and the
                    ' 'AND earlier' row is added last.
                    .Append("SELECT CASE incomplete.year1 WHEN '' THEN 'Unknown Year' ELSE incomplete.year1 END AS year1, incomplete.month1 as monthno,")
                    .Append(" CASE incomplete.month1 ")
                    .Append(" WHEN '01' THEN 'January'")
                    .Append(" WHEN '02' THEN 'February'")
                    .Append(" WHEN '03' THEN 'March'")
                    .Append(" WHEN '04' THEN 'April'")
                    .Append(" WHEN '05' THEN 'May'")
                    .Append(" WHEN '06' THEN 'June'")
                    .Append(" WHEN '07' THEN 'July'")
                    .Append(" WHEN '08' THEN 'August'")
                    .Append(" WHEN '09' THEN 'September'")
                    .Append(" WHEN '10' THEN 'October'")
                    .Append(" WHEN '11' THEN 'November'")
                    .Append(" WHEN '12' THEN 'December'")
                    .Append(" WHEN '' THEN 'Unknown Month' END AS month1,")
                    .Append(" COALESCE(complete.reccount,0) as completed,")
                    .Append(" COALESCE(incomplete.reccount, 0) as incomplete,")
                    .Append(" COALESCE(complete.reccount, 0) + COALESCE(incomplete.reccount, 0) as total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS complete ")
                    .Append(" RIGHT JOIN (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")
                    .Append(" WHERE convert(varchar(4),incomplete.year1) + convert(varchar(2),incomplete.month1) +'00' >= '" & Mid(strFrom, 1, 6) & "00")
                    .Append(String.Format("' AND convert(varchar(4),incomplete.year1) + convert(varchar(2),incomplete.month1) +'00' <= '{0}')", Val(strTo)))

                    .Append(" OR incomplete.year1=''")
                    .Append(" UNION SELECT CASE complete.year1 WHEN '' THEN 'Unknown Year' ELSE complete.year1 END AS year1, complete.month1 as monthno,")
                    .Append(" CASE complete.month1 ")
                    .Append(" WHEN '01' THEN 'January'")
                    .Append(" WHEN '02' THEN 'February'")
                    .Append(" WHEN '03' THEN 'March'")
                    .Append(" WHEN '04' THEN 'April'")
                    .Append(" WHEN '05' THEN 'May'")
                    .Append(" WHEN '06' THEN 'June'")
                    .Append(" WHEN '07' THEN 'July'")
                    .Append(" WHEN '08' THEN 'August'")
                    .Append(" WHEN '09' THEN 'September'")
                    .Append(" WHEN '10' THEN 'October'")
                    .Append(" WHEN '11' THEN 'November'")
                    .Append(" WHEN '12' THEN 'December'")
                    .Append(" WHEN '' THEN  'Unknown Month' END AS month1,")
                    .Append(" COALESCE(complete.reccount,0) as completed,")
                    .Append(" COALESCE(incomplete.reccount, 0) as incomplete,")
                    .Append(" (COALESCE(complete.reccount, 0) + COALESCE(incomplete.reccount, 0) as total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed = '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS complete")
                    .Append(" LEFT JOIN")
                    .Append(" (SELECT COUNT(*) AS reccount,")
                    .Append(" SUBSTRING(date1stcont, 1, 4) AS year1,")
                    .Append(" SUBSTRING(date1stcont, 5, 2) AS month1")
                    .Append(" FROM Abstracts WHERE completed <> '1'")
                    .Append(" AND date1stcont IS NOT NULL")
                    .Append(" GROUP BY SUBSTRING(date1stcont, 1, 4), SUBSTRING(date1stcont, 5, 2))")
                    .Append(" AS incomplete")
                    .Append(" ON (complete.month1 = incomplete.month1) AND (complete.year1 = incomplete.year1)")
                    .Append(" WHERE convert(varchar(4),complete.year1) + convert(varchar(2),complete.month1) +'00' >= '" & Mid(strFrom, 1, 6) & "00")
                    .Append(String.Format("' AND convert(varchar(4), complete.year1) + convert(varchar(2),complete.month1) +'00' <= '{0}')", Val(strTo)))

                    .Append(" OR complete.year1=''")

                    .Append(" UNION SELECT")
                    .Append(String.Format(" '{0} AND earlier' as year1, '0' as monthno, '  ' as month1,", strCurYear.Trim))
                    .Append(" complete.reccount as complete, ")
                    .Append(" incomplete.reccount as incomplete, ")
                    .Append(" complete.reccount+incomplete.reccount as total")
                    .Append(" FROM (SELECT COUNT(*) AS reccount FROM Abstracts")
                    .Append(" WHERE completed = '1'")
                    .Append(String.Format(" AND SUBSTRING(date1stcont,1,4) IN ({0})", strHighYear))
                    .Append(" ) AS complete, ")
                    .Append(" (SELECT COUNT(*) AS reccount FROM Abstracts")
                    .Append(" WHERE completed <> '1'")
                    .Append(String.Format(" AND SUBSTRING(date1stcont,1,4) IN ({0})", strHighYear))
                    .Append(" ) AS incomplete")
                    .Append(" ORDER BY year1 DESC, monthno ")
                End If
            End If

        End With

        With g_ReportsGenerator
            .bDBAudit = False
            .strReportName = String.Format("{0}\{1}", objAppConfig.ReportTempaltePath, My.Resources.ReportCompletionStatus)
            .strFullReportName = My.Resources.ReportCompletionStatus

            ' The same header rule as MonthlyStatusReport. The 'all' caption is used when no range
            ' was passed, otherwise the caption followed by PrintStartDate To PrintEndDate.
            If bDateRange = False Then
                .strHeader = My.Resources.CompletionReportAll
            Else
                .strHeader = String.Format("{0}  {1} To {2}", My.Resources.CompleteReportDateRange, PrintStartDate, PrintEndDate)
            End If

            .strSQL = strSql.ToString
            .ConfigureReports()
        End With
    End Sub


    ''' <summary>
    ''' Prints two rows, Number Complete (completed = '1') and Number Incomplete (completed = '0').
    ''' Each row is split into exported, where dateoffloaded is set, and unexported, where it is
    ''' null. With either bound empty, no date filter is applied.
    ''' </summary>
    Public Sub SummaryStatusReport(Optional ByVal strFrom As String = "", Optional ByVal strTo As String = "")
        ' The query is two UNIONed one-row SELECTs. Each cross joins two COUNT subqueries, and
        ' with a range the date filter is appended inside each subquery just before its closing
        ' parenthesis.
        Dim strSql As StringBuilder = New StringBuilder()
        ' Same guard as the monthly report: no abstracts means a message and no report.
        If objDBManager.GetAbstractCount() = 0 Then
            MessageBox.Show(My.Resources.NoAbstracts, My.Resources.ProgramTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Nothing is appended before this branch, so the whole query text comes from one of the
        ' two variants below.
        With strSql
            ' An empty value in either bound is enough to take the undated query, and the header
            ' check below uses the same test.
            If String.IsNullOrEmpty(strFrom) Or String.IsNullOrEmpty(strTo) Then
                ' In the undated variant, each WHERE string ends with the ')' that closes its
                ' COUNT subquery.
                .Append("SELECT  'Number Complete' as caption,")
                .Append(" exported.completeexported AS exported,")
                .Append(" unexported.completeunexported AS unexported,")
                .Append(" exported.completeexported + unexported.completeunexported AS total")
                ' Each row's FROM lists two single-row COUNT subqueries side by side. Their cross
                ' join is exactly one row, so exported and unexported can be read and added
                ' together.
                .Append(" FROM (SELECT COUNT(*) AS completeexported")
                If objApp.DBType = My.Resources.DBTypeAccess Then
                    ' Access tests for null with isnull(...) = true/false. SQL Server needs IS
                    ' NULL / IS NOT NULL syntax, so every subquery is written both ways.
                    .Append(" FROM Abstracts WHERE completed = '1' AND isnull(dateoffloaded) = false)")
                Else
                    .Append(" FROM Abstracts WHERE completed = '1' AND dateoffloaded IS NOT NULL)")
                End If

                .Append(" AS exported,")
                .Append(" (SELECT COUNT(*) AS completeunexported")
                If objApp.DBType = My.Resources.DBTypeAccess Then
                    .Append(" FROM Abstracts WHERE completed = '1' AND isnull(dateoffloaded) = true)")
                Else
                    .Append(" FROM Abstracts WHERE completed = '1' AND dateoffloaded IS NULL)")
                End If

                .Append(" AS unexported")
                ' The captions differ, so UNION never merges the complete and incomplete rows even
                ' when their counts match.
                .Append(" UNION SELECT  'Number Incomplete' as caption,")
                .Append(" exported.incompleteexported AS exported,")
                .Append(" unexported.incompleteunexported AS unexported,")
                .Append(" exported.incompleteexported + unexported.incompleteunexported AS total")
                .Append(" FROM (SELECT COUNT(*) AS incompleteexported")
                .Append(" FROM Abstracts")
                If objApp.DBType = My.Resources.DBTypeAccess Then
                    ' Incomplete here means completed = '0' exactly. Rows whose completed holds
                    ' any other value are counted in neither the complete row nor the incomplete
                    ' row.
                    .Append(" WHERE completed = '0' AND isnull(dateoffloaded) = false)")
                Else
                    .Append(" WHERE completed = '0' AND dateoffloaded IS NOT NULL)")
                End If
                .Append(" AS exported,")
                .Append(" (SELECT COUNT(*) AS incompleteunexported")
                If objApp.DBType = My.Resources.DBTypeAccess Then
                    .Append(" FROM Abstracts WHERE completed = '0' AND isnull(dateoffloaded) = true)")
                Else
                    .Append(" FROM Abstracts WHERE completed = '0' AND dateoffloaded IS NULL)")
                End If
                .Append(" AS unexported")
            Else
                ' In the dated variant, each base WHERE is written without its closing
                ' parenthesis. The chosen date filter string supplies it, so every filter must end
                ' with ')'.
                .Append("SELECT  'Number Complete' as caption,")
                .Append(" exported.completeexported AS exported,")
                .Append(" unexported.completeunexported AS unexported,")
                .Append(" exported.completeexported + unexported.completeunexported AS total")
                .Append(" FROM (SELECT COUNT(*) AS completeexported")

                If objApp.DBType = My.Resources.DBTypeAccess Then
                    .Append(" FROM Abstracts WHERE completed = '1' AND isnull(dateoffloaded) = false")
                Else
                    .Append(" FROM Abstracts WHERE completed = '1' AND dateoffloaded IS NOT NULL")
                End If

                ' The date filter is picked by comparing the year parts as text, then the month
                ' parts. This works because both bounds are fixed-width yyyyMMdd strings, so text
                ' order matches date order.
                If Mid(strFrom, 1, 4) < Mid(strTo, 1, 4) Then
                    ' When the years differ, only the start year bounds the range from below. From
                    ' 20220315 to 20231031, for example, every 2022 month counts, and the upper
                    ' bound is the full end date.
                    .Append(String.Format(" AND mid(date1stcont,1,4) >= '{0}' AND date1stcont <= '{1}')", Mid(strFrom, 1, 4), strTo))
                ElseIf Mid(strFrom, 1, 4) = Mid(strFrom, 1, 4) Then
                    ' When a single year is covered from January to December, the filter reduces
                    ' to that year plus the end date. For example, 20230101 to 20231231 keeps
                    ' everything from '2023' up to '20231231'.
                    If Mid(strFrom, 5, 2) = "01" And Mid(strTo, 5, 2) = "12" Then
                        .Append(String.Format(" AND mid(date1stcont,1,4) >= '{0}' AND date1stcont <= '{1}')", Mid(strFrom, 1, 4), strTo))
                    Else
                        If Mid(strFrom, 5, 2) < Mid(strTo, 5, 2) Then
                            ' Within one year, a start month earlier than the end month compares
                            ' on year-and-month. For example, 20230315 to 20230620 keeps all of
                            ' March 2023 ('202303') through 20 June.
                            .Append(String.Format(" AND mid(date1stcont,1,6) >= '{0}' AND date1stcont <= '{1}')", Mid(strFrom, 1, 6), strTo))
                        ElseIf Mid(strFrom, 5, 2) = Mid(strTo, 5, 2) Then
                            ' When start and end fall in the same month, the exact day bounds
                            ' apply. For example, 20230305 to 20230320 keeps only those sixteen
                            ' days.
                            .Append(String.Format(" AND date1stcont >= '{0}' AND date1stcont <= '{1}')", strFrom, strTo))
                        Else
                            MsgBox("Invalid date range.")
                        End If
                    End If
                Else
                    MsgBox("Invalid date range.")
                End If
                ' The alias follows the filter's ')', so exported names the first COUNT subquery
                ' of the complete row.
                .Append(" AS exported,")
                .Append(" (SELECT COUNT(*) AS completeunexported")
                If objApp.DBType = My.Resources.DBTypeAccess Then
                    .Append(" FROM Abstracts WHERE completed = '1' AND isnull(dateoffloaded) = true")
                Else
                    .Append(" FROM Abstracts WHERE completed = '1' AND dateoffloaded IS NULL")
                End If
                ' The filter choice is repeated for each of the four subqueries. A change to the
                ' date rules must be made in all four places, or the exported and unexported
                ' counts would cover different dates.
                If Mid(strFrom, 1, 4) < Mid(strTo, 1, 4) Then
                    ' A bare year can serve as the lower bound against a full yyyyMMdd value. As
                    ' text, any date in that year sorts at or after it: '20220101' >= '2022'
                    ' holds, while '20211231' >= '2022' does not.
                    .Append(String.Format(" AND date1stcont >= '{0}' AND date1stcont <= '{1}')", Mid(strFrom, 1, 4), strTo))
                ElseIf Mid(strFrom, 1, 4) = Mid(strFrom, 1, 4) Then
                    If Mid(strFrom, 5, 2) = "01" And Mid(strTo, 5, 2) = "12" Then
                        .Append(String.Format(" AND mid(date1stcont,1,4) >= '{0}' AND date1stcont <= '{1}')", Mid(strFrom, 1, 4), strTo))
                    Else
                        If Mid(strFrom, 5, 2) < Mid(strTo, 5, 2) Then
                            .Append(String.Format(" AND mid(date1stcont,1,6) >= '{0}' AND date1stcont <= '{1}')", Mid(strFrom, 1, 6), strTo))
                        ElseIf Mid(strFrom, 5, 2) = Mid(strTo, 5, 2) Then
                            .Append(String.Format(" AND date1stcont >= '{0}' AND date1stcont <= '{1}')", strFrom, strTo))
                        Else
                            MsgBox("Invalid date range.")
                        End If
                    End If
                Else
                    MsgBox("Invalid date range.")
                End If
                ' The trailing space keeps the alias apart from the UNION appended next.
                .Append(" AS unexported ")

                ' The incomplete row applies the same filter choice to completed = '0'. Its
                ' captions differ from the complete row's, so the two rows stay distinct.
                .Append(" UNION SELECT  'Number Incomplete' as caption,")
                .Append(" exported.incompleteexported AS exported,")
                .Append(" unexported.incompleteunexported AS unexported,")
                .Append(" exported.incompleteexported + unexported.incompleteunexported AS total")
                .Append(" FROM (SELECT COUNT(*) AS incompleteexported")
                .Append(" FROM Abstracts")
                If objApp.DBType = My.Resources.DBTypeAccess Then
                    .Append(" WHERE completed = '0' AND isnull(dateoffloaded) = false")
                Else
                    .Append(" WHERE completed = '0' AND dateoffloaded IS NOT NULL")
                End If

                If Mid(strFrom, 1, 4) < Mid(strTo, 1, 4) Then
                    ' In the cross-year case the full date1stcont is compared against the bare
                    ' start year. From 20220315 to 20231031, '20220101' is kept and '20231101' is
                    ' not, since '20231101' sorts after '20231031'.
                    .Append(String.Format(" AND date1stcont >= '{0}' AND date1stcont <= '{1}')", Mid(strFrom, 1, 4), strTo))
                ElseIf Mid(strFrom, 1, 4) = Mid(strFrom, 1, 4) Then
                    If Mid(strFrom, 5, 2) = "01" And Mid(strTo, 5, 2) = "12" Then
                        .Append(String.Format(" AND mid(date1stcont,1,4) >= '{0}' AND date1stcont <= '{1}')", Mid(strFrom, 1, 4), strTo))
                    Else
                        If Mid(strFrom, 5, 2) < Mid(strTo, 5, 2) Then
                            .Append(String.Format(" AND mid(date1stcont,1,6) >= '{0}' AND date1stcont <= '{1}')", Mid(strFrom, 1, 6), strTo))
                        ElseIf Mid(strFrom, 5, 2) = Mid(strTo, 5, 2) Then
                            ' In the same-month case, for example 20230305 to 20230320, '20230320'
                            ' is kept and '20230321' is not.
                            .Append(String.Format(" AND date1stcont >= '{0}' AND date1stcont <= '{1}')", strFrom, strTo))
                        Else
                            MsgBox("Invalid date range.")
                        End If
                    End If
                Else
                    MsgBox("Invalid date range.")
                End If
                .Append(" AS exported,")
                .Append(" (SELECT COUNT(*) AS incompleteunexported")

                If objApp.DBType = My.Resources.DBTypeAccess Then
                    .Append(" FROM Abstracts WHERE completed = '0' AND isnull(dateoffloaded) = true")
                Else
                    .Append(" FROM Abstracts WHERE completed = '0' AND dateoffloaded IS NULL")
                End If

                If Mid(strFrom, 1, 4) < Mid(strTo, 1, 4) Then
                    .Append(String.Format(" AND date1stcont >= '{0}' AND date1stcont <= '{1}')", Mid(strFrom, 1, 4), strTo))
                ElseIf Mid(strFrom, 1, 4) = Mid(strFrom, 1, 4) Then
                    If Mid(strFrom, 5, 2) = "01" And Mid(strTo, 5, 2) = "12" Then
                        .Append(String.Format(" AND mid(date1stcont,1,4) >= '{0}' AND date1stcont <= '{1}')", Mid(strFrom, 1, 4), strTo))
                    Else
                        If Mid(strFrom, 5, 2) < Mid(strTo, 5, 2) Then
                            .Append(String.Format(" AND mid(date1stcont,1,6) >= '{0}' AND date1stcont <= '{1}')", Mid(strFrom, 1, 6), strTo))
                        ElseIf Mid(strFrom, 5, 2) = Mid(strTo, 5, 2) Then
                            ' The last subquery uses the same same-month bounds, so all four
                            ' counts in the report agree on the days covered.
                            .Append(String.Format(" AND date1stcont >= '{0}' AND date1stcont <= '{1}')", strFrom, strTo))
                        Else
                            MsgBox("Invalid date range.")
                        End If
                    End If
                Else
                    MsgBox("Invalid date range.")
                End If

                ' This alias ends the query. No ORDER BY follows, so the order of the two rows is
                ' left to the database.
                .Append(" AS unexported ")
            End If
        End With
        With g_ReportsGenerator
            .bDBAudit = False
            ' This report uses the status-report template, not the completion-status template of
            ' the monthly report.
            .strReportName = String.Format("{0}\{1}", objAppConfig.ReportTempaltePath, My.Resources.ReportStatusReport)
            .strFullReportName = My.Resources.ReportStatusReport

            ' The same either-empty test as the query choice above, so the 'all' caption always
            ' goes with the undated query.
            If String.IsNullOrEmpty(strFrom) Or String.IsNullOrEmpty(strTo) Then
                .strHeader = My.Resources.CompletionReportAll
            Else
                ' PrintStartDate and PrintEndDate must already be set by btnOk_Click. This public
                ' method does not set them itself.
                .strHeader = String.Format("{0}{1} To {2}", My.Resources.CompleteReportDateRange, PrintStartDate, PrintEndDate)
            End If

            .strSQL = strSql.ToString
            ' As in the monthly report, ConfigureReports runs only after strSQL and the header are
            ' in place.
            .ConfigureReports()
        End With
    End Sub

    ''' <summary>
    ''' The form disposes itself on close, so a closed instance cannot be shown again and a new one
    ''' is needed each time. Focus then returns to AbstractPlusMDI.
    ''' </summary>
    Private Sub CompletionReport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
        ' The focus request acts on the main window, not on this form, so it still runs after this
        ' form's Dispose call.
        AbstractPlusMDI.Focus()
    End Sub

    ''' <summary>
    ''' Seeds the boxes from today. On 10 June 2024, start gets "202401/01/" and end gets
    ''' "20240610". The mask set from resources decides how these display. btnOk_Click then reads
    ''' the displayed text back at offsets 0, 5 and 8.
    ''' </summary>
    Private Sub CompletionReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both boxes are set on every load from today's date only; the time part is not used.
        Dim indatetime As Date = Date.Today
        dtpStart.Text = Year(indatetime) & "01/01/"
        ' Format with 'yyyyMMdd' gives eight digits with no separators. For example, 10 June 2024
        ' gives 20240610, and the mask decides how those digits appear before btnOk_Click reads
        ' them back.
        dtpEnd.Text = Format(indatetime, "yyyyMMdd")
    End Sub
End Class
