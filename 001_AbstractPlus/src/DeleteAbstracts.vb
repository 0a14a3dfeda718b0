' A Windows Forms screen that searches abstract records by the entered fields and deletes the rows
' ticked in the results grid. btnQuery_Click builds one SELECT whose text depends on the database
' type, with Mid and Switch for Access or SUBSTRING and CASE for SQL Server. It adds positional
' parameters and binds the result to tblResults. btnDelete_Click, on Access only, asks for
' confirmation and zips a copy of the database through ZipDB before passing the ticked IDs to
' objDBManager.DeleteAbstract and re-running the query. The KeyDown/KeyPress handlers share
' nonNumberEntered, and the grid click and select-all handlers share bFreezeRows.
Imports AbstractPlus.StringHandlers
Imports AbstractPlus.GlobalVariables
Imports ICSharpCode.SharpZipLib.Zip
Imports AbstractPlus.Logger
Imports System.IO

Public Class DeleteAbstracts
    ''' <summary>
    ''' Set by the KeyDown handler of either ID box and read by that box's KeyPress handler. KeyDown
    ''' fires before KeyPress, so the flag always describes the key currently being pressed.
    ''' </summary>
    Private nonNumberEntered As Boolean
    ''' <summary>
    ''' One-shot flag. A grid click sets it just before unchecking the select-all box, so the
    ''' CheckedChanged handler resets it and returns without clearing every row.
    ''' </summary>
    Private bFreezeRows As Boolean

    ''' <summary>
    ''' Each non-empty field adds one condition, joined by AND, and every ? placeholder gets one
    ''' oParams entry in the same textual order. OleDb binds parameters by position, not by name.
    ''' Example: last name "Smi*" and abstractor "AB" give " LastName LIKE ? AND  Abstractor = ?"
    ''' with values "Smi%" and "AB".
    ''' </summary>
    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click
        Dim dbCon As New OleDbConnection
        Dim lRecCount As Long
        Dim sSelect As String
        Dim sWhere As String = String.Empty
        Dim oConnection As Object
        Dim sqlCmd As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim bSomethingSpecified As Boolean
        Dim sTmpDateOffLoaded As String
        Dim oParams As New List(Of Object)

        Try
            AbstractPlusMDI.Cursor = Cursors.WaitCursor
            lblResultCount.Text = My.Resources.StatusLabelSearching
            ' Lets the "searching" label repaint before the blocking query runs.
            Application.DoEvents()

            If objApp.DBType = My.Resources.DBTypeAccess Then
                ' Mid positions 1-3, 4-5 and 6-9 turn a nine-character value such as 123456789
                ' into 123-45-6789. A Sex or VitalStatus code not listed in Switch yields Null.
                sSelect = "SELECT (1) as DeleteRec, NameX, ABSTRACTS.AbsRefID, " & _
                        "(Mid(SocSec,1,3) + '-' + Mid(SocSec,4,2) + '-' + Mid(SocSec,6,4)) as SocSec, " & _
                        "Switch(Sex = '1','Male',Sex='2','Female',Sex='3','Other (hermaphrodite)',Sex='4','Transsexual',Sex='9','Not Stated/Unknown') AS Sex, " & _
                        "AccNumHosp, SeqNumHosp, PSite, RepHosp, Lateral, " & _
                        " (HistTypeICDO3 + ' / ' + " & _
                        "BehaviorICDO3) AS HistTypeICDO3, MedRecNum, " & _
                        "Switch(VitalStatus = '1', 'Alive',VitalStatus = '0','Dead',VitalStatus = '','') AS VitalStatus, "

                ' Characters 1-4, 5-6 and 7-8 are split with slashes, so 12345678 is shown as
                ' 1234/56/78. The same template, with the function name swapped, serves both
                ' database types.
                sSelect &= String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "BirthDate") & ", "

                sSelect &= String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "Date1stCont") & ", "

                sSelect &= String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "DxDate") & ", "

                sSelect &= String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "DateLastContact") & ", "

                sSelect &= String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "Mid", "DateOffLoaded") & " "
                sSelect &= "FROM ABSTRACTS"
            Else
                'SQL Server
                sSelect = "SELECT (1) as DeleteRec, NameX, ABSTRACTS.AbsRefID, (SubString(SocSec,1,3) + '-' + SubString(SocSec,4,2) + '-' + SubString(SocSec,6,4)) as SocSec, " & _
                        " CASE Sex " & _
                        "WHEN '1' THEN 'Male' " & _
                        "WHEN '2' THEN 'Female' " & _
                        "WHEN '3' THEN 'Other (Hermaphrodite)' " & _
                        "WHEN '4' THEN 'Transsexual' " & _
                        "WHEN '9' THEN 'Not Stated/Unknown' " & _
                        "END AS Sex, " & _
                        "AccNumHosp, SeqNumHosp, PSite, RepHosp, Lateral, " & _
                        " (HistTypeICDO3 + ' / ' + " & _
                        "BehaviorICDO3) AS HistTypeICDO3, MedRecNum, " & _
                        " CASE VitalStatus " & _
                        "WHEN '1' THEN 'Alive' " & _
                        "WHEN  '0' THEN 'Dead' " & _
                        "WHEN  '' THEN ''" & _
                        "END AS VitalStatus,"

                ' Same columns and aliases as the Access branch, so the grid binds the same way
                ' whichever database is used. A CASE with no ELSE returns NULL for unlisted codes.
                sSelect &= String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "SubString", "BirthDate") & ", "

                sSelect &= String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "SubString", "Date1stCont") & ", "

                sSelect &= String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "SubString", "DxDate") & ", "

                sSelect &= String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "SubString", "DateLastContact") & ", "

                sSelect &= String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {1}", "SubString", "DateOffLoaded") & " "
                sSelect &= "FROM ABSTRACTS"
            End If

            With txtLastName
                If .Text.Length > 0 Then
                    ' Everything from the first * onward is dropped, and the shortened text is
                    ' written back into the box. "%" is then appended, so "Smi*th" searches LIKE
                    ' 'Smi%'.
                    If .Text.IndexOf("*") >= 0 Then
                        .Text = .Text.Substring(0, .Text.IndexOf("*"))
                    End If

                    bSomethingSpecified = True
                    ' The first condition gets no AND. bSomethingSpecified decides whether later
                    ' conditions are prefixed with one.
                    sWhere = String.Format("{0} LastName LIKE ?", sWhere)
                    oParams.Add(.Text.Trim & "%")
                End If

            End With

            With txtFirstName
                If .Text.Length > 0 Then
                    If .Text.IndexOf("*") >= 0 Then
                        .Text = .Text.Substring(0, .Text.IndexOf("*"))
                    End If

                    If bSomethingSpecified Then
                        sWhere = String.Format("{0} AND ", sWhere)
                    End If

                    bSomethingSpecified = True
                    sWhere = String.Format("{0} FirstName LIKE ?", sWhere)
                    oParams.Add(.Text.Trim & "%")
                End If
            End With

            ' Abstractor is matched exactly, with no wildcard.
            With txtAbstractor
                If .Text.Length > 0 Then
                    If bSomethingSpecified Then
                        sWhere = String.Format("{0} AND ", sWhere)
                    End If

                    bSomethingSpecified = True
                    sWhere = String.Format("{0} Abstractor = ?", sWhere)
                    oParams.Add(.Text.Trim)
                End If
            End With


            With txtDateOffLoaded
                If .Text.Length > 0 Then
                    If bSomethingSpecified Then
                        sWhere = String.Format("{0} AND ", sWhere)
                    End If

                    bSomethingSpecified = True
                    ' The eight characters are read as yyyyMMdd and rearranged to MM/dd/yyyy, so
                    ' 12345678 becomes 56/78/1234. That matches style 101 of CONVERT. The value
                    ' goes into the SQL text, not into oParams, and the range spans the whole day
                    ' up to 23:59:58.
                    If txtDateOffLoaded.Text.Length = 8 Then

                        sTmpDateOffLoaded = String.Format("{0}/{1}/{2}", .Text.Substring(4, 2), .Text.Substring(6, 2), .Text.Substring(0, 4))

                        If objApp.DBType = My.Resources.DBTypeAccess Then
                            sWhere = String.Format("{0} DATEOFFLOADED >= #{1} 00:00:00# AND DATEOFFLOADED <= #{1} 23:59:58#", sWhere, sTmpDateOffLoaded)
                        Else
                            sWhere = String.Format("{0} DATEOFFLOADED >= CONVERT(DATETIME,'{1} 00:00:00', 101) AND DATEOFFLOADED <= CONVERT(DATETIME,'{1} 23:59:58', 101)", sWhere, sTmpDateOffLoaded)
                        End If
                    Else
                        ' Exit Sub inside the Try still runs the outer Finally, so the cursor is
                        ' reset.
                        MsgBox("Please enter complete date in the YYYY/MM/DD format.", MsgBoxStyle.Critical, "Abstract Plus")
                        Exit Sub
                    End If
                End If
            End With

            With txtRepHosp
                If .Text.Length > 0 Then
                    If bSomethingSpecified Then
                        sWhere = String.Format("{0} AND ", sWhere)
                    End If

                    bSomethingSpecified = True
                    sWhere = String.Format("{0} RepHosp = ?", sWhere)
                    ' The hospital number is left-padded with zeros to ten characters, so "123" is
                    ' matched as "0000000123".
                    oParams.Add(.Text.PadLeft(10, "0"c))
                End If
            End With

            ' With both ID boxes filled the clause is BETWEEN From AND To, and with only From
            ' filled it is an equality. A From box holding only spaces gives "AbsRefID = 0" with
            ' no parameter. If From is empty, To is ignored. A non-numeric value makes CLng throw,
            ' which the outer Catch reports.
            With txtAbsIDFrom
                If .Text.Length > 0 Then
                    If bSomethingSpecified Then
                        sWhere = String.Format("{0} AND ", sWhere)
                    End If

                    If txtAbsIDTo.Text.Trim.Length > 0 Then
                        sWhere = String.Format("{0}{1}", sWhere, IIf(.Text.Trim.Length > 0, "ABSTRACTS.AbsRefID between ? AND ?", "ABSTRACTS.AbsRefID = 0"))
                        If .Text.Trim.Length > 0 Then
                            oParams.Add(CLng(txtAbsIDFrom.Text.Trim))
                            oParams.Add(CLng(txtAbsIDTo.Text.Trim))
                        End If
                    Else
                        sWhere = String.Format("{0}{1}", sWhere, IIf(.Text.Trim.Length > 0, "ABSTRACTS.AbsRefID = ?", "ABSTRACTS.AbsRefID = 0"))
                        If .Text.Trim.Length > 0 Then
                            oParams.Add(CLng(txtAbsIDFrom.Text.Trim))
                        End If
                    End If

                    bSomethingSpecified = True
                End If
            End With

            ' rbAll adds no condition. The other two buttons test COMPLETED against '1'.
            If rbIncomplete.Checked = True Then
                If bSomethingSpecified Then
                    sWhere = String.Format("{0} AND ", sWhere)
                End If

                bSomethingSpecified = True
                sWhere = String.Format("{0} COMPLETED <> '1'", sWhere)
            End If

            If rbComplete.Checked = True Then
                If bSomethingSpecified Then
                    sWhere = String.Format("{0} AND ", sWhere)
                End If

                bSomethingSpecified = True
                sWhere = String.Format("{0} COMPLETED = '1'", sWhere)
            End If

            ' Results are always sorted by NAMEX, with or without a WHERE clause.
            If sWhere.Length > 0 Then

                sSelect = String.Format("{0} WHERE {1} ORDER BY NAMEX", sSelect, sWhere)
            Else
                sSelect = String.Format("{0} ORDER BY NAMEX", sSelect)

            End If

            If g_bAudit Then
                oConnection = dbConnection.Audit
            Else
                oConnection = dbConnection.Custom
            End If


            sqlCmd = New OleDbCommand()
            ds = New DataSet

            Try
                With sqlCmd
                    .CommandText = sSelect
                    .Connection = dbConnection.AbsPlus
                    For Each oParam As Object In oParams
                        ' Each value gets the name "?". Only the order of these calls matters for
                        ' binding.
                        .Parameters.AddWithValue("?", oParam)
                    Next

                    da = New OleDbDataAdapter()
                    da.SelectCommand = sqlCmd

                    da.Fill(ds, "Abstracts")

                    Me.tblResults.DataSource = ds.Tables("Abstracts")
                End With

            Finally
                If ds IsNot Nothing Then ds.Dispose()
                sqlCmd.Dispose()
            End Try

            lRecCount = tblResults.RowCount

            With Me.lblResultCount
                ' Setting the select-all box to Checked raises CheckedChanged only if it was not
                ' already checked. When it does, every found row is marked for deletion.
                Select Case lRecCount
                    Case 0
                        .Text = My.Resources.NoAbstractsFound

                    Case 1
                        .Text = My.Resources.OneAbstractFound
                        chkSelectDeselect.CheckState = CheckState.Checked
                        tblResults.Focus()

                    Case Is > 1
                        ' The count is prefixed to the resource text, e.g. 5 followed by the
                        ' "abstracts found" message.
                        .Text = lRecCount & My.Resources.AbstractsFound
                        chkSelectDeselect.CheckState = CheckState.Checked
                        tblResults.Focus()
                End Select
            End With

        Catch ex As Exception
            Log.Write("Problem occurred in DeleteAbstract.btnQuery_Click " & ex.Message, True)
            MessageBox.Show(ex.Message, "Query", MessageBoxButtons.OK)
        Finally

            AbstractPlusMDI.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Only the Access path asks for confirmation and makes a backup; the SQL Server path goes
    ''' straight to collecting ticked rows. Answering No jumps to EndLabel, and the Finally still
    ''' hides the progress bar and resets the cursor.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim oRow As DataGridViewRow
        Dim sDeleteList As String = String.Empty

        Try

            If objApp.DBType = My.Resources.DBTypeAccess Then

                If (MessageBox.Show(My.Resources.DeleteAbsQues, My.Resources.DeleteAbstractsTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                    'Proceed With Zipping the current database and then we can delete
                    With AbstractPlusMDI
                        .Cursor = Cursors.WaitCursor
                        .ProgressBar.Value = 0
                        .ProgressBar.Visible = True
                        .ProgressBar.Style = ProgressBarStyle.Marquee
                    End With
                    ' ZipDB rethrows on failure, so control jumps to the Catch below and no rows
                    ' are deleted without a completed backup.
                    ZipDB()
                Else
                    GoTo EndLabel
                End If

            End If


            For Each oRow In tblResults.Rows
                ' Rows marked through the select-all box hold 1, and unmarked rows hold 0.
                If oRow.Cells("fldDelete").Value <> 0 Then

                    sDeleteList = String.Format("{0}{1},", sDeleteList, oRow.Cells("fldAbstractID").Value)
                End If

            Next

            If Not String.IsNullOrEmpty(sDeleteList) Then

                ' The list is built as e.g. "12,15,20," and the trailing comma is cut off before
                ' it is passed on, giving "12,15,20".
                objDBManager.DeleteAbstract(sDeleteList.Substring(0, sDeleteList.Trim.Length - 1))

                Application.DoEvents()

                ' Re-runs the search with the same fields to refresh the grid. Its Finally resets
                ' the MDI cursor, and this method's Finally does so again.
                btnQuery_Click(sender, e)

                MessageBox.Show(My.Resources.DeleteAbsComplete, My.Resources.DeleteAbstractsTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(My.Resources.DeleteAbsNoneSelected, My.Resources.DeleteAbstractsTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If

EndLabel:

        Catch ex As Exception
            Log.Write("Problem occurred in DeleteAbstract.btnDelete_Click " & ex.Message, True)
            MessageBox.Show(ex.Message, "Delete Abstract", MessageBoxButtons.OK)
        Finally
            With AbstractPlusMDI
                .ProgressBar.Visible = False
                .ProgressBar.Style = ProgressBarStyle.Continuous
                .Cursor = Cursors.Default
            End With
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens help topic 68 from the shared help provider's file.
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "68")

    End Sub

    ''' <summary>
    ''' Runs on every activation, not just the first, so focus returns to the last name box whenever
    ''' the form regains focus.
    ''' </summary>
    Private Sub DeleteAbstracts_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtLastName.Focus()
    End Sub

    Private Sub DeleteAbstracts_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes the form once it is closed and returns focus to the MDI parent.
        Me.Dispose()
        AbstractPlusMDI.Focus()
    End Sub

    Private Sub DeleteAbstracts_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Re-enables the MDI menu and toolbar that the Load handler disabled, so the two handlers
        ' must stay paired.
        Main.EnableMDIToolbar()
        Main.EnableMDIMenu()
        Main.RefreshMDI()
    End Sub

    Private Sub DeleteAbstracts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Main.DisableMDIMenu()
        Main.DisableMDIToolbar()
        ' KeyPreview makes key events reach the form before the focused control.
        Me.KeyPreview = True
        rbAll.Checked = True
        Me.lblResultCount.Text = My.Resources.StatusLabelReady
    End Sub

    ''' <summary>
    ''' Digits from the top row or the numpad, Backspace and Delete leave the flag false, and every
    ''' other key code sets it.
    ''' </summary>
    Private Sub txtAbsIDFrom_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAbsIDFrom.KeyDown
        Dim keyEvent As System.Windows.Forms.KeyEventArgs = e

        'Determine whether the keystroke is a number from the top of the keyboard.
        nonNumberEntered = False
        'Allow NumPad Keys
        If keyEvent.KeyCode < Keys.D0 OrElse keyEvent.KeyCode > Keys.D9 Then
            If keyEvent.KeyCode < Keys.NumPad0 OrElse keyEvent.KeyCode > Keys.NumPad9 Then
                'But not backspace or delete keys
                If keyEvent.KeyCode <> Keys.Back And keyEvent.KeyCode <> Keys.Delete Then
                    nonNumberEntered = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same classification as the From box, writing the same shared flag.
    ''' </summary>
    Private Sub txtAbsIDTo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAbsIDTo.KeyDown
        Dim keyEvent As System.Windows.Forms.KeyEventArgs = e

        'Determine whether the keystroke is a number from the top of the keyboard.
        nonNumberEntered = False
        'Allow NumPad Keys
        If keyEvent.KeyCode < Keys.D0 OrElse keyEvent.KeyCode > Keys.D9 Then
            If keyEvent.KeyCode < Keys.NumPad0 OrElse keyEvent.KeyCode > Keys.NumPad9 Then
                'But not backspace or delete keys
                If keyEvent.KeyCode <> Keys.Back And keyEvent.KeyCode <> Keys.Delete Then
                    nonNumberEntered = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies Absplus.mdb from g_AccessDatabasePath into the backup folder and reads that copy
    ''' fully into memory. It writes the bytes as a single entry into
    ''' AbsPlus_Deletion_&lt;stamp&gt;.zip and then deletes the temporary copy. The Custom
    ''' connection is closed before the copy, and the Finally reopens it on success or failure.
    ''' </summary>
    Private Sub ZipDB()
        Dim sTmpBackupDB As String
        Dim sDBPath As String
        Dim sZipFilePath As String
        Const sMAIN_DB_NAME As String = "Absplus.mdb"
        Dim sDateStamp As String

        ' The stamp has one-second resolution, and File.Create overwrites an existing archive with
        ' the same name.
        sDateStamp = String.Format("{0:yyyyMMdd_HHmmss}", Now)
        sDBPath = Path.Combine(g_AccessDatabasePath, sMAIN_DB_NAME)
        sTmpBackupDB = Path.Combine(objAppConfig.DataBaseBackupPath, sMAIN_DB_NAME)
        sZipFilePath = Path.Combine(objAppConfig.DataBaseBackupPath, "AbsPlus_Deletion_" & sDateStamp & ".zip")
        Dim zipOut As ZipOutputStream = Nothing
        Dim MyDB As FileStream = Nothing

        Try
            ' File.Copy without the overwrite flag throws if the target exists, so any leftover
            ' copy is removed first.
            If Not String.IsNullOrEmpty(Dir$(sTmpBackupDB, FileAttribute.Normal)) Then
                Kill(sTmpBackupDB)
            End If

            dbConnection.Custom.Close()

            Application.DoEvents()

            zipOut = New ZipOutputStream(File.Create(sZipFilePath))
            ' Level 9 is SharpZipLib's maximum compression.
            zipOut.SetLevel(9)

            Dim entry As New ZipEntry(Path.GetFileName(sDBPath))

            File.Copy(sDBPath, sTmpBackupDB)
            MyDB = File.OpenRead(sTmpBackupDB)

            ' The upper bound is Length - 1, so the array holds exactly Length bytes. A
            ' zero-length file gives an empty array and the read loop is skipped. CInt throws if
            ' the file exceeds the Integer range.
            Dim buffer(CInt(MyDB.Length - 1)) As Byte

            ' One Read may return fewer bytes than asked, so it is repeated until the buffer is full.
            Dim iRead As Integer = 0
            Do While iRead < buffer.Length
                Dim iCount As Integer = MyDB.Read(buffer, iRead, buffer.Length - iRead)
                If iCount = 0 Then Throw New EndOfStreamException()
                iRead += iCount
            Loop

            entry.DateTime = DateTime.Now
            ' The entry's size must equal the bytes written after PutNextEntry, which is the whole
            ' buffer.
            entry.Size = MyDB.Length

            zipOut.PutNextEntry(entry)

            zipOut.Write(buffer, 0, buffer.Length)

            MyDB.Close()

            ' Finish writes the zip's central directory; Close then closes the underlying file
            ' stream.
            zipOut.Finish()
            zipOut.Close()

            File.Delete(sTmpBackupDB)

        Catch ex As Exception
            Log.Write("AbstractPlus\DeleteAbstracts.DeleteAbstract.ZipDB ", ex.Message, True)
            ' The exception is rethrown so btnDelete_Click aborts the deletion and shows the
            ' message.
            Throw ex
        Finally
            If MyDB IsNot Nothing Then MyDB.Close()
            If zipOut IsNot Nothing Then zipOut.Close()

            ' The Custom connection is reopened only if it is closed, whether the backup succeeded
            ' or failed.
            If dbConnection.Custom.State = Data.ConnectionState.Closed Then dbConnection.Custom.Open()
        End Try


    End Sub

    ''' <summary>
    ''' Handled = True stops the character from reaching the box, and a message appears for each
    ''' rejected key.
    ''' </summary>
    Private Sub txtAbsIDFrom_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAbsIDFrom.KeyPress
        ' Allow only number and cntrl characters.
        If nonNumberEntered Then
            ' Then do not allow key to do anything.
            MessageBox.Show(My.Resources.NumbersOnly, My.Resources.InvalidCharacterTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            e.Handled = True
        End If
    End Sub

    Private Sub txtAbsIDTo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAbsIDTo.KeyPress
        If nonNumberEntered Then
            MessageBox.Show(My.Resources.NumbersOnly, My.Resources.InvalidCharacterTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Writes 1 or 0 into the fldDelete cell of every grid row to match the box's state.
    ''' </summary>
    Private Sub chkSelectDeselect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectDeselect.CheckedChanged
        'This checks all the check boxes in the table results
        Dim iCheckValue As Integer = 0

        If bFreezeRows Then
            bFreezeRows = False
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        If chkSelectDeselect.CheckState = CheckState.Checked Then
            iCheckValue = 1
        Else
            iCheckValue = 0
        End If

        For Each oRow As DataGridViewRow In tblResults.Rows
            oRow.Cells("fldDelete").Value = iCheckValue
        Next

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub txtDateOffLoaded_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDateOffLoaded.Leave
        Dim bValidDate As Boolean

        ' This only warns. Focus still leaves and the text stays, and btnQuery_Click separately
        ' requires exactly eight characters.
        bValidDate = CheckDateFormat(Me.txtDateOffLoaded.Text)
        If Not bValidDate Then MessageBox.Show(My.Resources.InvalidDate, My.Resources.InvalidDateTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)


    End Sub

    ''' <summary>
    ''' A click on any cell's content while select-all is checked unchecks the box but leaves the
    ''' other rows' marks as they are. The flag makes the resulting CheckedChanged call return
    ''' early.
    ''' </summary>
    Private Sub tblResults_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tblResults.CellContentClick
        'Set bFreezeRows to indicate that we're specifically Clicking on a check box value, 
        If chkSelectDeselect.CheckState = CheckState.Checked Then
            bFreezeRows = True

            chkSelectDeselect.CheckState = CheckState.Unchecked

        End If
    End Sub

End Class
