' Imports fixed-length hospital records from a text file into the database. Choosing a file works
' out the record length, whether an NPI field is present and how many records there are. The
' import button then reads the file one record at a time with those settings, saves each record
' through objDBManager and moves the MDI progress bar. With Replace chosen, the existing
' facilities are read and deleted first, and restored if the import fails. The bImporting flag
' blocks a second import and form closing while DoEvents keeps the UI responsive during the loop.
Imports System.Windows.Forms

Public Class ImportHospCode

    ''' <summary>
    ''' Record length in characters, including any trailing line break, set by btnSelect_Click;
    ''' btnImport_Click reads blocks of exactly this size.
    ''' </summary>
    Private lRecLen As Integer
    ''' <summary>
    ''' Reused for every record: each imported record overwrites its fields before it is saved.
    ''' </summary>
    Private objHosp As New Entities.Hospitals

    ' indicate if record has NPI information as well 
    Dim bIncludeNPI As Boolean
    ''' <summary>
    ''' True only while btnImport_Click runs its import, so closing the form and a second import are
    ''' refused during that time.
    ''' </summary>
    Dim bImporting As Boolean

    Private Sub ImportHospCode_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose() ' close child form
        AbstractPlusMDI.Focus()
    End Sub

    Private Sub ImportHospCode_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' DoEvents in the import loop lets a close request arrive mid-import, so it is refused
        ' until the loop has finished.
        If bImporting Then
            e.Cancel = True
            Exit Sub
        End If
        ' Undoes the disabling done in Load, so the main window's menu and toolbar work again once
        ' this form is gone.
        Main.EnableMDIToolbar()
        Main.EnableMDIMenu()
        Main.RefreshMDI()
    End Sub

    Private Sub ImportHospCode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Main.DisableMDIMenu()
        Main.DisableMDIToolbar()

        With OpenDialog
            .Filter = My.Resources.TextFilter
            .Title = My.Resources.ImportFileSelectMsg
            .InitialDirectory = g_ApplicationPath & "\Imports"
            .FileName = Nothing
        End With
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Dim inFile As IO.StreamReader = Nothing
        Dim cBuffer() As Char
        Dim sBuf As String
        Dim lLen As Long

        Select Case OpenDialog.ShowDialog
            Case System.Windows.Forms.DialogResult.OK
                txtFileName.Text = OpenDialog.FileName
            Case System.Windows.Forms.DialogResult.Cancel
                GoTo exitSub
        End Select

        Try
            ' FileLen gives the size in bytes and ReadAllText the whole content, which the layout
            ' tests below inspect.
            inFile = IO.File.OpenText(txtFileName.Text)
            lLen = FileLen(txtFileName.Text)
            sBuf = IO.File.ReadAllText(txtFileName.Text)
            ' The layout is chosen by which record length divides the file size exactly, tried
            ' longest first; the 115 and 113 layouts carry the NPI field, and the 115 and 105
            ' layouts end each record with a line break. An 11,845-byte file divides by both 115
            ' and 103: it is read as 115 only when its 115th character ends a line.
            Select Case True
                Case lLen Mod 115 = 0 AndAlso Mid(sBuf, 115, 1) = vbLf
                    lRecLen = 115
                    bIncludeNPI = True
                Case lLen Mod 113 = 0 AndAlso Not sBuf.Contains(vbLf)
                    lRecLen = 113
                    bIncludeNPI = True
                Case lLen Mod 105 = 0 AndAlso Mid(sBuf, 105, 1) = vbLf
                    lRecLen = 105
                    bIncludeNPI = False
                Case lLen Mod 103 = 0
                    lRecLen = 103
                    bIncludeNPI = False
                Case Else
                    MessageBox.Show(txtFileName.Text & " " & My.Resources.HospFileSizeWrong, _
                                    My.Resources.ImportFacMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtFileName.Text = ""
                    Exit Sub
            End Select
            ' Space returns lRecLen blanks, converted to a Char array of that length so ReadBlock
            ' fills exactly one record.
            cBuffer = Space(lRecLen)
            inFile.ReadBlock(cBuffer, 0, lRecLen)
            sBuf = New String(cBuffer)
            ' Reports whether the first record ends with a carriage return or line feed; for the
            ' 115 and 105 layouts the test above already required a line feed there.
            If Asc(sBuf.Substring(lRecLen - 1, 1)) = 13 Or Asc(sBuf.Substring(lRecLen - 1, 1)) = 10 Then
                txtCrLf.Text = "Yes"
            Else
                txtCrLf.Text = "No"
            End If
            ' A whole number, because the layout test required an exact division: a 2,300-byte
            ' file with 115-character records gives 20.
            txtTotalRec.Text = lLen / lRecLen

        Catch exc As Exception
            MessageBox.Show(My.Resources.ImportFileOpenError & " " & exc.Message, _
                   My.Resources.ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            If Not inFile Is Nothing Then inFile.Close()
        End Try
exitSub:
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim inFile As IO.StreamReader = Nothing
        Dim iRecord As Integer
        ' Sized from lRecLen, so the file must be chosen through btnSelect first; the import uses
        ' the layout worked out there.
        Dim cArray() As Char = Space(lRecLen)
        Dim dtStored As DataTable = Nothing 'Facilities stored before a replace

        ' DoEvents in the loop lets a second click through, and this returns at once instead of
        ' starting a second read of the same file.
        If bImporting Then
            Exit Sub
        End If

        ' check if file name is not empty
        If txtFileName.Text.Length = 0 Then
            MessageBox.Show(My.Resources.ImportFileSelect, _
                             My.Resources.ImportMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        bImporting = True
        Try
            With AbstractPlusMDI
                .Cursor = System.Windows.Forms.Cursors.WaitCursor
                .ProgressBar.Value = 0
                .ProgressBar.Visible = True
                .tsStatus.Text = My.Resources.StatusLabelImportFac
            End With

            txtCurRecNo.Text = 0
            My.Application.DoEvents()

            inFile = IO.File.OpenText(txtFileName.Text)

            ' delete old reords if first time import in done with replace 
            If rbReplace.Checked Then
                ' The delete runs after the file is opened; a failure partway through the import
                ' puts the facilities stored before it back.
                dtStored = objDBManager.ReadHospitalRecords()
                objDBManager.DeleteHospitalRecords()
            End If

            Dim sBuffer As String

            With objHosp
                ' reading line by line 
                Do While inFile.Peek > 0
                    ' Each block holds one full record, trailing line break included, so the
                    ' objHosp field offsets apply to every record in the same way.
                    inFile.ReadBlock(cArray, 0, lRecLen)
                    sBuffer = New String(cArray)

                    .Code = sBuffer.Substring(.EE_CodeColStart, .EE_CodeColLength)
                    .HospitalName = sBuffer.Substring(.EE_NameColStart, .EE_NameColLength)
                    .ContactName = sBuffer.Substring(.EE_ContactColStart, .EE_ContactColLength)
                    .Phone = sBuffer.Substring(.EE_PhoneColStart, .EE_PhoneColLength)

                    If bIncludeNPI Then
                        .NPICode = sBuffer.Substring(.EE_NPICodeColStart, .EE_NPICodeColLength)
                    Else
                        ' Layouts without NPI clear the field rather than keeping the previous
                        ' record's value in the reused object.
                        .NPICode = Nothing
                    End If

                    objDBManager.SaveFacilityRecord(objHosp)
                    iRecord += 1

                    txtCurRecNo.Text = iRecord
                    ' Records done over the total from btnSelect, as a whole percentage: record
                    ' 100 of 400 gives 25.
                    AbstractPlusMDI.ProgressBar.Value = ((iRecord / txtTotalRec.Text) * 100) \ 1
                    My.Application.DoEvents()
                Loop
            End With
        Catch exc As Exception
            ' dtStored is set only in Replace mode after the read succeeded; if
            ' ReadHospitalRecords itself threw, nothing had been deleted and nothing is restored.
            If dtStored IsNot Nothing Then RestoreHospitalRecords(dtStored)
            MessageBox.Show(My.Resources.Exception & " " & exc.Message, _
            My.Resources.ImportFacMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            If Not inFile Is Nothing Then inFile.Close()
        End Try

        ' Runs after the Try on both success and failure, since the Catch takes any exception, so
        ' the cursor, the progress bar and bImporting are reset either way.
        With AbstractPlusMDI
            .ProgressBar.Visible = False
            .tsStatus.Text = My.Resources.StatusLabelImportDone
            .Cursor = System.Windows.Forms.Cursors.Default
        End With
        bImporting = False
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens the application's help file at a fixed topic id.
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "94")
    End Sub
End Class
