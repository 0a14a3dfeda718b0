' Runs a one-time, in-place upgrade of the abstract database to record version 210 from a form. On
' load, Initialize reads the config file, opens the shared connections and fills the dictionary
' file names and layouts, and the app configuration, help and settings loaders fill other shared
' globals. The upgrade button starts a BackgroundWorker. Its DoWork selects each abstract whose
' NAACCRRecVer is not '210'. Abstracts diagnosed before 2018 only get a version update; later ones
' are converted through Version180 and NorthCon21, saved, and any items flagged for manual review
' are written to a review log. Worker updates reach the UI through Invoke, the completion handler
' reports the outcome, and Close starts AbstractPlus.exe and exits.
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports AbstractPlus.XMLAbstract
Imports AbstractPlus.Common

Public Class AutoConversion

    ''' <summary>
    ''' Running sum of the counts passed to MoveProgress; nothing shown reads it.
    ''' </summary>
    Dim messageCount As Integer
    ''' <summary>
    ''' Reads each abstract into a fixed-width text buffer that DoWork slices by character offset.
    ''' </summary>
    Dim DU As New DataUpgrade("210")
    ''' <summary>
    ''' Recreated on each upgrade click; the click handler checks IsBusy on it so only one
    ''' conversion runs at a time.
    ''' </summary>
    Dim bWorker As BackgroundWorker
    ''' <summary>
    ''' Set by DoWork when any review row is written, and read by the completion handler to choose
    ''' its closing messages.
    ''' </summary>
    Dim showReviewMessage As Boolean = False
    ''' <summary>
    ''' Full path of the review log, set in DoWork and used in the completion message, so it is only
    ''' meaningful after a run has started.
    ''' </summary>
    Dim strLogFileName As String
    ''' <summary>
    ''' Row count of the conversion query; MoveProgress uses it as the progress bar maximum.
    ''' </summary>
    Dim totalRecord As Integer
    ''' <summary>
    ''' When set, Initialize uses this trimmed path instead of the AccessDatabasePath config option.
    ''' </summary>
    Public Property DatabasePath As String
    ''' <summary>
    ''' When set, Initialize looks for MyConfig.cfg under this folder instead of the application
    ''' base directory.
    ''' </summary>
    Public Property ApplicationPath As String
    Public Property LogfilePath As String
    ''' <summary>
    ''' Numbers each line appended by SetText, continuing across calls.
    ''' </summary>
    Dim messageOutCount As Integer = 0

    ''' <summary>
    ''' These delegate types let the Set* methods re-invoke themselves on the UI thread when called
    ''' from the worker.
    ''' </summary>
    Private Delegate Sub SetLabelCallback(ByVal lblText As String)
    Private Delegate Sub SetTextCallback(ByVal text As String)

    Private Delegate Sub SetWriteLogCallback(ByVal [text] As String)
    Private Delegate Sub SetProgressCallback(ByVal count As Integer)
    ''' <summary>
    ''' Resets the run counters and the message box, then starts DoWork on a thread-pool thread; the
    ''' completion handler runs when DoWork returns or throws.
    ''' </summary>
    Private Sub btnUpgrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnUpgrade.Click
        Try
            ' A second click during a run returns here, so two workers never share the review log
            ' or the counters.
            If bWorker IsNot Nothing AndAlso bWorker.IsBusy Then Return
            totalRecord = 0
            txtUpgradeProgress.Text = String.Empty
            messageCount = 0

            bWorker = New BackgroundWorker()
            bWorker.WorkerSupportsCancellation = True
            bWorker.WorkerReportsProgress = True
            bWorker.WorkerReportsProgress = True
            bWorker.WorkerSupportsCancellation = True

            AddHandler bWorker.DoWork, AddressOf bWorker_DoWork
            AddHandler bWorker.RunWorkerCompleted, AddressOf bWorker_RunWorkerCompleted
            ' Returns at once; errors raised inside DoWork come back as e.Error in
            ' bWorker_RunWorkerCompleted, not to this Try block.
            bWorker.RunWorkerAsync()

        Catch ex As Exception
            ' Only failures in setting up or starting the worker are caught here.
            log.Write("AbstractPlus.Conversion\AutoConversion.btnUpgrade_Click", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Controls may only be touched from the thread that created them, so a worker-thread call is
    ''' forwarded with Invoke, which blocks until the UI thread has run the same method with the
    ''' same text.
    ''' </summary>
    Private Sub SetLabelText(ByVal lblText As String)
        If Me.lblConversionProgress.InvokeRequired Then
            Dim d As New SetLabelCallback(AddressOf SetLabelText)
            Me.Invoke(d, New Object() {lblText})
        Else
            Me.lblConversionProgress.Text = lblText
        End If
    End Sub

    ''' <summary>
    ''' Appends one numbered line to the progress text box, marshalling to the UI thread first when
    ''' needed.
    ''' </summary>
    Private Sub SetText(ByVal text As String)
        If Me.txtUpgradeProgress.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetText)
            Me.Invoke(d, New Object() {text})
        Else
            ' For example, the third message becomes a new line reading " 3", a tab, then the
            ' text.
            messageOutCount += 1
            Me.txtUpgradeProgress.Text += Environment.NewLine + " " + messageOutCount.ToString + vbTab + text
        End If
    End Sub
    Private Sub WriteConversionLog(ByVal [text] As String)
        If Me.txtUpgradeProgress.InvokeRequired Then
        Else
            log.WriteConversionLog(messageOutCount.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Marshals progress updates from the worker to the UI thread the same way SetLabelText does.
    ''' </summary>
    Private Sub SetProgress(ByVal count As Integer)
        If ProgressBar1.InvokeRequired Then
            Dim d As New SetProgressCallback(AddressOf SetProgress)
            Me.Invoke(d, New Object() {count})
        Else
            MoveProgress(count)
        End If
    End Sub

    ''' <summary>
    ''' Moves the bar to an absolute position: count is the number of rows processed so far, not an
    ''' increment.
    ''' </summary>
    Private Sub MoveProgress(ByVal count As Integer)
        ' Maximum is set before Value because Value must lie within Minimum and Maximum; with 250
        ' records and a default Maximum of 100, setting Value to 150 first would throw.
        Me.ProgressBar1.Maximum = totalRecord

        messageCount += count
        ' For example, with totalRecord 40 and count 10 the bar shows 10 of 40. Skipped pre-2018
        ' rows do not call this, but the next converted row's count catches the bar up.
        Me.ProgressBar1.Value = count
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and converts every selected abstract in AbsRefID order, writing
    ''' review rows as it goes. Any exception ends the whole run, is reported in the text box, and
    ''' is rethrown so it reaches the completion handler as e.Error.
    ''' </summary>
    Private Sub bWorker_DoWork(ByVal sender As System.Object, _
    ByVal e As System.ComponentModel.DoWorkEventArgs)

        Dim dt_Abstracts As New DataTable
        Dim cmdAbs As New OleDbCommand
        Dim daAbs As New OleDbDataAdapter
        Dim nAbsRefID As Integer
        Dim strSuccess As String
        ' A timestamp such as 20240101_093000 keeps each run's review log file name distinct.
        Dim logFileName As String = Format(Date.Now, "yyyyMMdd_HHmmss")

        Dim strReviewLogFileName As String = "DataUpgradeReview_Log_" + logFileName + ".csv"
        Dim strReivewLogString As String = String.Empty
        Dim writeReview As TextWriter = Nothing
        Dim count As Integer = 0
        Try

            ' The shared connection may already be open from earlier use, and opening an open
            ' connection throws, so its state is checked first.
            If Not GlobalVariables.dal.ConAbsPlus.State = ConnectionState.Open Then
                GlobalVariables.dal.ConAbsPlus.Open()
            End If

            ' The LEFT JOIN keeps Abstracts_2 rows that have no Abstracts match; for those,
            ' Completed and DxYear come back as DBNull.
            cmdAbs.CommandText = "SELECT Abstracts_2.AbsRefID, Abstracts.Completed, " _
                                & " LEFT(Abstracts.DxDate, 4) AS DxYear" _
                                & " FROM Abstracts_2 LEFT JOIN Abstracts On Abstracts.AbsRefID = Abstracts_2.AbsRefID " _
                                & " WHERE NAACCRRecVer <>'210' order by Abstracts_2.AbsRefID"
            daAbs.SelectCommand = cmdAbs
            cmdAbs.Connection = dal.ConAbsPlus
            daAbs.Fill(dt_Abstracts)
            ' The row count fixes the progress maximum and the "n of total" label text before any
            ' row is processed.
            totalRecord = dt_Abstracts.Rows.Count

            log.Write("", "Total number of records to convert " & totalRecord, True)
            SetText("Total number of records to convert " & totalRecord)
            SetText("Converting data ")
            ' File.Create does not create folders, so Logs\Reviewable must already exist under the
            ' current directory or the run fails here.
            Dim reviewDir As String = Path.Combine(Environment.CurrentDirectory, "Logs", "Reviewable")
            strLogFileName = Path.Combine(reviewDir, strReviewLogFileName)
            writeReview = New StreamWriter(File.Create(strLogFileName))

            ' Every column is followed by a comma and a tab, so the header ends with a separator;
            ' each data row below has an empty last value, so it ends the same way and the columns
            ' line up.
            strReivewLogString = "Record #," & vbTab _
                        & "Patient ID," & vbTab _
                        & "Sequence #," & vbTab _
                        & "Over-ride CS 20," & vbTab _
                        & "Reporting Facility," & vbTab _
                        & "Accession # Hospital," & vbTab _
                        & "Sequence # Hospital," & vbTab _
                        & "Date of Diagnosis," & vbTab _
                        & "Schema," & vbTab _
                        & "Code," & vbTab _
                        & "Review Type," & vbTab
            writeReview.WriteLine(strReivewLogString)

            ' One converter instance serves the whole run. It is initialized once with the
            ' previous and current base and user dictionary paths that
            ' InitializeNAACCRRecordlayout built, so Initialize must have run on load.
            Dim northcon As New nconv21.NorthCon21

            northcon.InitializeForRecordConversion(Common.NAACCRDictionary.BaseDictPreviousFilename,
                                                        Common.NAACCRDictionary.UserDictPreviousFilename,
                                                        Common.NAACCRDictionary.BaseDictCurrentFilename,
                                                        Common.NAACCRDictionary.UserDictCurrentFilename)
            Dim oldDictionary As New XMLExchangePlus.NAACCRDictionary
            Dim newDictionary As New XMLExchangePlus.NAACCRDictionary

            ' The row counter count drives the progress label, the progress bar, and nothing else.
            For Each objDataRow In dt_Abstracts.Rows
                count += 1
                nAbsRefID = objDataRow("absrefid")
                Dim dxyear As Integer
                ' TryParse leaves dxyear at 0 when DxYear is empty or not numeric, so such rows
                ' take the pre-2018 branch. For example, "20170315" gives 2017 and is only
                ' version-updated, while "20190101" gives 2019 and is converted.
                Integer.TryParse(objDataRow("DxYear").ToString(), dxyear)

                ' Abstracts diagnosed before 2018 are not run through the converter; only their
                ' version is updated, and the progress bar is not advanced for them.
                If dxyear < 2018 Then
                    log.Write("", "Since Dx Year is < 2018 (i.e. " & dxyear & ") NorthCon Conversion is not required", True)
                    ' Only the stored version is updated here; the abstract's fields are left as
                    ' they are.
                    GlobalVariables.dal.UpdateNAACCRVersion(nAbsRefID)
                    SetText("Converted Abstract ID " & nAbsRefID)
                Else
                    ' Column 0 is AbsRefID. The returned string is the abstract as a fixed-width
                    ' record, and every Substring below reads from it at fixed offsets.
                    strSuccess = Me.DU.ReadAbstractIntoBuffer(objDataRow(0).ToString)
                    ' CInt throws on DBNull, so a row with no matching Abstracts record ends the
                    ' run here.
                    Dim intAbsCompleted As Integer = CInt(objDataRow("Completed"))

                    ' LayoutName and MetaFileName must already hold the values set by
                    ' InitializeNAACCRRecordlayout when this layout is built.
                    Dim layout As New Version180("180", AbstractPlus.Common.NAACCRDictionary.LayoutName, AbstractPlus.Common.NAACCRDictionary.MetaFileName)
                    Debug.WriteLine("Last Name " & strSuccess.Substring(4048, 40))
                    Debug.WriteLine("First Name" & strSuccess.Substring(4088, 40))
                    Debug.WriteLine("SSN       " & strSuccess.Substring(4327, 9))

                    For Each kvp As KeyValuePair(Of String, XMLExchangePlus.NAACCRItem) In newDictionary._dictionaryItems
                        kvp.Value.Selected = True
                    Next

                    ' Substring throws ArgumentOutOfRangeException if the buffer is shorter than
                    ' an offset plus its length, which aborts the whole run.
                    Dim strItem0 As String = strSuccess.Substring(0, 1)
                    Application.DoEvents()
                    strItem0 = strSuccess.Substring(0, 1)
                    Dim strItem01 As String = strSuccess.Substring(1, 1)
                    Dim strItem66 As String = strSuccess.Substring(29, 10)
                    Dim Schemaid As String = strSuccess.Substring(755, 3)
                    ' This buffer-derived ID is shown in the label and used as the save key, while
                    ' the row's nAbsRefID is used in the log and review rows.
                    Dim AbsId As String = strSuccess.Substring(604, 10)
                    SetLabelText("Converting " & CStr(count) & " of " & CStr(totalRecord) & " [Abs Ref ID: " & AbsId & "]")
                    Dim dt_ReviewSchema As New DataTable
                    ' The control table is fetched again for each abstract and passed to the save
                    ' call below.
                    controlTable = dal.GetControlTable(Common.NAACCRDictionary.ControlTableName)

                    ' Returns the converted abstract keyed by item number. During the call the
                    ' converter collects the review messages read just below.
                    Dim target180abstract As Dictionary(Of Integer, XMLExchangePlus.NAACCRItem) = layout.ConvertFromV180ToV210(strSuccess, northcon)
                    Debug.WriteLine("Last Name  " & target180abstract.Item(2230).DataValue)
                    Debug.WriteLine("First Name " & target180abstract.Item(2240).DataValue)
                    Debug.WriteLine("SSN        " & target180abstract.Item(2320).DataValue)

                    Debug.WriteLine(target180abstract.Item(50).DataValue)
                    Debug.WriteLine(target180abstract.Item(2156).DataValue)
                    Debug.WriteLine(target180abstract.Item(2157).DataValue)
                    Debug.WriteLine(target180abstract.Item(2158).DataValue)
                    Debug.WriteLine(target180abstract.Item(2159).DataValue)
                    ' The converted abstract's item 50 is set to "210", the same version string
                    ' the selection query and DataUpgrade use, before it is saved.
                    target180abstract(50).DataValue = "210"

                    ' Each item the converter could not carry over whole ("item: reason") is a row of
                    ' the review log, and the completion message then points to the log.
                    For Each review As String In northcon.ManualReview
                        ' The message is split at the first ": " only. "A: b: c" gives code "A"
                        ' and reason "b: c". A message with no ": " gives one part, so both the
                        ' code and reason columns get the whole text.
                        Dim parts As String() = review.Split(New String() {": "}, 2, StringSplitOptions.None)
                        ' The eight ReviewValue calls fill the header columns from Patient ID
                        ' through Schema in order, and ReviewValue writes an empty cell for any
                        ' item the converted abstract lacks.
                        writeReview.WriteLine(String.Join("," & vbTab, New String() {CStr(nAbsRefID),
                            ReviewValue(target180abstract, 20), ReviewValue(target180abstract, 380),
                            ReviewValue(target180abstract, 3769), ReviewValue(target180abstract, 540),
                            ReviewValue(target180abstract, 550), ReviewValue(target180abstract, 560),
                            ReviewValue(target180abstract, 390), ReviewValue(target180abstract, 3800),
                            parts(0), parts(parts.Length - 1), ""}))
                        showReviewMessage = True
                    Next
                    ' Review messages are cleared after each abstract so they are not written
                    ' again under the next abstract's ID.
                    northcon.ClearManualReview()

                    Dim strTempString As Integer
                    ' Saves the converted items under the buffer-derived AbsId.
                    GlobalVariables.dal.UpdateV210Abstract(AbsId, target180abstract, controlTable, strTempString, True)

                    log.Write("", "Converted Abstract ID " & nAbsRefID, True)
                    SetText("Converted Abstract ID " & nAbsRefID)
                    ' Passes the absolute row number, which MoveProgress uses as the bar position.
                    SetProgress(count)
                End If
            Next

            ' Closes the writer, which flushes buffered review rows to disk, once the loop has
            ' finished.
            writeReview.Dispose()
        Catch ex As Exception
            ' The message goes to the text box before the rethrow, so the user sees the cause even
            ' though the completion handler shows its own dialog.
            SetText("Found problem while converting " & vbNewLine & ex.Message)

            Throw ex
        Finally
            ' Closes the review log on the error path as well; on success the writer has already
            ' been closed above.
            If writeReview IsNot Nothing Then writeReview.Dispose()
            cmdAbs.Dispose()
            daAbs.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns an item's DataValue, or an empty string when the item number is not a key, so review
    ''' rows never throw KeyNotFoundException.
    ''' </summary>
    Private Shared Function ReviewValue(items As Dictionary(Of Integer, XMLExchangePlus.NAACCRItem), itemNumber As Integer) As String
        Return If(items.ContainsKey(itemNumber), items(itemNumber).DataValue, "")
    End Function

    ''' <summary>
    ''' The BackgroundWorker raises this on the form's UI thread after DoWork returns or throws.
    ''' </summary>
    Private Sub bWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Dim msgBox As String

        ' e.Error holds the exception rethrown by DoWork; when it is set, the result must not be
        ' read and only the failure is shown.
        If (Not (e.Error) Is Nothing) Then

            MessageBox.Show("Problem occurred while converting." & vbNewLine & e.Error.Message)

        ElseIf e.Cancelled Then

            MessageBox.Show("Conversion canceled by user.")

        Else

            ' When any review row was written, the text box adds a line pointing to the review log
            ' before the close instruction.
            If showReviewMessage Then
                msgBox = "Conversion completed successfully!" & vbNewLine & _
                                       " Please check review log located at  " & vbNewLine & strLogFileName & vbNewLine & _
                                       " Click OK"
                SetText("Conversion completed successfully!")
                SetText("Please check review log located at  ")
                SetText("Click Close to close this window")
            Else
                SetText("Conversion completed successfully!")
                SetText("Click Close to close this window")

            End If
            ' The same completion dialog appears whether or not review rows were written.
            MessageBox.Show("NAACCR version conversion completed.",
                                "NAACCR Version Conversion of Abstracts Data",
                                MessageBoxButtons.OK)

        End If
    End Sub
    Private Sub buttonCancel_Click(ByVal sender As Object, _
       ByVal e As System.ComponentModel.CancelEventArgs)

        If bWorker.WorkerSupportsCancellation Then
            bWorker.CancelAsync()
        End If
    End Sub
    ''' <summary>
    ''' Opens a file with the program registered under the CurVer class key when that key exists,
    ''' and with Notepad when it does not. Failures are logged and rethrown to the caller.
    ''' </summary>
    Public Sub OpenFile(ByVal fileName As String)

        Try
            Dim regKey As RegistryKey = Nothing
            ' Only the key's presence is tested; the key is opened read-only and closed again
            ' without its value being read.
            regKey = Registry.ClassesRoot.OpenSubKey("\Excel.Application\CurVer", False)
            If regKey Is Nothing Then
                ' then open file in notepad
                Process.Start("Notepad.exe", fileName)
            Else
                ' open in Excel
                regKey.Close()
                Process.Start("Excel.exe", fileName)
            End If
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\AutoConversion.OpenFile", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Asks the user for a folder and passes the database path, that folder and the file name
    ''' Absplus.mdb to DataBackup. It returns True once the backup call returns, False if the dialog
    ''' is dismissed, and logs and rethrows any error.
    ''' </summary>
    Public Function BackupData() As Boolean

        Dim dBackup As New DataBackup()
        Dim f As New FolderBrowserDialog

        Dim saveDir As String
        Dim res As New DialogResult
        Try


            f.Description = "Choose a folder to keep backed up database"
            ' The folder dialog opens at the user's Documents folder.
            f.RootFolder = Environment.SpecialFolder.Personal
            res = f.ShowDialog()
            If res = DialogResult.OK Then

                saveDir = f.SelectedPath
                SetText("Backing up AbsPlus.mdb")
                dBackup.BackupDatabase(GlobalVariables.g_AccessDatabasePath, saveDir, "Absplus.mdb")

                Return True
            Else


                ' A dismissed dialog is not an error; the caller gets False and no backup is made.
                Return False
            End If

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\AutoConversion.BackupData", ex.Message, True)
            Throw ex

        End Try
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Prepares the form before any upgrade can start. It closes other running AbstractPlus
    ''' instances, runs Initialize, then loads the configuration, the help files and the app
    ''' settings, in that order. Setting up here means DoWork can later rely on the shared
    ''' connections and dictionary names.
    ''' </summary>
    Private Sub Autoupgrade_Load(sender As Object, e As EventArgs) Handles Me.Load

        log.Write("AbstractPlus.Conversion\AutoConversion.Autoupgrade_Load", "Line 411", True)
        Dim success As Boolean

        Dim objApp As New AbstractPlus.Utility.App
        Try
            Me.rtbConversionInfo.Text = _
                "This is a special, one-time upgrade of your abstract Plus software and database to NAACCR V210 standards and codes. No un-installation or re-installation will be necessary.  Upon completion of the upgrade" & Environment.NewLine & _
                    "Your database will be forward-converted to NAACCR V210 " & Environment.NewLine & _
                    "Any revisions specified by the central registry to which you report will be implemented for your customized version of Abstract Plus, including:" & Environment.NewLine & _
                        "1. System Preferences " & Environment.NewLine & _
                        "2. Display Types and EDITS Sets" & Environment.NewLine & _
                        "3. Reporting Facility and/or Doctor Code Tables" & Environment.NewLine & _
                        "4. Any new or revised state-specific fields" & Environment.NewLine
            ' Other running instances are closed before the database is touched, so the upgrade
            ' does not share the database files with them.
            objApp.CloseOpenedInstances("AbstractPlus")
            log.Write("AbstractPlus.Conversion\AutoConversion.Autoupgrade_Load", "Initializing", True)
            ' Initialize returns True or throws, so a failure normally ends in the Catch below and
            ' not at this message.
            If (Not Initialize()) Then

                MessageBox.Show("Found issue with Initializing", "Initializing ", MessageBoxButtons.OK)

                Return
            End If

            log.Write("AbstractPlus.Conversion\AutoConversion.Autoupgrade_Load", "Loading all application configuration", True)
            ' LoadAppConfiguration shows its own error dialog and returns False instead of
            ' throwing.
            success = LoadAppConfiguration()

            If success = True Then

                ' The help file paths depend on g_objAppConfig.HelpFilePath, so help information
                ' is loaded only after the configuration loaded successfully.
                GlobalVariables.logFile = Path.Combine(GlobalVariables.g_objAppConfig.LogFilePath, "Autoupgrade_Log.txt")
                success = LoadHelpFileInfo()
            End If
            ' success is reassigned here, and LoadAppSettings either returns True or throws into
            ' the Catch below.
            success = LoadAppSettings()


            ' When this test fails, the user is told and the application exits.
            If success = False Then

                MessageBox.Show("Could not initialize successfully. " & vbNewLine & "Program will close upon clicking OK", "Initializing configuration", MessageBoxButtons.OK)

                Application.Exit()

            End If
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\AutoConversion.Autoupgrade_Load", ex.Message, True)
            MessageBox.Show("Problem found in Load" & vbNewLine & ex.Message, "Auto-upgrade", MessageBoxButtons.OK)
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Copies the first row of the app configuration table into g_objAppConfig. Any parse error or
    ''' an empty table is caught, logged and shown, and False is returned.
    ''' </summary>
    Private Function LoadAppConfiguration() As Boolean
        Dim dbFilename As String = "AbsPlus.mdb"
        Dim absPlusDBFilename As String = Path.Combine(g_AccessDatabasePath, dbFilename)
        Dim appConfiguration As New Utility.AppConfigDAO
        Dim dtAppConfig As DataTable = Nothing
        Try
            log.Write("AbstractPlus.Conversion\AutoConversion.Autoupgrade_Load", "Reading configuration setting", True)
            appConfiguration.DatabasePath = g_AccessDatabasePath.ToString

            dtAppConfig = dal.GetAppConfig()

            ' An empty LastUpdateChecked is treated as "checked now" instead of being parsed.
            If dtAppConfig.Rows(0)("LastUpdateChecked").ToString().Length > 0 Then

                g_objAppConfig.LastUpdateChecked = DateTime.Parse(dtAppConfig.Rows(0)("LastUpdateChecked").ToString)
            Else

                g_objAppConfig.LastUpdateChecked = DateTime.Now
            End If
            g_objAppConfig.AuditDatabasePath = dtAppConfig.Rows(0)("AuditDatabasePath").ToString
            ' Boolean.Parse and Integer.Parse throw FormatException on empty or malformed text,
            ' which is reported through the Catch below.
            g_objAppConfig.EnableAutoApplicationUpdate = Boolean.Parse(dtAppConfig.Rows(0)("EnableAutoApplicationUpdate").ToString)
            g_objAppConfig.AutoupdateCheckInterval = Integer.Parse(dtAppConfig.Rows(0)("AutoupdateCheckInterval").ToString)
            g_objAppConfig.ExportPath = dtAppConfig.Rows(0)("ExportPath").ToString
            g_objAppConfig.ImportPath = dtAppConfig.Rows(0)("ImportPath").ToString
            g_objAppConfig.AuditDatabasePath = dtAppConfig.Rows(0)("AuditDatabasePath").ToString
            g_objAppConfig.ReportTempaltePath = dtAppConfig.Rows(0)("ReportTempaltePath").ToString
            g_objAppConfig.DataBaseBackupPath = dtAppConfig.Rows(0)("DataBaseBackupPath").ToString
            g_objAppConfig.HematopoieticDataBasePath = dtAppConfig.Rows(0)("HematopoieticDataBasePath").ToString
            g_objAppConfig.HelpFilePath = dtAppConfig.Rows(0)("HelpFilePath").ToString
            g_objAppConfig.LogFilePath = dtAppConfig.Rows(0)("LogFilePath").ToString
            g_objAppConfig.ReleaseMode = dtAppConfig.Rows(0)("ReleaseMode").ToString
            g_objAppConfig.AutoupdateMethod = Integer.Parse(dtAppConfig.Rows(0)("AutoupdateMethod").ToString)
            g_objAppConfig.OfflineUpdatePackageLocation = dtAppConfig.Rows(0)("OfflineUpdatePackageLocation").ToString

            Return True
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\AutoConversion.LoadAppConfiguration", ex.Message, True)
            MessageBox.Show("Problem occurred in Autoupgrde.LoadAppConfiguration" + Environment.NewLine + ex.Message, "Auto-update", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Loads g_objApp from the database. It returns True or logs and rethrows, so callers never see
    ''' False.
    ''' </summary>
    Private Function LoadAppSettings() As Boolean
        Try
            g_objApp = dal.GetAppSetting()
            Return True

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\AutoConversion.LoadAppSettings", ex.Message, True)
            Throw ex


        End Try
    End Function

    ''' <summary>
    ''' Copies the first row of the help file configuration into g_objHelpFile and points the
    ''' context help provider at the context-sensitive help file. It returns False after showing a
    ''' message on any error.
    ''' </summary>
    Public Function LoadHelpFileInfo() As Boolean

        Dim dtHelp As New DataTable

        Try
            Dim masterDBFilename As String = Path.Combine(g_AccessDatabasePath, "Master.mdb")
            Dim _appHelpfileConfiguration As New Utility.HelpFileDAO

            dtHelp = dal.GetHelpFileConfiguration
            g_objHelpFile.ContextSensitiveHelp = dtHelp.Rows(0)("ContextSensitiveHelp").ToString
            g_objHelpFile.LocalDataDictionary = dtHelp.Rows(0)("LocalDataDictionary").ToString
            g_objHelpFile.MainHelp = dtHelp.Rows(0)("MainHelp").ToString
            g_objHelpFile.NAACCRDataDictionary = dtHelp.Rows(0)("NAACCRDataDictionary").ToString
            g_objHelpFile.ReportHelp = dtHelp.Rows(0)("ReportHelp").ToString

            ' For example, HelpFilePath "Help" and ContextSensitiveHelp "ctx.chm" give
            ' "Help\ctx.chm".
            g_ghpContextSensitiveHelpProvider.HelpNamespace = Path.Combine(g_objAppConfig.HelpFilePath, g_objHelpFile.ContextSensitiveHelp)
            Return True
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\AutoConversion.LoadHelpFileInfo", "Problem occurred in Autoupdate.LoadHelpFileInfo " + ex.Message, True)
            MessageBox.Show("Problem occurred in Autoupdate.LoadHelpFileInfo" + Environment.NewLine + ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Starts AbstractPlus.exe from the current directory and waits until it is ready for input
    ''' before this application exits. Any failure is shown and this application stays open.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Dim p As New ProcessStartInfo
        Try

            p.FileName = System.IO.Path.Combine(Environment.CurrentDirectory, "AbstractPlus.exe")
            p.WindowStyle = ProcessWindowStyle.Normal
            Dim proc As Process = Process.Start(p)

            ' WaitForInputIdle throws InvalidOperationException for a process without a message
            ' loop; that is caught below, and this application then stays open.
            proc.WaitForInputIdle()
            Application.Exit()

        Catch ex1 As Exception
            MessageBox.Show(ex1.Message, "Starting Abstract Plus", MessageBoxButtons.OK)

        End Try
    End Sub

    ''' <summary>
    ''' Sets up everything the conversion depends on: config file, log folder, shared connections,
    ''' database path, dictionary file names, the current and previous dictionaries, preferences and
    ''' the record layout. It returns True or logs and rethrows.
    ''' </summary>
    Public Function Initialize() As Boolean
        Dim strConfigFilePath As String
        Dim dtPreference As New DataTable
        Dim dtNAACCRParameters As New DataTable("NAACCRParameters")
        Try

            ' With ApplicationPath set, the shared configFilePath is used; otherwise the local
            ' path beside the executable is built, and the test below picks whichever is
            ' available.
            If Not ApplicationPath = Nothing Then
                configFilePath = Path.Combine(ApplicationPath.Trim(), "MyConfig.cfg")
            Else
                strConfigFilePath = Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "MyConfig.cfg")
            End If

            If configFilePath.Trim() <> "" Then
                MyConfig.Initialize(configFilePath)
            Else
                MyConfig.Initialize(strConfigFilePath)
            End If

            ' A blank LogFilePath option falls back to a Logs folder beside the executable.
            If MyConfig.GetOption("LogFilePath").Trim <> "" Then
                logRootFolder = MyConfig.GetOption("LogFilePath")
            Else
                logRootFolder = Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "Logs")
            End If

            ' The shared data access layer takes each connection from one new DBConnection; DoWork
            ' later opens ConAbsPlus on demand.
            dbConn = New DBConnection()
            dal.ConAbsPlus = dbConn.AbsPlus
            dal.ConCustom = dbConn.Custom
            dal.ConMaster = dbConn.Master
            dal.ConLocal = dbConn.Local

            ' An explicit DatabasePath property takes precedence over the AccessDatabasePath
            ' config option.
            If Not DatabasePath = Nothing Then

                g_AccessDatabasePath = DatabasePath.Trim()
            Else
                g_AccessDatabasePath = MyConfig.GetOption("AccessDatabasePath").ToString
            End If

            ' Parameter set 1 holds the current version's settings and set 2 the previous
            ' version's. Rows(0) throws if a set has no row.
            dtNAACCRParameters = dal.GetNAACCRParameters(1)
            Common.NAACCRDictionary.LayoutName = dtNAACCRParameters.Rows(0)("NAACCRDATAEXCHG").ToString
            Common.NAACCRDictionary.MetaFileName = dtNAACCRParameters.Rows(0)("NAACCRMETAFILE").ToString
            Common.NAACCRDictionary.ControlTableName = dtNAACCRParameters.Rows(0)("ControlTableName").ToString
            Common.NAACCRDictionary.BaseDictCurrentFilename = dtNAACCRParameters.Rows(0)("BaseDictionary").ToString
            Common.NAACCRDictionary.UserDictCurrentFilename = dtNAACCRParameters.Rows(0)("UserDictionary").ToString
            Common.NAACCRDictionary.RegistryPlusDictionaryFilename = dtNAACCRParameters.Rows(0)("RegistryPlusDictionary").ToString

            ' Only the previous base and user dictionary names are taken from set 2 here;
            ' InitializeNAACCRRecordlayout later replaces them with full paths.
            dtNAACCRParameters = dal.GetNAACCRParameters(2)
            Common.NAACCRDictionary.BaseDictPreviousFilename = dtNAACCRParameters.Rows(0)("BaseDictionary").ToString
            Common.NAACCRDictionary.UserDictPreviousFilename = dtNAACCRParameters.Rows(0)("UserDictionary").ToString

            objDictionary_Current = dal.GetDictionary(Common.NAACCRDictionary.ControlTableName)
            objDictionary_Prev = dal.GetDictionary(PrevControlTableName)

            dtPreference = dal.GetPreferences()
            ' CInt throws on an empty or non-numeric CSCalculation, which ends Initialize through
            ' the Catch below.
            g_iCSCalculation = CInt(dtPreference.Rows(0)("CSCalculation").ToString)
            ' Runs last because it overwrites several of the dictionary names set above with full
            ' paths and builds the layout objects that DoWork uses.
            InitializeNAACCRRecordlayout()
            Return True

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\AutoConversion.Initialize", ex.Message, True)
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Appends one line of the form "date  |  module   |  message" to the given file, which
    ''' StreamWriter in append mode creates if needed. Empty or null messages are skipped; write
    ''' errors are logged and rethrown.
    ''' </summary>
    Public Sub ConversionlogWrite(ByVal moduleName As String, ByVal MessageString As String, _
                        ByVal LogfileFullpath As String)

        Dim strInstance As StringBuilder = New StringBuilder()

        If String.IsNullOrEmpty(MessageString) = True Then
            Return
        End If
        Try
            ' The writer is opened and closed for each call, so every line reaches disk before the
            ' method returns.
            Using s_write_log = New StreamWriter(LogfileFullpath, True)
                strInstance.Append(CStr(Date.Now) + "  |  " & moduleName + "   |  " + MessageString)
                s_write_log.WriteLine(strInstance.ToString())
            End Using
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\AutoConversion.ConversionlogWrite", ex.Message, True)
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Replaces the dictionary names with full paths under Data_Dictionary, the metafile under
    ''' EDITS, and the version numbers. It then builds the control table, layout and edit helper
    ''' from them. Any failure is shown with the last log text and rethrown.
    ''' </summary>
    Public Function InitializeNAACCRRecordlayout() As Boolean
        '---------------------------------------------------------------------------------------------------
        'Purpose:       Read the current and previous layout information table for NAACCR version and dictionary
        'Called from:   Initialize
        'Calls:         log.write
        '               
        'PARAMETERS:    None
        'RETURNS:       Boolean    True    SUCCESS
        '                          False   FAILURE
        '
        '---------------------------------------------------------------------------------------------------
        Dim str_Logger As String = String.Empty
        Dim editsFilePath As String
        Dim staticTable As DataTable
        Try
            log.Write("AbstractPlus.Conversion\AutoConversion.InitializeNAACCRRecordlayout", "Loading NAACCR Parameters", True)

            Dim dtNAACCRParameters As DataTable = dal.GetNAACCRParameters(1)
            Dim dtNAACCRPrevParameters As DataTable = dal.GetNAACCRParameters(2)
            log.Write("AbstractPlus.Conversion\AutoConversion.InitializeNAACCRRecordlayout", "Loading Dictionaries", True)

            Dim DataDictionaryFolder As String = Path.Combine(Environment.CurrentDirectory, "Data_Dictionary")

            Common.NAACCRDictionary.ControlTableName = dtNAACCRParameters.Rows(0)("controltablename")
            Common.NAACCRDictionary.LayoutName = dtNAACCRParameters.Rows(0)("NAACCRDATAEXCHG")
            ' MetaFileName is rooted at the current directory's EDITS folder, while the EditHelper
            ' below is built from g_ApplicationPath's Edits folder.
            Common.NAACCRDictionary.MetaFileName = Path.Combine(Environment.CurrentDirectory, "EDITS", dtNAACCRParameters.Rows(0)("NAACCRMETAFILE"))
            Common.NAACCRDictionary.NAACCRVersionCurrent = dtNAACCRParameters.Rows(0)("iNAACCRVersion")
            Common.NAACCRDictionary.BaseDictCurrentFilename =
                Path.Combine(DataDictionaryFolder, dtNAACCRParameters.Rows(0)("BaseDictionary"))

            ' A DBNull dictionary column becomes an empty name because Path.Combine cannot take
            ' DBNull; the same check is applied to each optional dictionary column below.
            If dtNAACCRParameters.Rows(0)("UserDictionary") Is DBNull.Value Then
                Common.NAACCRDictionary.UserDictCurrentFilename = ""
            Else
                Common.NAACCRDictionary.UserDictCurrentFilename = Path.Combine(DataDictionaryFolder,
                        dtNAACCRParameters.Rows(0)("UserDictionary"))
            End If

            If dtNAACCRParameters.Rows(0)("RegistryPlusDictionary") Is DBNull.Value Then
                Common.NAACCRDictionary.RegistryPlusDictionaryFilename = ""
            Else
                Common.NAACCRDictionary.RegistryPlusDictionaryFilename =
                    Path.Combine(DataDictionaryFolder, dtNAACCRParameters.Rows(0)("RegistryPlusDictionary"))
            End If

            ' NAACCRVersionPrevious comes from parameter set 2.
            Common.NAACCRDictionary.NAACCRVersionPrevious = dtNAACCRPrevParameters.Rows(0)("iNAACCRVersion")
            ' The previous-version base dictionary is also resolved under Data_Dictionary; DoWork
            ' passes it to the converter as the source dictionary.
            Common.NAACCRDictionary.BaseDictPreviousFilename =
                Path.Combine(DataDictionaryFolder, dtNAACCRPrevParameters.Rows(0)("BaseDictionary"))

            If dtNAACCRPrevParameters.Rows(0)("UserDictionary") Is DBNull.Value Then
                Common.NAACCRDictionary.UserDictPreviousFilename = ""
            Else
                Common.NAACCRDictionary.UserDictPreviousFilename =
                    Path.Combine(DataDictionaryFolder, dtNAACCRPrevParameters.Rows(0)("UserDictionary"))
            End If
            If dtNAACCRParameters.Rows(0)("RegistryPlusDictionary") Is DBNull.Value Then
                Common.NAACCRDictionary.RegistryPlusDictionaryFilename = ""
            Else
                Common.NAACCRDictionary.RegistryPlusDictionaryFilename =
                    Path.Combine(DataDictionaryFolder, dtNAACCRParameters.Rows(0)("RegistryPlusDictionary"))
            End If
            Dim dtStaticLayout As New DataTable

            Dim DefaultDisplayID As Integer = Common.Preference.GetDefaultDisplayID()

            ' The control table is built from the fixed NCCRV210 dictionary for the default
            ' display, whatever the current control table name is.
            dtStaticLayout = GlobalVariables.dal.GetDictionary("NCCRV210", DefaultDisplayID, "")
            controlTable = Common.NAACCRDictionary.GetNAACCRDictionary(dtStaticLayout)

            dtLayout = dal.GetDictionary(Common.NAACCRDictionary.ControlTableName, "")

            log.Write("AbstractPlus.Conversion\AutoConversion.InitializeNAACCRRecordlayout", "Loading NAACCRLayout", True)
            ' The layout manager is built from a second query of the current control table,
            ' separate from the dtLayout fetched just above.
            dictNAACCRLayout = New AbstractPlus.NAACCRLayout.LayoutManager(dal.GetDictionary(Common.NAACCRDictionary.ControlTableName, "")).Layout


            ' The metafile path and data exchange name are logged before the EditHelper is
            ' created, so the error dialog below can show them if creation fails.
            str_Logger = String.Format("{0}\Edits\{1}", g_ApplicationPath, dtNAACCRParameters.Rows(0)("NAACCRMetafile")) & _
                                vbNewLine & "NAACCR Data Exchg " & dtNAACCRParameters.Rows(0)("NAACCRDataExchg")
            log.Write("AbstractPlus.Conversion\AutoConversion", str_Logger, True)


            objEditHelper = New EditHelper.EditHelper(String.Format("{0}\Edits\{1}", g_ApplicationPath, dtNAACCRParameters.Rows(0)("NAACCRMetafile")), dtNAACCRParameters.Rows(0)("NAACCRDataExchg"))
            str_Logger = "Instantiated EditHelper.EditHelper | " & _
                        "NAACCRMetafile: " & String.Format("{0}\Edits\{1}", g_ApplicationPath, dtNAACCRParameters.Rows(0)("NAACCRMetafile")) & _
                        "  |  " & _
                        "NAACCRDataExchg: " & dtNAACCRParameters.Rows(0)("NAACCRDataExchg")

            log.Write("AbstractPlus.Conversion\AutoConversion.InitializeNAACCRRecordlayout", str_Logger, True)
            Return True

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\AutoConversion.InitializeNAACCRRecordlayout", ex.Message, True)
            MessageBox.Show("Problem occurred in InitializeNAACCRRecordlayout" + vbNewLine + str_Logger + vbNewLine + ex.Message, "Auto Conversion Loading", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Rethrows to Initialize, which logs it again and rethrows it to the form load
            ' handler.
            Throw ex

        End Try

    End Function
End Class
