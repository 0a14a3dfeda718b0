' Checks and imports fixed-width abstract records from a text file in either the current or the
' prior record layout, and reads or sets the enabled state of abstract fields on the main panel.
' xValidateImportFile samples the file's first record to find its version, record type, record
' length and line ending, and fills the status labels. The record total it writes to lblTotal is
' later the divisor for the import loop's progress bar. ImportPreviousNAACCRVersionRecords slices
' each record into the dictionary table's FieldValue column and saves it through objDBManager.
' GetAbstractValues finds a field's control on g_pnlMain, or falls back to objbuffer, and
' SetAbstractFieldsStatus uses it to gate enabling on the first four characters of item 390.
Imports System.IO
Imports AbstractPlus.Logger

Partial Module General

#Region "Members"

#End Region

#Region "Functions"

    ''' <summary>
    ''' Reads the first 50 characters to find the version ID and record type, then picks the record
    ''' length from objApp. It stores that length in the module-level lRecLen and reopens the file
    ''' to read one whole record and detect a line ending. Returns False after showing a message
    ''' when the version or record type is unknown or the file can't be read. Any exception, such as
    ''' a file too short for the Substring calls, is reported by the Catch block.
    ''' </summary>
    Public Function xValidateImportFile(ByRef txtImportFile As String, ByRef lblCrLf As Label, ByRef lblTotalImported As Label,
                                       ByRef lblTotal As Label, ByRef lblVersion As Label, ByRef lblNAACCR As Label, ByRef bPreVersion As Boolean) As Boolean
        Dim objStream As System.IO.StreamReader = Nothing
        ' VersionIDColumn + 2 must fall within these 50 characters, or the Substring call throws
        ' and the Catch block reports an open error.
        Dim objreadbuffer() As Char = Space(50)
        Dim lngFileLength As Long
        Dim strBuff As String
        Dim strVersionID As String = String.Empty
        Dim strNAACCRID As String = String.Empty

        Try
            objStream = File.OpenText(txtImportFile)
            lngFileLength = FileLen(txtImportFile)
            objStream.ReadBlock(objreadbuffer, 0, 50)
            strBuff = New String(objreadbuffer)

            ' The version ID is the three characters starting at the 1-based VersionIDColumn.
            strVersionID = strBuff.Substring(objApp.VersionIDColumn - 1, 3)

            If objApp.RecordVersion = strVersionID Then
                '--validate current version
                bPreVersion = False
                lRecLen = objApp.RecordLength
            Else
                '--validate previous version
                If objApp.PrevNAACCRVersion = strVersionID.Trim Then
                    bPreVersion = True
                    lRecLen = objApp.PrevRecordLength
                Else
                    bPreVersion = False
                    ' Returning here leaves lRecLen unchanged; the Finally block still closes the
                    ' stream.
                    MessageBox.Show(String.Format("{0} {1}", My.Resources.ImportFileError, strVersionID), My.Resources.ImportTitle,
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            End If

            ' The record type is the first character of the record, and it must be "A" or "M".
            strNAACCRID = strBuff.Substring(0, 1)

            If strNAACCRID <> "A" And strNAACCRID <> "M" Then
                MessageBox.Show(String.Format("{0} {1}", My.Resources.UnkRecType, strNAACCRID), My.Resources.ImportTitle,
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            If objStream IsNot Nothing Then
                objStream.Close()
            End If

            ' The file is reopened so that the full-record read starts again at the first
            ' character instead of after the 50 already consumed.
            objStream = File.OpenText(txtImportFile)
            objreadbuffer = Space(lRecLen)

            objStream.ReadBlock(objreadbuffer, 0, lRecLen)
            strBuff = New String(objreadbuffer)

            ' Character 13 is a carriage return and 32 a space. When either sits in the last
            ' position of the record, lRecLen grows by 2 so that the total below counts two
            ' line-ending characters per record.
            If Asc(strBuff.Substring(lRecLen - 1, 1)) = 13 Or Asc(strBuff.Substring(lRecLen - 1, 1)) = 32 Then
                lRecLen += 2
                lblCrLf.Text = "Yes"
            Else
                lblCrLf.Text = "No"
            End If

            lblVersion.Text = strVersionID
            lblNAACCR.Text = strNAACCRID
            lblTotalImported.Text = 0
            ' CInt rounds to the nearest integer. For example, a 10,200-byte file with lRecLen 100
            ' grown to 102 gives 100 records, and 10,250 / 102 = 100.49 also shows 100.
            lblTotal.Text = CInt(lngFileLength / lRecLen)

            If objStream IsNot Nothing Then
                objStream.Close()
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("{0} {1}", My.Resources.ImportFileOpenError, ex.Message), My.Resources.ImportTitle,
                                       MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            ' Closing a StreamReader that is already closed does not throw, so the earlier Close
            ' calls and this one can both run.
            If objStream IsNot Nothing Then
                objStream.Close()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Import previous record.
    ''' </summary>
    ''' <param name="strImportFileName"></param>
    ''' <param name="bAuditImport">set to false if called from Importing the data</param>
    ''' <param name="txtImportFile">Import Text File</param>
    ''' <param name="lblAbstractNo">AbstractNo</param>
    ''' <param name="lblTotalImported"></param>
    ''' <param name="lblTotal">Number of records to be imported</param>
    ''' <param name="iStat">0 or null for manual 42 or live</param>
    ''' <param name="bOffLoad">if the record was selected for offload, the value will be true to keep the record locked</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ImportPreviousNAACCRVersionRecords(ByVal strImportFileName As String, ByRef bAuditImport As Boolean, ByRef txtImportFile As String,
                                                       ByRef lblAbstractNo As Label, ByRef lblTotalImported As Label, ByRef lblTotal As Label,
                                                       Optional ByRef iStat As Integer = Nothing, Optional ByRef bOffLoad As Boolean = Nothing) As Boolean

        Dim v13x As New XMLAbstract.Version210(NAACCR_RECORD_VERSION, Common.NAACCRDictionary.LayoutName, Common.NAACCRDictionary.MetaFileName)
        Dim objRowDS As DataRow
        Dim i As Integer
        Dim iRecNo As Integer
        Dim iCount As Integer
        Dim iAbstractNo As Integer '--AbstractID
        Dim iImportCount As Integer
        Dim objStream As System.IO.StreamReader = Nothing
        Dim tWriter As IO.TextWriter = Nothing
        Dim strFieldValue As String = String.Empty
        Dim strFieldName As String = String.Empty
        Dim strHasErrors As String = String.Empty
        Dim strLine As String = String.Empty
        Dim strMSG As String = String.Empty
        Dim strRecord As String = Space(objApp.RecordLength)
        Dim objreadbuffer() As Char = Space(objApp.PrevRecordLength + 2)
        Dim strBuff As String
        Dim strPathName As String = String.Empty
        Dim hasErrors As Boolean
        Dim bSaved As Boolean
        Dim strLogFileName As String

        Try
            ' The MDI form's cursor, progress bar and status text are switched to the importing
            ' state here; only the success path at the end restores them.
            Dim objStartProgress As AbstractPlusMDI = AbstractPlusMDI

            objStartProgress.Cursor = Cursors.WaitCursor
            objStartProgress.ProgressBar.Value = 0
            objStartProgress.ProgressBar.Visible = True
            objStartProgress.tsStatus.Text = My.Resources.StatusLabelImportAbs

            Dim dtDataMove As New DataTable
            Dim da As New OleDbDataAdapter
            Dim cmdSelect As New OleDbCommand
            Dim strSQL As String = String.Empty


            cmdSelect.Connection = dbConnection.Master
            cmdSelect.CommandText = "select * from datamove order by naaccr_item_no desc"
            da.SelectCommand = cmdSelect
            da.Fill(dtDataMove)

            ' i works as a trace marker; its last value is written to the error log in the Catch
            ' block to show how far the import got.
            i = 1
            lblAbstractNo.Text = 0
            lblTotalImported.Text = 0

            My.Application.DoEvents()

            '--------------------------------------------------------------
            '--create a new log for reviewable cases
            '--------------------------------------------------------------

            Dim strFileOnly As String = strImportFileName.Substring(0, strImportFileName.Length - 4)
            ' The log name drops the last four characters of the import file name, for example a
            ' ".txt" extension, and appends a yyyyMMdd_HHmmss timestamp.
            Dim strCurrentTime As String = Format(DateTime.Now, "yyyyMMdd_HHmmss")
            strPathName = String.Format("{0}\Logs\Reviewable\{1}_{2}.txt", objApp.DefaultPath, strFileOnly, strCurrentTime)
            Dim logFile As String = strFileOnly & "_" & strCurrentTime & ".csv"

            ' This replaces the path built just above, so the log is created in
            ' g_MyDocReviewableLogFolder as a .csv file.
            strPathName = IO.Path.Combine(g_MyDocReviewableLogFolder, logFile)

            '--generate new log file
            tWriter = New IO.StreamWriter(IO.File.Create(strPathName))

            Dim strHeader As String
            ' Each column name is followed by a comma and a tab, and the header ends with a
            ' trailing separator.
            strHeader = "Record #,	" & _
                        "Patient ID,	" & _
                        "Sequence #,	" & _
                        "Over-ride CS 20,	" & _
                        "Reporting Facility,	" & _
                        "Accession # Hospital,	" & _
                        "Sequence # Hospital,	" & _
                        "Date of Diagnosis,	" & _
                        "Schema,	" & _
                        "Code,	" & _
                        "Review Type,	"

            tWriter.WriteLine(strHeader)
            '--------------------------------------------------------------

            objDT = GlobalVariables.objNAACCRDict.GetDictionary(objApp.DictionaryTable, g_lDisplayID, dbConnection.Custom, g_UserInfo.Initials, False)

            ' Peek returns -1 at end of file, so the loop ends there. It also ends early if the
            ' next character is a NUL (0).
            objStream = File.OpenText(txtImportFile)
            i = 4
            Do While objStream.Peek > 0
                i = 5 'now get the prior version record

                ' Each pass reads PrevRecordLength + 2 characters, which treats every record as a
                ' previous-layout record followed by a two-character line ending, whatever version
                ' xValidateImportFile found.
                objStream.ReadBlock(objreadbuffer, 0, objApp.PrevRecordLength + 2)
                i = 6
                strBuff = New String(objreadbuffer)

                strFieldValue = String.Empty

                ' Every dictionary row gives a field's 1-based FieldStart and its FieldLength. For
                ' example, FieldStart 10 and FieldLength 3 take Substring(9, 3), which is
                ' characters 10 to 12, trimmed.
                For Each objRowDS In objDT.Rows
                    ' A row with a blank start or stop is logged, announced in a message box and
                    ' skipped, so its FieldValue keeps whatever it held from the previous record.
                    If objRowDS.Item("FieldStart").ToString.Trim = "" Or objRowDS.Item("FieldStop").ToString.Trim = "" Then
                        Log.Write("AbstractPlus\General.ImportPreviousNAACCRVersionRecords", "Invalid Column Start and Column Stop for field " & objRowDS.Item("FieldStart").ToString, True)
                        If objRowDS.Item("FieldStart").ToString.Trim = "" And objRowDS.Item("FieldStop").ToString.Trim = "" Then
                            MessageBox.Show("Invalid Column Start and Column Stop for field " & objRowDS.Item("FieldStart").ToString)
                        Else
                            If objRowDS.Item("FieldStart").ToString.Trim = "" Then
                                MessageBox.Show("Invalid Column Start for field " & objRowDS.Item("FieldStart").ToString)
                            ElseIf objRowDS.Item("FieldStop").ToString.Trim = "" Then
                                MessageBox.Show("Invalid Column Stop for field " & objRowDS.Item("FieldStart").ToString)
                            End If
                        End If
                        Continue For
                    End If
                    '--set to show previous version values
                    strFieldValue = strBuff.Substring(CInt(objRowDS.Item("FieldStart")) - 1, CInt(objRowDS.Item("FieldLength"))).Trim
                    ' For prompt type "X", special characters in the value are replaced by spaces
                    ' before it is stored.
                    If Not IsDBNull(objRowDS.Item("FieldPromptType")) Then
                        If objRowDS.Item("FieldPromptType") = "X" Then
                            strFieldValue = ReplaceSpecialCharWithSpace(strFieldValue)
                        End If
                    End If

                    ' Once iAbstractNo is nonzero it replaces the AbsRefID read from the file. In
                    ' this loop it is only passed to SaveImportedAbstract, so any change to it
                    ' comes from that call.
                    If objRowDS.Item("FieldName") = "AbsRefID" Then
                        If iAbstractNo <> 0 Then
                            strFieldValue = CStr(iAbstractNo)
                        End If
                    End If

                    ' Single quotes are doubled, which is the SQL string-literal escape, so the
                    ' stored FieldValue is already escaped for whatever builds SQL from it.
                    objRowDS.Item("FieldValue") = strFieldValue.ToString.Replace("'", "''")
                    i = 12

                Next
                '----------------

                '------------------------
                '--save to the database
                '------------------------

                bSaved = False

                ' The whole filled dictionary table is saved as one abstract, with iStat and
                ' bOffLoad passed through unchanged.
                If objDBManager.SaveImportedAbstract(objDT, iStat, iAbstractNo, bOffLoad) = True Then
                    bSaved = True
                End If


                If bSaved = True Then
                    bSaved = False
                    iImportCount += 1
                    lblTotalImported.Text = iImportCount
                End If

                '--save to text file
                If strHasErrors.Trim <> String.Empty Then
                    If tWriter IsNot Nothing Then
                        strHasErrors.Trim.ToString()
                        tWriter.WriteLine(strHasErrors.ToString)
                        hasErrors = True
                    End If

                    i = 15
                End If

                'reset the buffer

                strHasErrors = String.Empty
                strRecord = Space(objApp.RecordLength)


                iCount += 1
                lblAbstractNo.Text = iCount
                iRecNo += 1

                ' lblTotal.Text must hold a nonzero number. For example, record 3 of 8 gives 37.5,
                ' and integer division by 1 truncates it to 37.
                AbstractPlusMDI.ProgressBar.Value = CType(((iRecNo / lblTotal.Text * 100) \ 1), Integer)
                My.Application.DoEvents()
            Loop

            ' The import log entry records the shown total, the saved count, the user's initials
            ' and the source file.
            If Not bAuditImport Then
                '--only log for priors
                objDBManager.AddImportLog(CInt(lblTotal.Text), iImportCount, g_UserInfo.Initials, txtImportFile)
            End If

            i = 16
            If tWriter IsNot Nothing Then
                tWriter.Close()
            End If

            ' When no review lines were written, the .csv is deleted so that empty logs are not
            ' kept.
            If hasErrors = False Then
                IO.File.Delete(strPathName)
            End If

            If objStream IsNot Nothing Then
                objStream.Close()
            End If

            ' Answering Yes hands the log path to OpenFile, which picks Excel or Notepad.
            If hasErrors Then
                strLogFileName = IO.Path.GetFileName(strPathName)

                Dim strMsg2 As String = My.Resources.ImportConvertMsg & vbNewLine & IO.Path.GetDirectoryName(strPathName) & " folder and can be reviewed at any time. " & vbNewLine & vbNewLine & "Filename: " & strLogFileName & vbNewLine & vbNewLine & _
                        "Would you like to review the log file now?" & vbNewLine &
                        "Click Yes to review the log file, or No to return to Abstract Plus."

                Dim dlgImportSummary As DialogResult = MessageBox.Show(strMsg2, My.Resources.ImportConvertMsgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                If dlgImportSummary = DialogResult.Yes Then
                    Call OpenFile(strPathName)
                End If
            End If

            With AbstractPlusMDI
                .tsStatus.Text = My.Resources.StatusLabelImportDone
                .ProgressBar.Visible = False
                .Cursor = Cursors.Default
            End With

            Return True
        Catch ex As Exception
            '--log this error message for developement
            Log.Write("Error in General.ImportPreviousNAACCRVersionRecords" & vbNewLine & "Trace = " & i, ex.Message, True)
            ' The user sees only a generic support message, and the detail goes to the log
            ' together with the trace value i.
            MessageBox.Show(My.Resources.ContactSupportMsg, My.Resources.ContactSupportTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Finally
            ' The Finally block repeats the closes, which is harmless after the success path has
            ' already closed both.
            If tWriter IsNot Nothing Then
                tWriter.Close()
            End If
            If objStream IsNot Nothing Then
                objStream.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' With an empty body, this function returns the default False without touching its arguments.
    ''' </summary>
    Public Function xImportPreviousNAACCRVersionRecords(ByVal strImportFileName As String, ByRef bAuditImport As Boolean, ByRef txtImportFile As String,
                                                       ByRef lblAbstractNo As Label, ByRef lblTotalImported As Label, ByRef lblTotal As Label,
                                                       Optional ByRef iStat As Integer = Nothing, Optional ByRef bOffLoad As Boolean = Nothing) As Boolean
    End Function

    ''' <summary>
    ''' Chooses a viewer by checking whether the Excel.Application\CurVer key exists under
    ''' HKEY_CLASSES_ROOT. If the key exists the file opens in Excel.exe, otherwise in Notepad.exe,
    ''' and any failure is logged and rethrown.
    ''' </summary>
    Public Sub OpenFile(ByVal fileName As String)

        Try
            '--defect #2921
            Using curVerKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("" & "\Excel.Application\CurVer", False)
                If curVerKey Is Nothing Then
                    Process.Start("Notepad.exe", fileName)
                Else
                    Process.Start("Excel.exe", fileName)
                End If
            End Using
        Catch ex As Exception
            Log.Write("Error in General.OpenFile" & vbNewLine, ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Finds the control for a field and returns its value. In audit mode the tag is prefixed with
    ''' "txt" and then "cbo"; otherwise the tag is used as the full control name. bEnabled reports
    ''' the control's Enabled state. When no control exists, bReadDB chooses between the objbuffer
    ''' value and an empty string.
    ''' </summary>
    Public Function GetAbstractValues(ByVal NAACCRNumCtlTag As String, Optional ByRef bEnabled As Boolean = True, Optional ByVal bReadDB As Boolean = False) As String

        Dim ctr As Control = Nothing
        Dim foundControls As Control() = Nothing

        Try
            '--overwrite with controls
            If g_bAudit = True Then
                '--look in textbox
                foundControls = g_pnlMain.Controls.Find("txt" & NAACCRNumCtlTag, True)
                If foundControls.Length > 0 Then
                    ctr = foundControls(0)
                Else
                    foundControls = g_pnlMain.Controls.Find("cbo" & NAACCRNumCtlTag, True)

                    If foundControls.Length > 0 Then
                        ctr = foundControls(0)
                    End If
                End If
            Else
                '--need to search for the actual control
                foundControls = g_pnlMain.Controls.Find(NAACCRNumCtlTag, True)
                If foundControls.Length > 0 Then
                    ctr = foundControls(0)
                End If
            End If

            If ctr IsNot Nothing Then
                bEnabled = ctr.Enabled

                ' The match is on the exact type name, so a subclass of RPCombobox falls through
                ' to ctr.Text. A combo box with no selection (index -1) returns an empty string.
                If ctr.GetType().FullName = GetType(RPCombobox.RPCombobox).FullName Then
                    If CType(ctr, RPCombobox.RPCombobox).SelectedIndex >= 0 Then
                        Return CStr(CType(ctr, RPCombobox.RPCombobox).SelectedItem.Value)
                    Else
                        Return String.Empty
                    End If
                Else
                    Return ctr.Text
                End If
            Else
                ' The buffer fallback needs a numeric tag, because CInt throws on anything else
                ' and the exception is rethrown to the caller.
                If bReadDB = True Then
                    bEnabled = True

                    Dim iIndex = objNAACCRDict.GetIndexByNAACCRNumber(CInt(NAACCRNumCtlTag), objbuffer)
                    Return objbuffer.Rows.Item(iIndex)("FieldValue")
                End If
                Return String.Empty
            End If

        Catch ex As Exception
            '--let's see who calls this with an invalid control
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Reads straight from objbuffer without looking for a control. The tag must convert to an
    ''' integer NAACCR item number.
    ''' </summary>
    Public Function GetAbstractValueFromBuffer(ByVal NAACCRNumCtlTag As String) As String
        Dim iIndex = objNAACCRDict.GetIndexByNAACCRNumber(CInt(NAACCRNumCtlTag), objbuffer)
        Return objbuffer.Rows.Item(iIndex)("FieldValue")

    End Function

    ''' <summary>
    ''' Enables or disables one field control, found by the same name rules as GetAbstractValues.
    ''' Masked text boxes are always set. Combo boxes are set only when they have a selection.
    ''' Buttons and other controls change only when the first four characters of item 390 fall
    ''' between 2004 and 2015.
    ''' </summary>
    Public Sub SetAbstractFieldsStatus(ByVal ControlName As String, ByVal bEnabled As Boolean)

        Dim ctr As Control = Nothing
        Dim cmdb As Button
        Dim stDX = ""

        Try

            ' Item 390 is read from its control only, with no buffer fallback, and its first four
            ' characters are kept when at least four exist. For example, "20100315" gives "2010".
            Dim strActualSchemaDxDate As String = GetAbstractValues("390", True, False)
            If strActualSchemaDxDate.Trim <> "" Then
                If strActualSchemaDxDate.Length >= 4 Then
                    stDX = strActualSchemaDxDate.Substring(0, 4)
                End If
            End If

            '--overwrite with controls
            If g_bAudit = True Then
                '--look in textbox
                Dim foundControls As Control() = g_pnlMain.Controls.Find("txt" & ControlName, True)
                If foundControls.Length > 0 Then
                    ctr = foundControls(0)
                Else
                    foundControls = g_pnlMain.Controls.Find("cbo" & ControlName, True)

                    If foundControls.Length > 0 Then
                        ctr = foundControls(0)
                    End If
                End If
            Else
                '--need to search for the actual control
                Dim foundControls As Control() = g_pnlMain.Controls.Find(ControlName, True)
                If foundControls.Length > 0 Then
                    ctr = foundControls(0)
                End If
            End If


            If ctr IsNot Nothing Then
                ' This test compares exact type names, so an RPCombobox is not a ComboBox here and
                ' is handled by the Else branch instead.
                If ctr.GetType().FullName = GetType(ComboBox).FullName Then
                    If CType(ctr, ComboBox).SelectedIndex >= 0 Then
                        CType(ctr, ComboBox).Enabled = bEnabled
                    End If
                ElseIf ctr.GetType().FullName = GetType(MaskedTextBox).FullName Then
                    CType(ctr, MaskedTextBox).Enabled = bEnabled
                ElseIf ctr.GetType().FullName = GetType(Button).FullName Then
                    cmdb = CType(ctr, Button)
                    ' A button is set only when stDX is from 2004 to 2015. For example, "2010"
                    ' applies bEnabled, while "2017" or a blank value leaves the button unchanged.
                    If stDX.Trim <> "" Then
                        If CDbl(stDX) >= 2004 And CDbl(stDX) <= 2015 Then cmdb.Enabled = bEnabled
                    ElseIf stDX.Trim <> "" Then
                        If CDbl(stDX) >= 2016 Then 'Abstract Focused Items 01.20.2016
                        End If
                    End If
                Else
                    If stDX.Trim <> "" Then
                        ' The same year rule applies to the remaining controls. CDbl throws if the
                        ' four characters are not numeric, and the error is rethrown.
                        If CDbl(stDX) >= 2004 And CDbl(stDX) <= 2015 Then
                            Dim tbox As Control = ctr
                            tbox.Enabled = bEnabled
                            ' Refresh repaints the control at once so the enabled-state change
                            ' shows without waiting for the next paint.
                            tbox.Refresh()
                        End If
                    ElseIf stDX.Trim <> "" Then
                        If CDbl(stDX) >= 2016 Then 'Abstract Focused Items 01.20.2016

                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            '--rethrow
            Throw ex
        End Try

    End Sub

#End Region

End Module
