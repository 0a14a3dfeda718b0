''' <summary>
''' Runs the case-finding review screen. A search by last name, first name, SSN, reporting hospital,
''' abstract ID range, birth date or medical record number fills tblResults with abstracts whose
''' CaseFound is 0 or 1, and tblResultsNew always lists the CaseFound = 2 abstracts. Each edit in
''' either grid is saved at once through objDBManager.SaveCaseFinding, and the completeness-rate
''' label is then recalculated. bQueryLoad stops saves while grids are rebound or a source picker is
''' open. bMissingSource keeps the picker reopening until a checked row has a case source, and the
''' buttons do nothing meanwhile. Opening an abstract hides the form and sets bRefresh, so the next
''' Activated reruns the search and prompts for missing sources; closing is refused while any
''' checked row lacks a source.
''' </summary>
Public Class OpenCaseFinding

#Region " Methods "

    ''' <summary>
    ''' Hides the form instead of closing it, so both grids and the form's state survive while the
    ''' main abstract screen is used; bRefresh makes Activated rerun the search when the form comes
    ''' back.
    ''' </summary>
    Private Sub btnNewAbs_Click(sender As System.Object, e As System.EventArgs) Handles btnNewAbs.Click
        If Not bMissingSource Then
            Me.Hide()
            With AbstractPlusMDI
                ' Re-enables every utilities and options item that DisableMDIMenu turned off,
                ' since the main screen needs them.
                For Each tis As ToolStripItem In .UtilitiesMenu.DropDownItems
                    tis.Enabled = True
                Next

                For Each tis As ToolStripItem In .OptionsMenu.DropDownItems
                    tis.Enabled = True
                Next
            End With

            bRefresh = True
            ' Display type 2 is also what btnEdit_Click sets, while Load sets 1; the counters are
            ' reset and g_bCaseFind raised before LoadAbstractPlusMain runs.
            g_lDisplayType = 2
            ResetFlags_Counters()
            g_bCaseFind = True
            LoadAbstractPlusMain()
            Me.tabResult.SelectedIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' Builds the search SQL from the filled-in criteria, binds the result to tblResults, updates
    ''' the count and rate labels, then reloads the non-match grid.
    ''' </summary>
    Private Sub btnQuery_Click(sender As System.Object, e As System.EventArgs) Handles btnQuery.Click
        If Not bMissingSource Then
            Dim iFound As Long

            ' Set first so CellValueChanged events raised while tblResults is rebound do not write
            ' rows back to the database.
            bQueryLoad = True

            Dim strWhere As String = String.Empty
            Dim lstParameters As New List(Of OleDbParameter)

            Try
                AbstractPlusMDI.Cursor = Cursors.WaitCursor
                lblResultCount.Text = My.Resources.StatusLabelSearching
                ' Lets the searching label and wait cursor paint before the blocking query runs.
                My.Application.DoEvents()
                ' SocSec is split 3-2-4, so "123456789" shows as "123-45-6789"; Switch maps the
                ' Sex codes, and any code not listed yields Null.
                Dim strSQL As String = "SELECT CaseFound, CaseSource, AuditorComment, ABSTRACTS.AbsRefID, NameX, " & _
                                        "(Mid(SocSec,1,3) + '-' + Mid(SocSec,4,2) + '-' + Mid(SocSec,6,4)) as SocSec, " & _
                                        "SeqNumHosp, Race1, " & _
                                        "Switch(Sex = '1','Male',Sex='2','Female',Sex='3','Other (hermaphrodite)',Sex='4','Transsexual',Sex='9','Not Stated/Unknown') AS Sex, " & _
                                        "PSite, TxPSite, Lateral, " & _
                                        "(HistTypeICDO3 + ' / ' + BehaviorICDO3) AS HistTypeICDO3, " & _
                                        "RepHosp, MedRecNum, " & _
                                        "Switch(VitalStatus = '1', 'Alive'" & _
                                        ",VitalStatus = '0','Dead',VitalStatus = '','') AS VitalStatus, "
                ' Mid takes characters 1-4, 5-6 and 7-8, so a stored "20010315" is shown as
                ' "2001/03/15"; the alias reuses the column name, and DxDate is handled the same
                ' way.
                Dim strTemp As String = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "BirthDate")
                strSQL &= strTemp & ", "
                strTemp = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "DxDate")
                strSQL &= strTemp & " "
                strSQL &= "FROM ABSTRACTS, ABSTRACTS_4 WHERE ABSTRACTS.AbsRefID = ABSTRACTS_4.AbsRefID AND (CaseFound IN(0, 1))"

                'Build where criteria
                With Me.txtLastName
                    ' Each criterion appends " AND ..." with a ? placeholder and adds one
                    ' parameter. OleDb binds ? by position, not by the "@" name, so clauses and
                    ' lstParameters.Add calls must stay paired and in the same order.
                    If .Text.Length > 0 Then
                        ' Everything from the first * on is dropped from both the search and the
                        ' textbox, and % is appended, so "Smi*th" searches LIKE "Smi%"; a name
                        ' typed without * is still a prefix match.
                        If .Text.IndexOf("*") >= 0 Then
                            .Text = .Text.Substring(0, .Text.IndexOf("*"))
                        End If
                        strWhere = String.Format("{0} AND LastName LIKE ?", strWhere)
                        lstParameters.Add(New OleDbParameter("@LastName", .Text.Trim & "%"))
                    End If
                End With

                With Me.txtFirstName
                    If .Text.Length > 0 Then
                        If .Text.IndexOf("*") >= 0 Then
                            .Text = .Text.Substring(0, .Text.IndexOf("*"))
                        End If
                        strWhere = String.Format("{0} AND FirstName LIKE ?", strWhere)
                        lstParameters.Add(New OleDbParameter("@FirstName", .Text.Trim & "%"))
                    End If
                End With

                With txtSSN
                    If .Text.Length > 0 Then
                        ' Text made only of spaces passes the Length check but trims to "", so it
                        ' also gets the IsDBNull alternative and binds an empty value.
                        strWhere = String.Format("{0} AND SOCSEC = ?{1}", strWhere, IIf(.Text.Trim.Length = 0, " OR IsDBNull(SOCSEC) ", ""))
                        lstParameters.Add(New OleDbParameter("@SocSec", .Text.Trim))
                    End If
                End With

                With txtRepHosp
                    If .Text.Length > 0 Then
                        strWhere = String.Format("{0} AND RepHosp = ?", strWhere)
                        ' Pads on the left with spaces to 10 characters without trimming, so "123"
                        ' is compared as seven spaces followed by "123"; longer entries are
                        ' unchanged.
                        lstParameters.Add(New OleDbParameter("@RepHosp", .Text.PadLeft(10)))
                    End If
                End With

                With txtAbsIDFrom
                    If .Text.Length > 0 Then
                        ' With both From and To given, a BETWEEN with two parameters is used, and
                        ' From alone gives an exact match. A To without a From is ignored, and a
                        ' From of only spaces gives "AbsRefID = 0" with no parameter.
                        If Me.txtAbsIDTo.Text.Trim.Length > 0 Then
                            strWhere = String.Format("{0} AND {1}", strWhere, IIf(.Text.Trim.Length > 0, "ABSTRACTS.AbsRefID between ? AND ?", "ABSTRACTS.AbsRefID = 0"))
                            If .Text.Trim.Length > 0 Then
                                lstParameters.Add(CreateAbsIDParameter("@AbsIDFrom", .Text.Trim))
                                lstParameters.Add(CreateAbsIDParameter("@AbsIDTo", Me.txtAbsIDTo.Text.Trim))
                            End If
                        Else
                            strWhere = String.Format("{0} AND {1}", strWhere, IIf(.Text.Trim.Length > 0, "ABSTRACTS.AbsRefID = ?", "ABSTRACTS.AbsRefID = 0"))
                            If .Text.Trim.Length > 0 Then
                                lstParameters.Add(CreateAbsIDParameter("@AbsIDFrom", .Text.Trim))
                            End If
                        End If
                    End If
                End With

                With Me.txtDOB
                    If .Text.Length > 0 Then
                        strWhere = String.Format("{0} AND BirthDate = ?", strWhere)
                        ' Bound exactly as typed; txtDOB_Leave only warns about a bad format, so
                        ' an invalid date still reaches the query.
                        lstParameters.Add(New OleDbParameter("@BirthDate", .Text))
                    End If
                End With

                With Me.txtMedRec
                    If .Text.Length > 0 Then
                        strWhere = String.Format("{0} AND IIf(ISNULL(MedRecNum), '', Trim$(MedRecNum) = ?)", strWhere)
                        lstParameters.Add(New OleDbParameter("@MedRecNum", .Text.Trim))
                    End If
                End With

                ' strWhere always begins with " AND", so it can follow the base WHERE directly;
                ' both branches sort by NameX.
                If strWhere.Length > 0 Then
                    strSQL = String.Format("{0}{1} ORDER BY NAMEX", strSQL, strWhere)
                Else
                    strSQL &= " ORDER BY NAMEX"
                End If

                Dim odaData As OleDbDataAdapter
                Dim dtsData As DataSet

                'Open Query
                odaData = New OleDbDataAdapter(strSQL, dbConnection.AbsPlus)
                ' Parameters are attached after the adapter is built; Fill opens and closes the
                ' AbsPlus connection itself if it is closed.
                odaData.SelectCommand.Parameters.AddRange(lstParameters.ToArray())

                'Create Dataset
                dtsData = New DataSet

                'Execute Query
                'Fill Dataset
                odaData.Fill(dtsData, "Abstracts")

                tblResults.DataSource = dtsData.Tables("Abstracts")

                ' The grid's row count drives the label text; focus moves to the grid only when
                ' more than one row came back.
                iFound = tblResults.RowCount

                ' Reads the rate from database totals, not from the grid.
                CalculateCompletenessRate()

                Select Case iFound
                    Case 0
                        lblResultCount.Text = My.Resources.NoAbstractsFound
                    Case 1
                        lblResultCount.Text = My.Resources.OneAbstractFound
                    Case Is > 1
                        lblResultCount.Text = iFound & My.Resources.AbstractsFound
                        tblResults.Focus()
                End Select

                ' Cleared before LoadNonMatchTable, which raises it again for its own load and
                ' clears it afterwards.
                bQueryLoad = False
                LoadNonMatchTable()
            Finally
                AbstractPlusMDI.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Numeric text is bound as a Long, so "00042" binds 42; non-numeric text, or text beyond
    ''' Long's range, is bound as the original string.
    ''' </summary>
    Private Shared Function CreateAbsIDParameter(strName As String, strValue As String) As OleDbParameter
        Dim lngValue As Long
        If Long.TryParse(strValue, lngValue) Then
            Return New OleDbParameter(strName, CObj(lngValue))
        End If
        Return New OleDbParameter(strName, CObj(strValue))
    End Function

    ''' <summary>
    ''' Fills tblResultsNew with every CaseFound = 2 abstract, with no filters or ORDER BY. It uses
    ''' the same display formatting as the search, but drops CaseFound and SeqNumHosp and adds
    ''' CountAsNotReported and ReconcileComment. Called by Load and after every search.
    ''' </summary>
    Private Sub LoadNonMatchTable()
        Dim iFound As Long

        bQueryLoad = True

        Try
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            lblResultNewCount.Text = My.Resources.StatusLabelSearching
            My.Application.DoEvents()
            Dim strSQL As String = "SELECT CaseSource, CountAsNotReported, AuditorComment, ReconcileComment, ABSTRACTS.AbsRefID, NameX, " &
                                    "(Mid(SocSec,1,3) + '-' + Mid(SocSec,4,2) + '-' + Mid(SocSec,6,4)) as SocSec,  " &
                                    "Race1, " &
                                    "Switch(Sex = '1','Male',Sex='2','Female',Sex='3','Other (hermaphrodite)',Sex='4','Transsexual',Sex='9','Not Stated/Unknown') AS Sex, " &
                                    "PSite, TxPSite, Lateral, " &
                                    "(HistTypeICDO3 + ' / ' + BehaviorICDO3) AS HistTypeICDO3, " &
                                    "RepHosp, MedRecNum,  " &
                                    "Switch(VitalStatus = '1', 'Alive'" &
                                    ",VitalStatus = '0','Dead',VitalStatus = '','') AS VitalStatus, "
            Dim strTemp As String = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "BirthDate")
            strSQL &= strTemp & ", "
            strTemp = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "DxDate")
            strSQL &= strTemp & " "
            strSQL &= String.Format("FROM ABSTRACTS, ABSTRACTS_4 WHERE ABSTRACTS.AbsRefID = ABSTRACTS_4.AbsRefID AND CaseFound = 2")

            Dim odaData As OleDbDataAdapter
            Dim dtsData As DataSet

            'Open Query
            odaData = New OleDbDataAdapter(strSQL, dbConnection.AbsPlus)

            'Create Dataset
            dtsData = New DataSet

            'Execute Query
            'Fill Dataset
            odaData.Fill(dtsData, "Abstracts")

            tblResultsNew.DataSource = dtsData.Tables("Abstracts")

            iFound = tblResultsNew.RowCount

            With lblResultNewCount
                Select Case iFound
                    Case 0
                        .Text = My.Resources.NoAbstractsFound
                    Case 1
                        .Text = My.Resources.OneAbstractFound
                    Case Is > 1
                        .Text = iFound & My.Resources.AbstractsFound
                End Select
            End With

            bQueryLoad = False
        Finally
            AbstractPlusMDI.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Restores the MDI menu and toolbar with no abstract open: edit, save, print, copy and EDITS
    ''' re-check are disabled, while open and new are enabled.
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        With AbstractPlusMDI
            .ToolStrip.Enabled = True
            .MenuStrip.Enabled = True

            'Edit Buttons/options - Disable
            .MnuCopyAbstract.Enabled = False
            .MnuSaveAbstracts.Enabled = False
            .MnuCloseAbstract.Enabled = False
            .MnuPrintCurrent.Enabled = False

            .TsbCopy.Enabled = False
            .TsbCloseAbstract.Enabled = False
            .TsbSave.Enabled = False
            .TsbPrintCurrent.Enabled = False
            .TsbReCheckEDITS.Enabled = False

            .TsbOpenFindAbstract.Enabled = True
            .MnuOpenAbstract.Enabled = True

            .TsbNewAbstract.Enabled = True
            .MnuNewAbstract.Enabled = True

        End With
        ' Cleared before Close; FormClosing may still cancel the close, leaving the form open with
        ' this flag already False.
        g_bCaseFind = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs each time the form gains focus, including when it is shown again after Hide, so the MDI
    ''' menu and toolbar are disabled again every time.
    ''' </summary>
    Private Sub OpenCaseFinding_Activated(sender As System.Object, e As System.EventArgs) Handles Me.Activated
        DisableMDIMenu()
        DisableMDIToolbar()
        Me.txtLastName.Focus()
        ' bRefresh is cleared before the search, so the rerun and source prompts happen once per
        ' return from the main screen rather than on every activation.
        If bRefresh Then
            bRefresh = False
            btnQuery_Click(sender, e)
            ' Runs after the search so the prompts cover the freshly loaded non-match rows.
            PopulateCaseSourceNonMatch()
        End If
    End Sub

    Private Sub OpenCaseFinding_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        AbstractPlusMDI.Focus()
    End Sub

    ''' <summary>
    ''' Refuses to close while any checked row lacks a case source, and marks each such row in
    ''' yellow.
    ''' </summary>
    Private Sub OpenCaseFinding_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim drwRow As DataGridViewRow

        Dim strCaseSource As String
        Dim blnNonMatch As Boolean
        Dim blnMatch As Boolean

        If Me.tblResultsNew.RowCount > 0 Then
            For Each drwRow In tblResultsNew.Rows
                With drwRow.Cells
                    ' A value of 1 means the row is checked; String.Format turns Nothing or DBNull
                    ' into "", and Trim makes a source of only spaces count as missing.
                    If CInt(.Item("fldNotReportable").Value) = 1 Then
                        strCaseSource = String.Format("{0}", .Item("fldCaseSourceNew").Value)

                        If String.IsNullOrEmpty(String.Format("{0}", strCaseSource.Trim)) Then
                            drwRow.DefaultCellStyle.BackColor = Color.Yellow
                            blnNonMatch = True
                        End If
                    End If
                End With
            Next
        End If

        If Me.tblResults.RowCount > 0 Then
            For Each drwRow In tblResults.Rows
                With drwRow.Cells
                    If CInt(.Item("fldFound").Value) = 1 Then
                        strCaseSource = String.Format("{0}", .Item("fldCaseSource").Value)

                        If String.IsNullOrEmpty(String.Format("{0}", strCaseSource.Trim)) Then
                            drwRow.DefaultCellStyle.BackColor = Color.Yellow
                            blnMatch = True
                        End If
                    End If
                End With
            Next
        End If

        ' Both grids are highlighted first, but only one message is shown, and the non-match
        ' message takes precedence.
        If blnNonMatch Then
            MessageBox.Show(My.Resources.CaseFindingNonMatchCases, My.Resources.CaseMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        ElseIf blnMatch Then
            MessageBox.Show(My.Resources.CaseFindingMatchCases, My.Resources.CaseMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If

        ' Runs whether or not the close was cancelled.
        RefreshMDI()
        EnableMDIToolbar()
        EnableMDIMenu()
    End Sub

    ''' <summary>
    ''' Clears both grids and sets KeyPreview so the form sees keys before its controls. The search
    ''' grid stays empty until a query runs, while the non-match grid is filled at once.
    ''' </summary>
    Private Sub OpenFind_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        DisableMDIMenu()
        DisableMDIToolbar()
        With Me.tblResults
            Me.KeyPreview = True
            g_lDisplayType = 1
            .SelectAll()
            .Rows.Clear()
        End With

        With Me.tblResultsNew
            .SelectAll()
            .Rows.Clear()
        End With

        LoadNonMatchTable()
    End Sub

    ''' <summary>
    ''' Raises the flag that the following KeyPress reads. Top-row and numpad digits, Backspace and
    ''' Delete are allowed, and any other key, such as a letter, sets the flag.
    ''' </summary>
    Private Sub txtAbsIDFrom_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs)
        nonNumberEntered = False

        If e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then
            If e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9 Then
                If e.KeyCode <> Keys.Back And e.KeyCode <> Keys.Delete Then
                    nonNumberEntered = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same digit filter as txtAbsIDFrom_KeyDown, for the upper bound of the ID range.
    ''' </summary>
    Private Sub txtAbsIDTo_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs)
        nonNumberEntered = False

        If e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then
            If e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9 Then
                If e.KeyCode <> Keys.Back And e.KeyCode <> Keys.Delete Then
                    nonNumberEntered = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the current row as soon as a cell changes. It runs when no load is in progress, or
    ''' while a missing source is being forced, when the picker's result must be stored.
    ''' </summary>
    Private Sub tblResults_CellValueChanged(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tblResults.CellValueChanged
        If Not bQueryLoad Or bMissingSource Then

            Dim iFound As Integer
            Dim strAbsID As String
            Dim strCaseSource As String
            Dim strAuditComment As String

            With tblResults
                If .RowCount > 0 Then
                    ' Reads CurrentRow rather than e.RowIndex, so it relies on the changed cell
                    ' being in the current row; an empty ID skips the save.
                    strAbsID = .CurrentRow.Cells.Item("fldAbstractID").Value
                    If strAbsID.Length > 0 Then
                        iFound = .CurrentRow.Cells.Item("fldFound").Value

                        ' Unchecking found clears the case source. Writing the cell raises this
                        ' event again, which saves the same values a second time. A source
                        ' written while the box is being checked (not yet committed) is kept.
                        If iFound = 0 AndAlso .Columns(e.ColumnIndex).Name = "fldFound" Then
                            strCaseSource = String.Empty
                            .CurrentRow.Cells.Item("fldCaseSource").Value = String.Empty
                        Else
                            strCaseSource = String.Format("{0}", .CurrentRow.Cells.Item("fldCaseSource").Value)
                        End If

                        strAuditComment = String.Format("{0}", .CurrentRow.Cells.Item("fldAuditComment").Value)
                        ' Search-grid rows are saved with an empty reconcile comment and a
                        ' not-reportable value of 0.
                        objDBManager.SaveCaseFinding(CLng(strAbsID), iFound, strCaseSource, strAuditComment, String.Empty, 0)
                    End If
                End If
            End With

            CalculateCompletenessRate()
        End If
    End Sub

    ''' <summary>
    ''' Non-match rows are always saved with found = 2, together with the row's not-reportable flag,
    ''' source, audit comment and reconcile comment.
    ''' </summary>
    Private Sub tblResultsNew_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles tblResultsNew.CellValueChanged
        If Not bQueryLoad Or bMissingSource Then
            Dim iFound As Integer
            Dim iNotReportable As Integer
            Dim strAbsID As String
            Dim strCaseSource As String
            Dim strAuditComment As String
            Dim strReconcileComment As String

            With tblResultsNew
                If .RowCount > 0 Then
                    strAbsID = .CurrentRow.Cells.Item("fldAbstractIDNew").Value
                    If strAbsID.Length > 0 Then
                        iNotReportable = .CurrentRow.Cells.Item("fldNotReportable").Value

                        'This is a new abstract
                        'found = 2 ***
                        iFound = 2

                        strCaseSource = String.Format("{0}", .CurrentRow.Cells.Item("fldCaseSourceNew").Value)
                        strAuditComment = String.Format("{0}", .CurrentRow.Cells.Item("fldAuditCommentNew").Value)
                        strReconcileComment = String.Format("{0}", .CurrentRow.Cells.Item("fldReconcileCommentNew").Value)

                        objDBManager.SaveCaseFinding(CLng(strAbsID), iFound, strCaseSource, strAuditComment, strReconcileComment, iNotReportable)
                    End If
                End If
            End With

            CalculateCompletenessRate()
        End If
    End Sub

    ''' <summary>
    ''' Double-click, and Enter in the KeyDown handler below, open the current non-match abstract
    ''' through btnEdit_Click.
    ''' </summary>
    Private Sub tblResultsNew_DoubleClick(sender As Object, e As System.EventArgs) Handles tblResultsNew.DoubleClick
        If Not bMissingSource Then
            btnEdit_Click(sender, e)
        End If
    End Sub

    Private Sub tblResultsNew_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles tblResultsNew.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            If Not bMissingSource Then
                btnEdit_Click(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The search only fills tblResults, so on the new-abstracts tab the search controls are
    ''' disabled and Edit is enabled, and the reverse on the other tab; tab changes during a load
    ''' are ignored.
    ''' </summary>
    Private Sub tabResult_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles tabResult.SelectedIndexChanged
        If Not bQueryLoad Then
            If Me.tabResult.SelectedTab.Name = "tabNew" Then
                'new
                Me.btnEdit.Enabled = True
                Me.btnQuery.Enabled = False
                Me.grpItem.Enabled = False
            Else
                Me.btnEdit.Enabled = False
                Me.btnQuery.Enabled = True
                Me.grpItem.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides the form and opens the current non-match abstract in the main screen, unlike
    ''' btnNewAbs_Click without resetting counters or changing tab.
    ''' </summary>
    Private Sub btnEdit_Click(sender As System.Object, e As System.EventArgs) Handles btnEdit.Click
        If Not bMissingSource Then
            If tblResultsNew.RowCount > 0 Then
                With tblResultsNew.CurrentRow
                    ' The ID text goes through CLng and then CInt, so a value beyond Integer range
                    ' throws OverflowException.
                    g_iSelectedAbstract = CInt(CLng(String.Format("{0}", .Cells.Item("fldAbstractIDNew").Value)))
                End With

                Me.Hide()
                With AbstractPlusMDI
                    For Each tis As ToolStripItem In .UtilitiesMenu.DropDownItems
                        tis.Enabled = True
                    Next

                    For Each tis As ToolStripItem In .OptionsMenu.DropDownItems
                        tis.Enabled = True
                    Next
                End With

                g_bCaseFind = True
                bRefresh = True
                g_lDisplayType = 2

                LoadAbstractPlusMain()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs after KeyDown for the same key; setting Handled drops the character once the message is
    ''' closed.
    ''' </summary>
    Private Sub txtAbsIDFrom_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs)
        If nonNumberEntered = True Then
            MessageBox.Show(My.Resources.NumbersOnly, My.Resources.InvalidCharacterTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Handled = True
        End If
    End Sub

    Private Sub txtAbsIDTo_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs)
        If nonNumberEntered = True Then
            MessageBox.Show(My.Resources.NumbersOnly, My.Resources.InvalidCharacterTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Each totals row overwrites the label, so the last row wins and an empty table leaves the
    ''' previous text. "P" multiplies by 100, so 0.25 shows as about 25.00%, and a value of 0 or
    ''' less shows as 0 in the same format.
    ''' </summary>
    Private Sub CalculateCompletenessRate()
        Dim dtbTotals As DataTable = objDBManager.GetCaseFindingRate()
        Dim drwTotals As DataRow

        With Me.lblCaseCompletenessRate
            For Each drwTotals In dtbTotals.Rows
                If drwTotals.Item("Percentage") > 0 Then
                    .Text = Format(drwTotals.Item("Percentage"), "P")
                Else
                    .Text = Format(0, "P")
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Opens the source picker when the select column is clicked, or for any cell while a source is
    ''' being forced. The label passed is "ID-Name", such as "42-SMITH", and writing the returned
    ''' string into the cell raises CellValueChanged, which saves it.
    ''' </summary>
    Private Sub tblResultsNew_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tblResultsNew.CellContentClick
        With tblResultsNew
            If .Columns(e.ColumnIndex).Name = "fldSelectCaseNew" Or bMissingSource Then
                .CurrentRow.Cells.Item("fldCaseSourceNew").Value = DisplaySources(String.Format("{0}-{1}", .CurrentRow.Cells.Item("fldAbstractIDNew").Value, .CurrentRow.Cells.Item("fldNameNew").Value), String.Format("{0}", .CurrentRow.Cells.Item("fldCaseSourceNew").Value))
            End If
        End With
    End Sub

    Private Sub tblResults_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles tblResults.CellContentClick
        With tblResults
            ' The found cell still holds its committed value during the click, so 0 here means the
            ' box is being checked and a source is asked for; on an already-found row, the select
            ' column reopens the picker to change the source.
            If (.Columns(e.ColumnIndex).Name = "fldFound" And CInt(.CurrentRow.Cells.Item("fldFound").Value) = 0) Or bMissingSource _
                Or (.Columns(e.ColumnIndex).Name = "fldSelectCase" And CInt(.CurrentRow.Cells.Item("fldFound").Value) = 1) Then
                .CurrentRow.Cells.Item("fldCaseSource").Value = DisplaySources(String.Format("{0}-{1}", .CurrentRow.Cells.Item("fldAbstractID").Value, .CurrentRow.Cells.Item("fldName").Value), String.Format("{0}", .CurrentRow.Cells.Item("fldCaseSource").Value))
            End If
        End With
    End Sub

    ''' <summary>
    ''' On leaving a found row without a source, it warns and reopens the picker until a non-empty
    ''' source comes back. While bMissingSource is True, CellContentClick opens the picker
    ''' regardless of column and CellValueChanged saves the result.
    ''' </summary>
    Private Sub tblResults_RowValidated(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tblResults.RowValidated
        If Not bQueryLoad Then
            With tblResults
                Do
                    bMissingSource = False
                    If (CInt(.CurrentRow.Cells.Item("fldFound").Value) = 1 And String.IsNullOrEmpty(String.Format("{0}", .CurrentRow.Cells.Item("fldCaseSource").Value))) Then
                        MessageBox.Show(My.Resources.CaseFindingMatchCases, My.Resources.CaseMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        bMissingSource = True
                        tblResults_CellContentClick(sender, e)

                    Else
                        ' Rows that need no source leave the loop after one pass.
                        Exit Do
                    End If
                Loop While String.IsNullOrEmpty(String.Format("{0}", .CurrentRow.Cells.Item("fldCaseSource").Value))

                bMissingSource = False
            End With
        End If
    End Sub

    ''' <summary>
    ''' Same forcing loop for non-match rows marked not reportable.
    ''' </summary>
    Private Sub tblResultsNew_RowValidated(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tblResultsNew.RowValidated
        If Not bQueryLoad Then
            With tblResultsNew
                Do
                    bMissingSource = False
                    If (CInt(.CurrentRow.Cells.Item("fldNotReportable").Value) = 1 And String.IsNullOrEmpty(String.Format("{0}", .CurrentRow.Cells.Item("fldCaseSourceNew").Value))) Then
                        MessageBox.Show(My.Resources.CaseFindingNonMatchCases, My.Resources.CaseMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        bMissingSource = True
                        tblResultsNew_CellContentClick(sender, e)

                    Else
                        Exit Do
                    End If
                Loop While String.IsNullOrEmpty(.CurrentRow.Cells.Item("fldCaseSourceNew").Value)

                bMissingSource = False
            End With
        End If
    End Sub

    ''' <summary>
    ''' Shows the shared SelectCaseSources dialog modally, with strCasesource used both as its input
    ''' and as its output. bQueryLoad is raised while the dialog is open, so grid changes in that
    ''' time are not saved, and is cleared before the result is read.
    ''' </summary>
    Private Function DisplaySources(sTumor As String, sSources As String) As String
        bQueryLoad = True
        With SelectCaseSources
            .strTumor = sTumor
            .strCasesource = sSources
            .ShowDialog()
            bQueryLoad = False
            DisplaySources = .strCasesource
            .Close()
        End With
    End Function

    ''' <summary>
    ''' For each non-match row marked not reportable with no source, it opens the picker until a
    ''' source is chosen, then saves the row and refreshes the rate.
    ''' </summary>
    Private Sub PopulateCaseSourceNonMatch()
        Dim iFound As Integer
        Dim iNotReportable As Integer

        Dim strAbsID As String
        Dim strCaseSource As String
        Dim strAuditComment As String
        Dim strReconcileComment As String
        Dim drwRow As DataGridViewRow

        If Me.tblResultsNew.RowCount > 0 Then
            With tblResultsNew
                For Each drwRow In .Rows
                    With drwRow.Cells
                        'This is used to ensure that if any abstracts exist that are to be included, then items are filled and validation takes place.
                        Do
                            iNotReportable = .Item("fldNotReportable").Value
                            ' Rows that are not marked, or that already have a source, are skipped
                            ' by Continue For and are not saved here.
                            If iNotReportable = 1 AndAlso String.IsNullOrEmpty(String.Format("{0}", .Item("fldCaseSourceNew").Value)) Then
                                bMissingSource = True
                                .Item("fldCaseSourceNew").Value = DisplaySources(String.Format("{0}-{1}", .Item("fldAbstractIDNew").Value, .Item("fldNameNew").Value), String.Format("{0}", .Item("fldCaseSourceNew").Value))
                            Else
                                Continue For
                            End If

                            ' A blank result shows the message and loops back to the picker; the
                            ' loop ends only once a source is present.
                            If String.IsNullOrEmpty(.Item("fldCaseSourceNew").Value) Then
                                MessageBox.Show(My.Resources.CaseFindingNonMatchCases, My.Resources.CaseMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                Exit Do
                            End If
                        Loop

                        ' Saves from drwRow's own cells with found = 2, the same values
                        ' tblResultsNew_CellValueChanged writes.
                        strAbsID = .Item("fldAbstractIDNew").Value
                        If strAbsID.Length > 0 Then
                            iNotReportable = .Item("fldNotReportable").Value

                            'This is a new abstract
                            'found = 2 ***
                            iFound = 2

                            strCaseSource = String.Format("{0}", .Item("fldCaseSourceNew").Value)
                            strAuditComment = String.Format("{0}", .Item("fldAuditCommentNew").Value)
                            strReconcileComment = String.Format("{0}", .Item("fldReconcileCommentNew").Value)

                            objDBManager.SaveCaseFinding(CLng(strAbsID), iFound, strCaseSource, strAuditComment, strReconcileComment, iNotReportable)
                        End If

                        CalculateCompletenessRate()

                        bMissingSource = False
                    End With
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Only warns; focus still leaves and the text is kept as typed.
    ''' </summary>
    Private Sub txtDOB_Leave(sender As Object, e As System.EventArgs) Handles txtDOB.Leave
        If Not CheckDateFormat(Me.txtDOB.Text) Then
            MessageBox.Show(My.Resources.InvalidDate, My.Resources.InvalidDateTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub btnHelpML_Click(sender As Object, e As System.EventArgs)
        ' Each help button opens the help file of the global context help provider at a fixed
        ' topic ID.
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "110")
    End Sub

    Private Sub btnHelpNL_Click(sender As System.Object, e As EventArgs) Handles btnHelpNL.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "189")
    End Sub

    Private Sub btnHelpML_Click_1(sender As System.Object, e As EventArgs) Handles btnHelpML.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "188")
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "192")
    End Sub

#End Region

#Region " Variables "
    ''' <summary>
    ''' True while a grid is being filled or the source picker is open; CellValueChanged saves and
    ''' tab switching are ignored meanwhile.
    ''' </summary>
    Private bQueryLoad As Boolean
    ''' <summary>
    ''' Set by the ID boxes' KeyDown and read by the KeyPress that follows for the same key.
    ''' </summary>
    Private nonNumberEntered As Boolean
    ''' <summary>
    ''' Set when the form is hidden to open the main screen, and cleared by the next Activated,
    ''' which reruns the search.
    ''' </summary>
    Private bRefresh As Boolean

    ''' <summary>
    ''' True while a missing case source is being forced. It makes CellContentClick open the picker
    ''' for any column and lets CellValueChanged save while bQueryLoad is set, and the button
    ''' handlers do nothing while it is True.
    ''' </summary>
    Private bMissingSource As Boolean

#End Region
End Class
