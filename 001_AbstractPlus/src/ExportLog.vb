' A Windows Forms screen that lists export log entries, shows which export types an entry used,
' previews the abstracts it exported, and prints a report for it. Select and Show All bind tbLog
' to rows from objDBManager.GetExportLog and then call LoadData. LoadData reads the current
' entry's ID from cell 9, ticks the matching rows of tblExportType, splits the stored SQL into its
' WHERE and ORDER BY text, and fills tbRecords. bSetup is raised while grids are rebound so
' tbLog_SelectionChanged does not re-enter LoadData. Print repeats the SQL split, limits it to the
' logged RegIDs and hands it to the shared report generator.
Imports System.Text

Public Class ExportLog

#Region "Module Level Variable Declarations"
  ''' <summary>
  ''' ID of the selected log entry, taken from cell 9 of tbLog's current row; set by both LoadData
  ''' and Print.
  ''' </summary>
  Private iLogID As Integer
  ''' <summary>
  ''' Set by LoadData from ExportFieldsID; when above zero, Print joins all five Abstracts tables.
  ''' </summary>
  Private iExtractFields As Integer
  ''' <summary>
  ''' True when the stored SQL text contains "SELECT"; passed on to the preview query.
  ''' </summary>
  Private bFields As Boolean
  ''' <summary>
  ''' Re-entry guard: while True, selection changes in tbLog do not reload the preview.
  ''' </summary>
  Private bSetup As Boolean
  ''' <summary>
  ''' Stored SQL text of the last log row read by LoadData, with its WHERE and ORDER BY parts split
  ''' out below.
  ''' </summary>
  Private strSQL As String
  Private strWhere As String
  Private strOrder As String

#End Region

  ''' <summary>
  ''' Chooses a GetExportLog overload from the date checkbox and the reference ID text; with neither
  ''' filter it only shows a warning.
  ''' </summary>
  Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
    bSetup = True
    Dim dT As DataTable

    With tbLog
      If chkDate.Checked And txtAbsRefID.Text.Length > 0 Then
        dT = GlobalVariables.objDBManager.GetExportLog(CStr(dtFrom.Value), CStr(dtTo.Value), txtAbsRefID.Text)
        .DataSource = dT
        .Focus()
        ' An empty result returns before LoadData, so the preview grid keeps its previous
        ' contents; bSetup is cleared on every exit path.
        If dT.Rows.Count = 0 Then
          bSetup = False
          Exit Sub
        End If
      ElseIf chkDate.Checked And txtAbsRefID.Text.Length < 1 Then
        dT = GlobalVariables.objDBManager.GetExportLog(CStr(dtFrom.Value), CStr(dtTo.Value))
        .DataSource = dT
        .Focus()
        If dT.Rows.Count = 0 Then
          bSetup = False
          Exit Sub
        End If
      ElseIf chkDate.CheckState = CheckState.Unchecked And txtAbsRefID.Text.Length > 0 Then
        dT = GlobalVariables.objDBManager.GetExportLog(txtAbsRefID.Text)
        .DataSource = dT
        .Focus()
        If dT.Rows.Count = 0 Then
          bSetup = False
          Exit Sub
        End If
      Else
        MessageBox.Show(My.Resources.ExportOptions, My.Resources.ExportOptionsTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        bSetup = False
        Exit Sub
      End If
    End With

    LoadData()

    bSetup = False
  End Sub

  ''' <summary>
  ''' Lists every log entry with no filter, then loads the preview for the current row.
  ''' </summary>
  Private Sub btnShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowAll.Click
    bSetup = True

    With tbLog
      .DataSource = GlobalVariables.objDBManager.GetExportLog()
      .Focus()
      LoadData()
    End With

    bSetup = False
  End Sub

  ''' <summary>
  ''' Rebuilds the logged export's query as a report query restricted to its RegIDs, plus a display
  ''' version without that restriction.
  ''' </summary>
  Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
    Dim dRLogRecord As DataRow
    Dim sBufSQL As New StringBuilder
    Dim strSQL1 As String
    Dim strSQL2 As String
    Dim sBufFieldsForSQL As New StringBuilder
    Dim iOrderPos As Integer
    Dim iWherePos As Integer

    Dim d_strOrder As String = String.Empty
    Dim d_strWhere As String = String.Empty

    If tbLog.RowCount > 0 Then
      iLogID = CInt(tbLog.CurrentRow.Cells(9).Value)
    Else
      MessageBox.Show(My.Resources.PrintLogError, My.Resources.PrintExportLogTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
      Exit Sub
    End If

    With sBufSQL
      ' Only the first row returned for the log ID is used.
      dRLogRecord = GlobalVariables.objDBManager.GetExportLog(iLogID).Rows(0)
      .Append(dRLogRecord("SQLtext"))

      sBufFieldsForSQL.Append(dRLogRecord("RegIDs"))

      'Order By coming back as part of the SQL
      If .ToString.IndexOf("ORDER") >= 0 Then
        ' The offset of 9 skips "ORDER BY ". For "SELECT * FROM A WHERE a=1 ORDER BY b", ORDER is
        ' at 26 and the order text is "b".
        iOrderPos = .ToString.IndexOf("ORDER")
        d_strOrder = .ToString.Substring(iOrderPos + 9)
      End If

      'need to strip off Where caluase for current Select Statement to Insert Abstracts.....
      If .ToString.IndexOf("WHERE") >= 0 Then
        iWherePos = .ToString.IndexOf("WHERE")

        If .ToString.IndexOf("ORDER") >= 0 Then    'handles case of extract with order by clause
          ' The offset of 6 skips "WHERE ", and the length drops the order text plus the 9
          ' characters of "ORDER BY ". In the example, WHERE is at 16, so the start is 22 and the
          ' length is 36 - 22 - 10 = 4, giving "a=1 ".
          d_strWhere = .ToString.Substring(iWherePos + 6, .ToString.Length - (iWherePos + 6) - (d_strOrder.Length + 9))
        Else             'handle case of an extract without order by clause
          d_strWhere = .ToString.Substring(iWherePos + 6)
        End If

      Else       'if Select statement does not have a Where clause
        d_strWhere = ""
      End If
    End With

    'Select Statement Remainder
    If GlobalVariables.objApp.DBType = My.Resources.DBTypeAccess Then
      strSQL2 = "SELECT RepHosp, AccNumHosp, SeqNumHosp, NameX, PSite, MedRecNum, DateOffLoaded, "
      strSQL2 &= FormatDatesWithinSQLforReports("DxDate", "Mid", "") & ", "
      strSQL2 &= FormatDatesWithinSQLforReports("Date1stCont", "Mid", "") & ", "
      strSQL2 &= FormatDatesWithinSQLforReports("DtCaseComp", "Mid", "") & " "
    Else
      strSQL2 = "SELECT RepHosp, AccNumHosp, SeqNumHosp, NameX, PSite, MedRecNum, DateOffLoaded, "
      strSQL2 &= FormatDatesWithinSQLforReports("DxDate", "SubString", "") & ", "
      strSQL2 &= FormatDatesWithinSQLforReports("Date1stCont", "SubString", "") & ", "
      strSQL2 &= FormatDatesWithinSQLforReports("DtCaseComp", "SubString", "") & " "
    End If

    ' Abstracts_2 is added here only without extra fields, because with extra fields the next step
    ' adds it along with the other three tables.
    If d_strWhere.IndexOf("Abstracts_2") >= 0 And iExtractFields <= 0 Then
      strSQL2 &= "FROM Abstracts, Abstracts_2"
    Else
      strSQL2 &= "FROM Abstracts"
    End If

    'if extracting Additional Fields, then all 5 tables need to be brought back
    If iExtractFields > 0 Then
      strSQL2 = String.Format("{0}, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5", strSQL2)
    End If

    ' strSQL1 copies the SELECT and FROM before any criteria, becoming the display query that
    ' never gets the AbsRefID IN list.
    strSQL1 = strSQL2

    ' Four cases by which of the WHERE and ORDER BY texts are present; the report query always
    ' gets the RegIDs filter, and in the last case the display query gets no WHERE at all.
    If Not String.IsNullOrEmpty(d_strOrder.ToString) And Not String.IsNullOrEmpty(d_strWhere.ToString) Then
      strSQL2 &= " WHERE " & d_strWhere.ToString & " AND Abstracts.AbsRefID in (" & sBufFieldsForSQL.ToString & ") ORDER BY " & d_strOrder.ToString
      strSQL1 &= " WHERE " & d_strWhere.ToString & " ORDER BY " & d_strOrder.ToString
    ElseIf Not String.IsNullOrEmpty(d_strOrder.ToString) And String.IsNullOrEmpty(d_strWhere.ToString) Then
      strSQL2 &= " WHERE Abstracts.AbsRefID in (" & sBufFieldsForSQL.ToString & ") ORDER BY " & d_strOrder.ToString
      strSQL1 &= " ORDER BY " & d_strOrder.ToString
    ElseIf Not String.IsNullOrEmpty(d_strWhere.ToString) And String.IsNullOrEmpty(d_strOrder.ToString) Then
      strSQL2 &= " WHERE " & d_strWhere.ToString & " AND Abstracts.AbsRefID in (" & sBufFieldsForSQL.ToString & ") "
      strSQL1 &= " WHERE " & d_strWhere.ToString
    Else
      strSQL2 &= " WHERE Abstracts.AbsRefID in (" & sBufFieldsForSQL.ToString & ") "
    End If

    ' All properties are set before ConfigureReports is called, which comes last; auditing is
    ' switched off for this report.
    With GlobalVariables.g_ReportsGenerator
      .bDBAudit = False
      .LogID = iLogID
      .strReportName = String.Format("{0}\{1}", GlobalVariables.objAppConfig.ReportTempaltePath, My.Resources.ReportExportTransmitReport)
      .strFullReportName = My.Resources.ReportExportTransmitReport
      .strSQL = strSQL2
      .strDisplaySQL = strSQL1
      .ConfigureReports()
    End With
  End Sub

  Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
    Me.Close()
  End Sub

  Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
    Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "210")
  End Sub

  ''' <summary>
  ''' Disposes the form and returns focus to the ExportNAACCRFile form.
  ''' </summary>
  Private Sub ExportLog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    MyBase.Dispose()
    ExportNAACCRFile.Focus()
  End Sub

  Private Sub ExportLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim dteCurrDate As Date = Date.Today

    ' The date range defaults to 1 January of the current year through today.
    dtFrom.Value = CDate("01/01/" & CStr(Year(dteCurrDate)))
    dtTo.Value = dteCurrDate

    ' Row order matters: LoadData addresses these twelve rows by index, mapping Type codes 1 to 11
    ' onto rows 0 to 10 and any other code onto row 11.
    With tblExportType.Rows
      .Add(False, My.Resources.ExportTypeListItem1)
      .Add(False, My.Resources.ExportTypeListItem2)
      .Add(False, My.Resources.ExportTypeListItem3)
      .Add(False, My.Resources.ExportTypeListItem4)
      .Add(False, My.Resources.ExportTypeListItem5)
      .Add(False, My.Resources.ExportTypeListItem6)
      .Add(False, My.Resources.ExportTypeListItem7)
      .Add(False, My.Resources.ExportTypeListItem8)
      .Add(False, My.Resources.ExportTypeListItem9)
      .Add(False, My.Resources.ExportTypeListItem10)
      .Add(False, My.Resources.ExportTypeListItem11)
      .Add(False, My.Resources.ExportTypeListItem12)
    End With
  End Sub

  ''' <summary>
  ''' Shows the type flags, SQL pieces and abstract preview for the log entry under tbLog's current
  ''' row.
  ''' </summary>
  Private Sub LoadData()
    bSetup = True
    Dim dTExport As DataTable
    Dim dTLogRecords As DataTable
    Dim dRLogExport As DataRow

    Dim iLenStr As Integer
    Dim iLenWhere As Integer


    With tblExportType.Rows
      ' Clears all twelve type checkboxes before ticking the ones for this entry.
      For Z = 0 To 11
        .Item(Z).Cells(0).Value = False
      Next
    End With

    ' With no rows, iLogID keeps its previous value.
    With tbLog.CurrentRow
      If tbLog.RowCount > 0 Then
        iLogID = CInt(.Cells(9).Value)
      End If
    End With

    dTExport = GlobalVariables.objDBManager.GetExportLog(iLogID)

    ' Each returned row overwrites the fields below, so the last row's values are the ones used.
    For Each dRLogExport In dTExport.Rows
      ' Type holds a comma-separated list of codes, each trimmed before matching so "1, 3" works.
      Dim tmpExportString As Object = CStr(dRLogExport("Type")).Split(","c)

      For NextNumber = 0 To UBound(tmpExportString)
        ' Three or more codes (UBound above 1) also tick row 10. For example, "1,3,5" ticks rows
        ' 0, 2 and 4 as well as row 10.
        If UBound(tmpExportString) > 1 Then
          tblExportType.Rows.Item(10).Cells(0).Value = True
        End If

        Select Case tmpExportString(NextNumber).ToString.Trim
          Case "1"
            tblExportType.Rows.Item(0).Cells(0).Value = True
          Case "2"
            tblExportType.Rows.Item(1).Cells(0).Value = True
          Case "3"
            tblExportType.Rows.Item(2).Cells(0).Value = True
          Case "4"
            tblExportType.Rows.Item(3).Cells(0).Value = True
          Case "5"
            tblExportType.Rows.Item(4).Cells(0).Value = True
          Case "6"
            tblExportType.Rows.Item(5).Cells(0).Value = True
          Case "7"
            tblExportType.Rows.Item(6).Cells(0).Value = True
          Case "8"
            tblExportType.Rows.Item(7).Cells(0).Value = True
          Case "9"
            tblExportType.Rows.Item(8).Cells(0).Value = True
          Case "10"
            tblExportType.Rows.Item(9).Cells(0).Value = True
          Case "11"
            tblExportType.Rows.Item(10).Cells(0).Value = True
          Case Else
            tblExportType.Rows.Item(11).Cells(0).Value = True
        End Select
      Next

      iExtractFields = CInt(String.Format("{0}", dRLogExport("ExportFieldsID")))

      strSQL = CStr(dRLogExport("SQLtext"))
      lblExportDate.Text = CStr(dRLogExport("DateExported"))
      txtAbsIDs.Text = CStr(dRLogExport("RegIDs"))

      If strSQL.IndexOf("SELECT") >= 0 Then
        bFields = True
      Else
        bFields = False
      End If

      'Order By coming back as part of the SQL
      If strSQL.IndexOf("ORDER") >= 0 Then
        iLenStr = strSQL.IndexOf("ORDER")
        strOrder = strSQL.Substring(iLenStr + 9)
      Else
        strOrder = String.Empty
      End If

      'need to strip off Where caluase for current Select Statement to Insert Abstracts.....
      If strSQL.IndexOf("WHERE") >= 0 Then
        iLenWhere = strSQL.IndexOf("WHERE")

        If strSQL.IndexOf("ORDER") >= 0 Then    'handles case of extract with order by clause
          strWhere = strSQL.Substring(iLenWhere + 6, strSQL.Length - (iLenWhere + 6) - (strOrder.Length + 9))
        Else             'handle case of an extract without order by clause
          strWhere = strSQL.Substring(iLenWhere + 6)
        End If

      Else       'if Select statement does not have a Where clause
        strWhere = String.Empty
      End If

    Next

    ' Both branches pass the parsed WHERE text and the logged RegIDs. The first branch passes an
    ' empty order, which equals strOrder whenever that branch is taken.
    If String.IsNullOrEmpty(strOrder) And String.Compare(strWhere, "ORDER BY", True) <= -1 Then
      dTLogRecords = GlobalVariables.objDBManager.GetAbstractsForExportPreview(strWhere, txtAbsIDs.Text, "", bFields)
    Else
      dTLogRecords = GlobalVariables.objDBManager.GetAbstractsForExportPreview(strWhere, txtAbsIDs.Text, strOrder, bFields)
    End If

    With tbRecords
      .DataSource = dTLogRecords
      .Focus()
    End With

    bSetup = False
  End Sub

  ''' <summary>
  ''' Reloads the preview only when the selection changes through user action, not during rebinding.
  ''' </summary>
  Private Sub tbLog_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbLog.SelectionChanged
    If Not bSetup Then
      LoadData()
    End If

  End Sub

End Class
