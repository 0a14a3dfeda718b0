''' <summary>
''' Imports fixed-width doctor records from a text file into the database, and locks the main
''' window's menu and toolbar while the form is open. The user first picks a file with
''' btnSelect_Click. It infers the record length and whether records carry an NPI code from the file
''' size and line breaks, then shows the record count. btnImport_Click then reads records of that
''' length, maps each onto one reused Doctors entity and saves it. The bImporting flag blocks a
''' second import and closing the form while the import's DoEvents calls keep the UI live.
''' </summary>
Public Class ImportDQSCodes

    ''' <summary>
    ''' Record length in characters, chosen by btnSelect_Click; btnImport_Click sizes its read
    ''' buffer with it, so a file must be selected first.
    ''' </summary>
    Dim lRecLen As Integer
    Dim objDoc As New Entities.Doctors
    ''' <summary>
    ''' Set together with lRecLen: true for the 296 and 294 layouts, false for 286 and 284.
    ''' </summary>
    Dim bIncludeNPI As Boolean
    ''' <summary>
    ''' True from the start of an import until the UI is restored after it; read by FormClosing and
    ''' btnImport_Click.
    ''' </summary>
    Dim bImporting As Boolean

    Private Sub ImportDQSCodes_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Me.Dispose()
        AbstractPlusMDI.Focus()
    End Sub

    Private Sub ImportDQSCodes_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Closing is refused mid-import, since the import loop yields to the UI with DoEvents and
        ' a close would otherwise be processed while records are still being saved.
        If bImporting Then
            e.Cancel = True
            Exit Sub
        End If

        ' Undoes the disabling done in the Load handler.
        Main.EnableMDIToolbar()
        Main.EnableMDIMenu()
        Main.RefreshMDI()
    End Sub

    Private Sub ImportDQSCodes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' These stay disabled until FormClosing re-enables them.
        Main.DisableMDIMenu()
        Main.DisableMDIToolbar()

        With OpenDialog
            .Filter = My.Resources.TextFilter
            .Title = My.Resources.ImportFileSelectMsg
            .InitialDirectory = GlobalVariables.g_ApplicationPath & "\Imports"
            .FileName = Nothing
        End With

    End Sub

    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click

        Dim objStreamReader As IO.StreamReader = Nothing
        Dim lLen As Long
        Dim sFileContent() As Char
        Dim sBuff As String
        Dim Result As DialogResult = OpenDialog.ShowDialog()

        ' Only OK and Cancel are handled; any other result keeps the previous name in txtFileName
        ' and goes on to inspect that file.
        If (Result = Windows.Forms.DialogResult.OK) Then

            txtFileName.Text = OpenDialog.FileName

        ElseIf (Result = Windows.Forms.DialogResult.Cancel) Then

            GoTo SelectFileExit

        End If

        'Open text file for reading.
        Try

            'Check the record length to determine NPI availability
            objStreamReader = IO.File.OpenText(txtFileName.Text)
            ' FileLen gives the size used for the divisibility tests, while sBuff holds the whole
            ' text for the line-break checks; Mid is 1-based, so position 296 is the last
            ' character of a first 296-character record.
            lLen = FileLen(txtFileName.Text)
            sBuff = IO.File.ReadAllText(txtFileName.Text)

            ' Layouts are tried in this order and the first one that divides the file length wins;
            ' the 296 and 286 layouts end each record with a line break there, and 294 has none.
            ' For example, 2960 bytes is 10 records of 296; an empty file takes 294.
            If (lLen Mod 296 = 0) AndAlso Mid(sBuff, 296, 1) = vbLf Then 'Newer dqs file with NPI
                lRecLen = 296
                bIncludeNPI = True
            ElseIf (lLen Mod 294 = 0) AndAlso Not sBuff.Contains(vbLf) Then 'Newer dqs file with NPI
                lRecLen = 294
                bIncludeNPI = True
            ElseIf (lLen Mod 286 = 0) AndAlso Mid(sBuff, 286, 1) = vbLf Then 'older dqs file
                lRecLen = 286
                bIncludeNPI = False
            ElseIf (lLen Mod 284 = 0) Then 'older dqs file
                lRecLen = 284
                bIncludeNPI = False
            Else
                MessageBox.Show(txtFileName.Text & " " & My.Resources.DocFileSizeWrong, My.Resources.ImportDocMsgTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                txtFileName.Text = ""
                Exit Sub
            End If


            ' Only the first record is read here, to report whether records end with a line break;
            ' in the 296 layout its 296th character is LF (10), so the box shows Yes.
            sFileContent = Space(lRecLen)
            objStreamReader.ReadBlock(sFileContent, 0, lRecLen)
            sBuff = New String(sFileContent)

            If Asc(sBuff.Substring(lRecLen - 1, 1)) = 13 Or Asc(sBuff.Substring(lRecLen - 1, 1)) = 10 Then
                txtCrLf.Text = "Yes"
            Else
                txtCrLf.Text = "No"
            End If

            ' The layout test guarantees an exact division, so 2960 / 296 shows 10;
            ' btnImport_Click reads this text back to compute progress.
            txtTotalRec.Text = lLen / lRecLen

        Catch oExcep As Exception

            MessageBox.Show(My.Resources.ImportFileOpenError & " " & oExcep.Message, My.Resources.ErrorTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Exit Sub
        Finally

            If Not objStreamReader Is Nothing Then
                'Close the file
                objStreamReader.Close()
            End If

        End Try

SelectFileExit:
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click

        Dim objStreamReader As IO.StreamReader = Nothing
        Dim lPos As Integer
        ' Sized from the lRecLen of the most recent file selection.
        Dim sFileContent() As Char = Space(lRecLen)
        Dim sBuff As String


        ' A second click can arrive here during an import, because the loop calls DoEvents.
        If bImporting Then
            Exit Sub
        End If

        If txtFileName.Text.Length = 0 Then
            MessageBox.Show(My.Resources.ImportFileSelect, My.Resources.ImportDocMsgTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Exit Sub
        End If

        bImporting = True
        ' A fresh entity per import; the same object is then overwritten and saved for every
        ' record.
        objDoc = New Entities.Doctors

        'Open text file for reading.
        Try
            With AbstractPlusMDI
                .Cursor = Cursors.WaitCursor
                .ProgressBar.Value = 0
                .ProgressBar.Visible = True
                .tsStatus.Text = My.Resources.StatusLabelImportDoc
                txtCurRecNo.Text = 0
                ' Lets the status bar and progress bar repaint before the blocking work starts.
                My.Application.DoEvents()

            End With

            'Read the data file and load the buffer.
            objStreamReader = IO.File.OpenText(txtFileName.Text)

            ' The delete runs after the file is opened, so in Replace mode a file that fails to
            ' open leaves the old records in place.
            If rbReplace.Checked Then
                GlobalVariables.objDBManager.DeleteDoctorRecords()
            End If

            With objDoc

                ' Peek returns -1 at the end of the stream, which ends the loop; each pass
                ' consumes exactly one record of lRecLen characters, including its trailing line
                ' break in the layouts that have one.
                Do While objStreamReader.Peek > 0

                    objStreamReader.ReadBlock(sFileContent, 0, lRecLen)
                    sBuff = New String(sFileContent)

                    ' The EE_ values are 0-based offsets and lengths within one record, as
                    ' Substring takes them; each field is trimmed of its padding.
                    .DocID = sBuff.Substring(.EE_DocIDColStart, .EE_DocIDColLength).Trim
                    .Addr1 = sBuff.Substring(.EE_Addr1ColStart, .EE_Addr1ColLength).Trim
                    .Addr2 = sBuff.Substring(.EE_Addr2ColStart, .EE_Addr2ColLength).Trim
                    .City = sBuff.Substring(.EE_CityColStart, .EE_CityColLength).Trim
                    .State = sBuff.Substring(.EE_StateColStart, .EE_StateColLength).Trim
                    .ZipCode = sBuff.Substring(.EE_ZipColStart, .EE_ZipColLength).Trim
                    .Phone = sBuff.Substring(.EE_PhoneColStart, .EE_PhoneColLength).Trim
                    .LastName = sBuff.Substring(.EE_LastNameColStart, .EE_LastNameColLength).Trim
                    .FirstName = sBuff.Substring(.EE_FirstNameColStart, .EE_FirstNameColLength).Trim
                    .AddrName = sBuff.Substring(.EE_AddrNameColStart, .EE_AddrNameColLength).Trim
                    .Specialty = sBuff.Substring(.EE_SpecialtyColStart, .EE_SpecialtyColLength).Trim
                    .Practice = sBuff.Substring(.EE_PracticeColStart, .EE_PracticeColLength).Trim
                    .PathLoc = sBuff.Substring(.EE_PathLocColStart, .EE_PathLocColLength).Trim
                    .SurpressLet = sBuff.Substring(.EE_SurpressLetColStart, .EE_SurpressLetColLength).Trim

                    ' NPICode is only assigned for NPI layouts. Otherwise objDoc, created anew for
                    ' each import, keeps its initial NPICode.
                    If (bIncludeNPI) Then
                        .NPICode = sBuff.Substring(.EE_NPICodeColStart, .EE_NPICodeColLength).Trim
                    End If

                    ' Each record is saved as soon as it is read, so a failure part-way leaves the
                    ' earlier records in the database.
                    GlobalVariables.objDBManager.SaveDQSRecord(objDoc, False)

                    lPos = lPos + 1
                    txtCurRecNo.Text = lPos
                    ' The total comes from the text box filled at selection; for record 1 of 3 the
                    ' ratio times 100 is 33.33, and \ 1 turns it into the whole number 33.
                    AbstractPlusMDI.ProgressBar.Value = ((lPos / txtTotalRec.Text) * 100) \ 1
                    My.Application.DoEvents()

                Loop
            End With

        Catch oExcep As Exception

            ' After the message the code falls through to the UI restore below, so bImporting is
            ' still cleared.
            MessageBox.Show(My.Resources.ImportFileOpenError & " " & oExcep.Message, My.Resources.ErrorTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)

        Finally

            If Not objStreamReader Is Nothing Then
                'Close the file
                objStreamReader.Close()
            End If

        End Try

        ' Runs after both a finished and a failed import, restoring the cursor and hiding the
        ' progress bar.
        With AbstractPlusMDI
            .ProgressBar.Visible = False
            .tsStatus.Text = My.Resources.StatusLabelImportDone
            .Cursor = Cursors.Default
        End With
        bImporting = False

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()
    End Sub
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens the help file of the shared help provider at a fixed topic id.
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "94")
    End Sub

End Class
