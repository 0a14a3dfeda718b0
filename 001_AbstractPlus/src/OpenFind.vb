' Searches the ABSTRACTS table with a parameterized SELECT built from the filled-in filter boxes,
' shows the matches in a grid, and opens the chosen abstract. btnQuery_Click builds the column
' list with Access functions (Mid, Switch) when the database is Access or audit mode is on, and
' with SubString and CASE otherwise. It then appends one WHERE condition per non-empty box, adding
' each parameter in the same order as its ? placeholder. btnSelect_Click is also reached from a
' grid double-click or Enter; it locks the row's abstract, hides the dialog and loads the main
' screen. bRefresh then makes the next Activated rerun the query in audit mode, and the global
' g_bAudit, which also picks columns, criteria and help topics, is cleared when the dialog closes.
Imports System.Data.OleDb
Imports AbstractPlus.My.Resources
Imports AbstractPlus.Entities
Imports AbstractPlus.BLL

Public Class OpenFind

    ''' <summary>
    ''' Set by the AbsID KeyDown handlers and read by the matching KeyPress handlers. KeyDown fires
    ''' first for the same keystroke, so the flag always describes the key being typed.
    ''' </summary>
    Dim nonNumberEntered As Boolean
    ''' <summary>
    ''' Set when an abstract is opened and cleared on the next Activated or on Close, so at most one
    ''' automatic re-query follows each selection.
    ''' </summary>
    Dim bRefresh As Boolean
    ''' <summary>
    ''' Used by btnSelect_Click to lock the selected abstract before it is opened.
    ''' </summary>
    Private absLock As New AbstractLock

    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelect.Click
        Dim rsCheck As New DataTable
        Try
            If tblResults.RowCount > 0 Then
                ' The id comes from the current grid row's fldAbstractID cell; a DBNull or
                ' non-numeric cell makes the conversion throw, and the Catch below reports it.
                g_iSelectedAbstract = CLng(CStr(tblResults.CurrentRow.Cells("fldAbstractID").Value))
                ' When LockAbstract returns True the method stops here, so the dialog stays
                ' visible and no menus are enabled.
                If absLock.LockAbstract() Then Exit Sub
                Me.Hide()  'Hide the Open Abstract dialog
                ' Marks that Activated should rerun the search when this hidden dialog is shown
                ' again, which keeps the audit result list current after the abstract is edited.
                bRefresh = True
                Dim m = AbstractPlusMDI
                ' Every item in the Utilities and Options drop-downs is enabled once an abstract
                ' is open.
                With m.UtilitiesMenu
                    For Each mnuitem As ToolStripItem In .DropDownItems
                        mnuitem.Enabled = True
                    Next
                End With
                With m.OptionsMenu
                    For Each mnuitem As ToolStripItem In .DropDownItems
                        mnuitem.Enabled = True
                    Next
                End With
                ' Runs only after the lock succeeds and the dialog is hidden, so the main abstract
                ' screen opens on g_iSelectedAbstract.
                Abstract.LoadAbstractPlusMain()
            End If

        Catch ex As Exception
            ' Failures are written to the log and also shown to the user, and the dialog stays
            ' open.
            Logger.Log.Write("AbstractPlus\OpenFind.btnSelect_Click", ex.Message, True)
            MessageBox.Show("AbstractPlus\OpenFind.btnSelect_Click" & vbCrLf & ex.Message, "Open Messages", MessageBoxButtons.OK)
        End Try

    End Sub

    Private Sub btnQuery_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuery.Click

        Dim dbconn As New OleDbConnection
        Dim rowCount As Long
        Dim iPos As Integer
        Dim sAnd As Boolean
        Dim sSELECT As String
        Dim sCriteria As String
        Dim sOrderBy As String
        Dim strSQL As String
        Dim queryParams As New List(Of OleDbParameter)
        Try
            ' The wait cursor is restored in the Finally block, so an error while querying cannot
            ' leave it set.
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            lblResultCount.Text = StatusLabelSearching
            ' Lets the form repaint the "searching" label before the query blocks the UI thread.
            My.Application.DoEvents()
            'The following long SELECT command is to provide the best performance when concatenating Dates
            'Instead of using VBA to swap the format of the date as yyyymmdd on SQL and then swap back to
            'mm/dd/yyyy, only the yyyymmdd format is used; therefore you save the extra conversions that
            'you would perform in VBA (yyyymmdd -> mm/dd/yyyy). This is used for both Audit and non-Audit use. 
            If objApp.DBType = DBTypeAccess Or g_bAudit Then


                ' The audit branch selects the real AuditAbsRefID column. The non-audit Access
                ' branch below aliases AbsRefID under the same name, so both Access queries return
                ' the same column set.
                If g_bAudit Then
                    sSELECT = "SELECT NameX, ABSTRACTS.AbsRefID, ABSTRACTS.AuditAbsRefID, " _
                            & " (Mid(SocSec,1,3) + '-' + Mid(SocSec,4,2) + '-' + Mid(SocSec,6,4)) as SocSec, " _
                            & "Switch(Sex = '1','Male',Sex='2','Female',Sex='3','Other (hermaphrodite)',Sex='4','Transsexual',Sex='9','Not Stated/Unknown')" _
                            & " AS Sex, " _
                            & "AccNumHosp, SeqNumHosp, PSite, RepHosp, Lateral, (HistTypeICDO3 + ' / ' + BehaviorICDO3) AS HistTypeICDO3, MedRecNum, " _
                            & "Switch(VitalStatus = '1', 'Alive',VitalStatus = '0','Dead',VitalStatus = '','') AS VitalStatus, " _
                            & "Switch(Completed = '0', 'Incomplete',Completed = '1','Complete',Completed = '2','Incomplete/Held',Completed = '3','Complete/Held') AS Completed, "

                    ' Expands to (Mid(BirthDate,1,4) + '/' + Mid(BirthDate,5,2) + '/' +
                    ' Mid(BirthDate,7,2)) as BirthDate, so a stored 19650314 is shown as
                    ' 1965/03/14. The same template is reused for the other three dates.
                    strSQL = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "BirthDate")

                    sSELECT &= strSQL & ", "

                    strSQL = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "Date1stCont")

                    sSELECT &= strSQL & ", "

                    strSQL = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "DxDate")

                    sSELECT &= strSQL & ", "

                    strSQL = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "DateLastContact")

                    sSELECT &= strSQL & " "

                    sSELECT &= "FROM ABSTRACTS"
                Else
                    sSELECT = "SELECT NameX, ABSTRACTS.AbsRefID, ABSTRACTS.AbsRefID as AuditAbsRefID, " _
                              & "(Mid(SocSec,1,3) + '-' + Mid(SocSec,4,2) + '-' + Mid(SocSec,6,4)) as SocSec, " _
                              & "Switch(Sex = '1','Male',Sex='2','Female',Sex='3','Other (hermaphrodite)',Sex='4','Transsexual',Sex='9','Not Stated/Unknown')" _
                              & " AS Sex, " _
                              & "AccNumHosp, SeqNumHosp, PSite, RepHosp, Lateral, (HistTypeICDO3 + ' / ' + BehaviorICDO3) AS HistTypeICDO3, MedRecNum, " _
                              & "Switch(VitalStatus = '1', 'Alive',VitalStatus = '0','Dead',VitalStatus = '','') AS VitalStatus, " _
                              & "Switch(Completed = '0', 'Incomplete',Completed = '1','Complete',Completed = '2','Incomplete/Held',Completed = '3','Complete/Held') AS Completed, "


                    strSQL = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "BirthDate")

                    sSELECT &= strSQL & ", "

                    strSQL = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "Date1stCont")

                    sSELECT &= strSQL & ", "

                    strSQL = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "DxDate")

                    sSELECT &= strSQL & ", "

                    strSQL = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "DateLastContact")

                    sSELECT &= strSQL & " "

                    sSELECT &= "FROM ABSTRACTS"
                End If
            Else
                ' Same columns without AuditAbsRefID, written with SubString and CASE instead of
                ' Mid and Switch. SocSec 123456789 becomes 123-45-6789, and a Sex code outside 1,
                ' 2, 3, 4 and 9 yields NULL.
                sSELECT = "SELECT NameX, ABSTRACTS.AbsRefID, (SubString(SocSec,1,3) + '-' + SubString(SocSec,4,2) + '-' + SubString(SocSec,6,4)) as SocSec, " _
                          & "CASE Sex WHEN '1' THEN 'Male' WHEN '2' THEN 'Female' WHEN '3' THEN 'Other (Hermaphrodite)' WHEN '4' THEN 'Transsexual' " _
                          & "WHEN '9' THEN 'Not Stated/Unknown' END AS Sex, AccNumHosp, SeqNumHosp,  PSite, RepHosp, Lateral, (HistTypeICDO3 + ' / ' + BehaviorICDO3) AS HistTypeICDO3, MedRecNum,  " _
                          & "CASE VitalStatus WHEN '1' THEN 'Alive' WHEN '0' THEN 'Dead' WHEN '' THEN '' END AS VitalStatus, " _
                          & "CASE Completed WHEN '0' THEN 'Incomplete' WHEN '1' THEN 'Complete' WHEN '2' THEN'Incomplete/Held' WHEN '3' THEN'Complete/Held' END AS Completed, "

                strSQL = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "SubString", "BirthDate")

                sSELECT &= strSQL & ", "

                strSQL = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "SubString", "Date1stCont")

                sSELECT &= strSQL & ", "

                strSQL = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "SubString", "DxDate")

                sSELECT &= strSQL & ", "

                strSQL = String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "SubString", "DateLastContact")

                sSELECT &= strSQL & " "

                sSELECT &= "FROM ABSTRACTS"
            End If
            ' ORDER BY is appended last, after any WHERE text.
            sOrderBy = " ORDER BY NAMEX"

            If g_bAudit Then
                ' Audit searches always exclude CaseFound 2, so sAnd starts True and the first
                ' user filter is joined with AND.
                sCriteria = " WHERE CaseFound <> 2"
                sAnd = True
            Else
                ' Without audit the clause starts as a bare WHERE that is dropped later if no
                ' filter is added.
                sCriteria = " WHERE "
            End If

            If txtLastName.Text.Length > 0 Then
                ' The text box itself is rewritten, so after the search the user sees the cut
                ' value, for example Sm*th becomes Sm.
                iPos = txtLastName.Text.IndexOf("*")
                If iPos >= 0 Then
                    ' The text is cut at the first *, so the filter becomes the typed prefix
                    ' followed by '%'.
                    txtLastName.Text = txtLastName.Text.Substring(0, iPos)
                End If
                ' Every filter uses the same pattern: prepend AND only if an earlier condition
                ' exists, then set sAnd. Last name Smi plus first name Jo gives " WHERE  LastName
                ' LIKE ? AND FirstName LIKE ?" with parameters Smi% and Jo%.
                If sAnd Then sCriteria = sCriteria + " AND"
                sAnd = True
                sCriteria = String.Format("{0} LastName LIKE ?", sCriteria)
                ' OleDb binds ? placeholders by position, not by name, so parameters must be added
                ' in the same order as their conditions are appended.
                queryParams.Add(New OleDbParameter("@LastName", txtLastName.Text.Trim & "%"))
            End If
            If txtFirstName.Text.Length > 0 Then
                iPos = txtFirstName.Text.IndexOf("*")
                If iPos >= 0 Then
                    txtFirstName.Text = txtFirstName.Text.Substring(0, iPos)
                End If
                If sAnd Then sCriteria = sCriteria + " AND"
                sAnd = True
                sCriteria = String.Format("{0} FirstName LIKE ?", sCriteria)
                queryParams.Add(New OleDbParameter("@FirstName", txtFirstName.Text.Trim & "%"))
            End If
            If txtSSN.Text.Length > 0 Then
                If sAnd Then sCriteria = sCriteria + " AND"
                sAnd = True
                If objApp.DBType = DBTypeAccess Then
                    ' On Access, if the box holds only spaces, the trimmed value is empty and " OR
                    ' IsDBNull(SOCSEC)" is appended after the equality test.
                    sCriteria = String.Format("{0} SOCSEC = ?{1}", sCriteria,
                                               IIf(txtSSN.Text.Trim().Length = 0,
                                                   " OR IsDBNull(SOCSEC) ", ""))
                Else
                    sCriteria = String.Format("{0} SOCSEC = ?", sCriteria)
                End If
                queryParams.Add(New OleDbParameter("@SocSec", txtSSN.Text.Trim))
            End If
            If txtRepHosp.Text.Length > 0 Then
                If sAnd Then sCriteria = sCriteria + " AND"
                sAnd = True
                sCriteria = String.Format("{0} RepHosp = ?", sCriteria)
                ' The hospital number is left-padded with zeros to ten characters, so 1234 is
                ' matched as 0000001234.
                queryParams.Add(New OleDbParameter("@RepHosp", txtRepHosp.Text.PadLeft(10, "0"c)))
            End If
            If txtAbsIDFrom.Text.Length > 0 Then
                If sAnd Then sCriteria = sCriteria + " AND"
                sAnd = True
                ' With both bounds filled the search is an inclusive BETWEEN range, and with only
                ' From filled it is an exact match. A From box of only spaces produces AbsRefID =
                ' 0. CInt throws on text that is not a number, and the outer Catch reports it.
                If txtAbsIDTo.Text.Trim().Length > 0 Then
                    If txtAbsIDFrom.Text.Trim().Length > 0 Then
                        sCriteria &= " ABSTRACTS.AbsRefID between ? AND ?"
                        queryParams.Add(New OleDbParameter("@AbsIDFrom", CInt(txtAbsIDFrom.Text.Trim())))
                        queryParams.Add(New OleDbParameter("@AbsIDTo", CInt(txtAbsIDTo.Text.Trim())))
                    Else
                        sCriteria &= " ABSTRACTS.AbsRefID = 0"
                    End If
                Else
                    If txtAbsIDFrom.Text.Trim().Length > 0 Then
                        sCriteria &= " ABSTRACTS.AbsRefID = ?"
                        queryParams.Add(New OleDbParameter("@AbsIDFrom", CInt(txtAbsIDFrom.Text.Trim())))
                    Else
                        sCriteria &= " ABSTRACTS.AbsRefID = 0"
                    End If
                End If
            End If
            If txtDOB.Text.Length > 0 Then
                If sAnd Then sCriteria = sCriteria + " AND"
                sAnd = True
                sCriteria = String.Format("{0} BirthDate = ?", sCriteria)
                ' The birth date is passed exactly as typed; the Leave check only warns and does
                ' not change or clear the text.
                queryParams.Add(New OleDbParameter("@BirthDate", txtDOB.Text))
            End If
            If txtMedRec.Text.Length > 0 Then
                If sAnd Then sCriteria = sCriteria + " AND"
                sAnd = True
                sCriteria = String.Format("{0} MedRecNum = ? ", sCriteria)
                ' Matched as typed, as the entry screen and the import store it (e.g. MR10002).
                queryParams.Add(New OleDbParameter("@MedRecNum", txtMedRec.Text.Trim()))
            End If
            ' Incomplete matches codes 0 and 2, Complete matches 1 and 3, and the All option adds
            ' no condition.
            If rbIncomplete.Checked = True Then
                If sAnd Then sCriteria = sCriteria + " AND"
                sAnd = True
                sCriteria = sCriteria + " COMPLETED IN('0', '2')"
            End If
            If rbComplete.Checked = True Then
                If sAnd Then sCriteria = sCriteria + " AND"
                sAnd = True
                sCriteria = sCriteria + " COMPLETED IN ('1', '3')"
            End If
            ' A criteria string still equal to " WHERE " means no filter was added, so it is left
            ' out. In audit mode it always holds the CaseFound condition and is kept.
            If sCriteria.Length > 0 And sCriteria <> " WHERE " Then
                strSQL = sSELECT & sCriteria & sOrderBy
            Else
                strSQL = sSELECT & sOrderBy
            End If

            If g_bAudit Then
                dbconn = dbConnection.Audit
                dbconn = dbConnection.Audit
            Else
                dbconn = dbConnection.Custom
            End If

            ' The adapter runs on dbConnection.AbsPlus, and the collected parameters are attached
            ' in placeholder order before Fill.
            Dim cmd As New OleDbDataAdapter(strSQL, dbConnection.AbsPlus)
            cmd.SelectCommand.Parameters.AddRange(queryParams.ToArray())
            Dim dt As New DataSet
            cmd.Fill(dt, "Abstracts")
            ' The grid is bound to the table Fill named Abstracts, which replaces any earlier
            ' results.
            tblResults.DataSource = dt.Tables("Abstracts")

            rowCount = tblResults.RowCount
            ' The label text and whether the grid takes focus depend on the number of rows. Focus
            ' moves to the grid only when there is at least one match, so Enter can open it
            ' straight away.
            Select Case rowCount
                Case 0
                    lblResultCount.Text = NoAbstractsFound
                Case 1
                    lblResultCount.Text = OneAbstractFound
                    tblResults.Focus()
                Case Is > 1
                    lblResultCount.Text = CStr(rowCount) & AbstractsFound
                    tblResults.Focus()
            End Select
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in OpenFind.Click", ex.Message, True)
            MessageBox.Show("Problem occurred in OpenFind.Click" & vbCrLf & ex.Message, "Open Messages", MessageBoxButtons.OK)
        Finally
            AbstractPlusMDI.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Try
            ' Leaves the abstract-editing commands disabled and the open and new commands enabled,
            ' since closing this dialog without a selection leaves no abstract open.
            With AbstractPlusMDI
                .MnuCopyAbstract.Enabled = False
                .MnuSaveAbstracts.Enabled = False
                .MnuCloseAbstract.Enabled = False
                .MnuPrintCurrent.Enabled = False
                .TsbPrintCurrent.Enabled = False
                .TsbCopy.Enabled = False
                .TsbCloseAbstract.Enabled = False
                .TsbSave.Enabled = False
                .TsbReCheckEDITS.Enabled = False
                .TsbOpenFindAbstract.Enabled = True
                .MnuOpenAbstract.Enabled = True
                .TsbNewAbstract.Enabled = True
                .MnuNewAbstract.Enabled = True
            End With
            ' Audit mode is cleared here and again in FormClosing. Close then raises FormClosing
            ' and FormClosed in that order.
            g_bAudit = False
            bRefresh = False
            Me.Close()
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in OpenFind.btnClose_Click", ex.Message, True)
            MessageBox.Show("Problem occurred in OpenFind.btnClose_Click" & vbCrLf & ex.Message, "Open Messages", MessageBoxButtons.OK)
        End Try
    End Sub


    ''' <summary>
    ''' Runs each time the form regains focus, including after it is shown again following Hide. The
    ''' status filter is set to All once, at Load, so a rerun keeps the one the user chose.
    ''' </summary>
    Private Sub OpenFind_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        ' Menus and toolbar are disabled again on every activation, so they stay off while the
        ' dialog is in front.
        DisableMDIMenu()
        DisableMDIToolbar()
        txtLastName.Focus()
        ' The rerun happens only in audit mode, and only for the first activation after a
        ' selection, because bRefresh is cleared on the next line.
        If g_bAudit And bRefresh Then btnQuery_Click(sender, e)
        bRefresh = False
    End Sub

    Private Sub OpenFind_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Hands focus back to the MDI parent once the dialog is gone.
        AbstractPlusMDI.Focus()
    End Sub

    Private Sub OpenFind_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Clearing g_bAudit before the MDI refresh means the parent is redrawn for normal mode
        ' whichever way the dialog was closed.
        g_bAudit = False
        RefreshMDI()
        EnableMDIToolbar()
        EnableMDIMenu()
    End Sub

    Private Sub OpenFind_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        DisableMDIMenu()
        DisableMDIToolbar()
        ' KeyPreview lets the form see key events before the focused control does.
        Me.KeyPreview = True
        If g_bAudit Then
            ' g_lDisplayType is 2 in audit mode and 1 otherwise. The AuditAbsRefID grid column is
            ' shown only in audit mode.
            g_lDisplayType = 2
            rbAll.Checked = True
            tblResults.Columns("fldAuditAbsRefID").Visible = True
        Else
            g_lDisplayType = 1
            rbAll.Checked = True
            tblResults.Columns("fldAuditAbsRefID").Visible = False
        End If
    End Sub

    Private Sub txtAbsIDFrom_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtAbsIDFrom.KeyDown
        nonNumberEntered = False                                                'code found at MSDN kb
        ' Digits from the top row or the keypad, plus Backspace and Delete, leave the flag False;
        ' any other key sets it, and KeyPress then cancels the character.
        If e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then                  'Determine whether the keystroke is a number from the top of the keyboard
            If e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9 Then    'Determine whether the keystroke is a number from the keypad
                If (e.KeyCode <> Keys.Back) And (e.KeyCode <> Keys.Delete) Then  'Determine whether the keystroke is a backspace
                    nonNumberEntered = True
                End If
            End If
        End If
    End Sub

    Private Sub txtAbsIDTo_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtAbsIDTo.KeyDown
        nonNumberEntered = False                                                'code found at MSDN kb
        ' Same rule as the From box, sharing the nonNumberEntered field.
        If e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then                  'Determine whether the keystroke is a number from the top of the keyboard
            If e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9 Then    'Determine whether the keystroke is a number from the keypad
                If (e.KeyCode <> Keys.Back) And (e.KeyCode <> Keys.Delete) Then  'Determine whether the keystroke is a backspace
                    nonNumberEntered = True
                End If
            End If
        End If
    End Sub

    Private Sub tblResults_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles tblResults.DoubleClick
        ' A double-click opens the current row the same way as the Select button.
        btnSelect_Click(sender, e)
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
        ' The help topic depends on the mode. Normal mode has its own topic, and audit mode picks
        ' one from whether the audit database name contains _RECODE or _REABSTRACT, checked in
        ' that order. An audit name with neither shows no help.
        If Not g_bAudit Then
            Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "149")
        Else
            If g_strAuditDBName.IndexOf("_RECODE", 0) >= 0 Then
                Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "127")
            Else
                If g_strAuditDBName.IndexOf("_REABSTRACT", 0) >= 0 Then
                    Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "125")
                End If
            End If
        End If
    End Sub

    Private Sub tblResults_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tblResults.KeyDown
        ' Enter in the grid opens the current row, just as Select does.
        If e.KeyCode = Keys.Enter Then
            btnSelect_Click(sender, e)
        End If
    End Sub

    Private Sub txtAbsIDTo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtAbsIDTo.KeyPress
        ' The warning is shown and the character dropped only when the preceding KeyDown flagged
        ' the key.
        If nonNumberEntered = True Then
            ' Stop the character from being entered into the control.
            MessageBox.Show(NumbersOnly, InvalidCharacterTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Handled = True
        End If
    End Sub

    Private Sub txtAbsIDFrom_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtAbsIDFrom.KeyPress
        If nonNumberEntered = True Then
            ' Stop the character from being entered into the control.
            MessageBox.Show(NumbersOnly, InvalidCharacterTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Handled = True
        End If
    End Sub

    Private Sub txtDOB_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtDOB.Leave
        ' CheckDateFormat decides validity. A failure only shows a message, and focus still leaves
        ' the box.
        If Not CheckDateFormat(txtDOB.Text) Then
            MessageBox.Show(InvalidDate, InvalidDateTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If
    End Sub

    Private Sub btnSelect_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelect.DoubleClick

    End Sub
End Class
