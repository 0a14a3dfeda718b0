' Runs the application's start-up sequence from the splash form's Load event and publishes the
' results into shared global state. SplashScreen_Load calls the helpers in a fixed order and
' carries a Boolean that skips later steps once one fails. The order is: folders and the log file,
' MyConfig settings, connection strings and database-file checks, customization and handler
' objects, the AppConfiguration row, the NAACCR layout and EditHelper, help-file names, and copy
' mappings. Each helper writes globals (objAppConfig, objDBManager, objDisplayHandler,
' dictNAACCRLayout and the g_ variables) that later helpers read, so reordering the calls breaks
' those dependencies. After the steps succeed it may start the auto-updater and exit; on failure
' it shows an error and exits.
Imports System.IO
Imports AbstractPlus.Common
Imports AbstractPlus.DAL
Imports AbstractPlus.NAACCRLayout
Imports AbstractPlus.EditHelper
Imports AbstractPlus.BLL
Imports NAACCRDictionary = AbstractPlus.Common.NAACCRDictionary
Imports AbstractPlus.Logger


''' <summary>
''' NotInheritable, so no derived form can change the start-up order driven by SplashScreen_Load.
''' </summary>
Public NotInheritable Class Splash
    ''' <summary>
    ''' Created with the form, before PrepareConnectionStrings has set the global connection
    ''' strings; its AbsPlus, Custom, Master and Local members are first read in
    ''' LoadingConnectionObject, which runs after that step.
    ''' </summary>
    Dim dbConnection As New DBConnection

    ''' <summary>
    ''' Confirm exit when splash screen has been closed
    ''' Release all resources
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    '''<remarks></remarks>
    Private Sub Splash_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Releases the form's resources once it has closed, then moves focus to the default
        ' AbstractPlusMDI instance.
        MyBase.Dispose()
        AbstractPlusMDI.Focus()
    End Sub


    ''' <summary>
    ''' Prepare Log and Temp folder
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrepareTempFolder()
        Try
            ' A blank or whitespace LogFilePath option makes CriticalFolder create the log folder
            ' under the working directory; a non-blank value is stored in FileFolderPath as given
            ' and is not created here.
            If (MyConfig.GetOption("LogFilePath").Trim.Length = 0) Then
                CriticalFolder.CreateLogFolder(Environment.CurrentDirectory)
            Else
                FileFolderPath.LogFolderPath = MyConfig.GetOption("LogFilePath")
            End If

            If (MyConfig.GetOption("TempFolderPath").Trim.Length = 0) Then
                CriticalFolder.CreateTempFolder(Environment.CurrentDirectory)
            Else
                FileFolderPath.TempFolderPath = MyConfig.GetOption("TempFolderPath")
            End If
        Catch ex As Exception
            ' Failures are only reported; the method returns normally and SplashScreen_Load
            ' continues, because it does not check any result from this step.
            MessageBox.Show("AbstractPlus\Splash.PrepareTempFolder" & Environment.NewLine & ex.Message, "Preparing Temp Folder", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Prepare Log file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrepareLogFile()
        ' The default location depends on g_MyDocSystemLogFolder, which PrepareFolder creates
        ' before this method runs.
        Dim strSystemLogFile As String = Path.Combine(GlobalVariables.g_MyDocSystemLogFolder, "AbstractPlus_System_Log.txt")

        Try
            If (MyConfig.GetOption("LogFilePath").Trim.Length = 0) Then
                Log.LogFilePath = strSystemLogFile
            Else
                ' A configured root adds a System subfolder, so a LogFilePath of D:\APLogs gives
                ' D:\APLogs\System\AbstractPlus_System_Log.txt.
                Log.LogFilePath = Path.Combine((MyConfig.GetOption("LogFilePath")), "System", "AbstractPlus_System_Log.txt")
            End If

            ' With an empty LogFilePath the default system log file is used, and its folder is
            ' created if it does not exist.
            If (Not Directory.Exists(Path.GetDirectoryName(Log.LogFilePath))) Then
                Directory.CreateDirectory(Path.GetDirectoryName(Log.LogFilePath))
            End If

            ' Reset runs only after the folder for Log.LogFilePath is known to exist.
            Log.Reset()

            Log.Write("Abstract_Plus\Dev\AbstractPlus\Splash", "Loading Splash Screen", True)

        Catch ex As Exception
            ' Errors are shown but swallowed, so start-up continues even when the log file could
            ' not be prepared.
            MessageBox.Show("AbstractPlus\Splash.PrepareLogFile" & Environment.NewLine & ex.Message, "Preparing Log file", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub DisplayApplicationInfo()
        Try
            ' An empty assembly Title falls back to the assembly name without its extension.
            If (My.Application.Info.Title <> String.Empty) Then
                ApplicationTitle.Text = My.Application.Info.Title
            Else
                ApplicationTitle.Text = Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
            End If

            ' Format the version information using the text set in the Version control at design time as the format string.
            Version.Text = System.String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)

            g_strVendor = "AP " & Version.Text
            Company.Text = My.Application.Info.CompanyName
            Trademark.Text = My.Application.Info.Trademark

            Log.Write("AbstractPlus\Splash.DisplayApplicationInfo", "Application Version " & Version.Text, True)
        Catch ex As Exception
            Log.Write("AbstractPlus\Splash.DisplayApplicationInfo ", ex.Message, True)
            ' The rethrown exception reaches the outer catch in SplashScreen_Load, which logs it
            ' and exits the application.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Form loading steps:
    ''' 1. Prepare Log Folder
    ''' 2. Prepare Log File
    ''' 3. Prepare App Configuration from MyConfig.cfg file
    ''' 4. Prepare Connecton Strings
    ''' 5. Load Connection Object
    ''' 6. Display Application Info.
    ''' 7. Load HelpFiles
    ''' </summary>
    ''' <param name="sender">Standard calling paramter from the calling module</param>
    ''' <param name="e">Standard event paramter from the system</param>
    ''' <remarks></remarks>
    Private Sub SplashScreen_Load(ByVal sender As Object, _
                                        ByVal e As EventArgs) Handles Me.Load
        ' Gate flag: each step from 2 onward runs only while it is True, and each step's return
        ' value replaces it.
        Dim bolRequiredTask As Boolean

        Try
            'Step 0: Preparing Log folder
            bolRequiredTask = PrepareFolder()
            ' Application.Exit does not leave this method. Execution continues into PrepareLogFile
            ' and PrepareTempFolder, and then every gated step is skipped.
            If Not bolRequiredTask Then
                g_ConfirmExit = False
                MessageBox.Show("Could not prepare necessary folders", "Loading Splash Screen", _
                                        MessageBoxButtons.OK)
                Application.Exit()
            End If

            'Step 1: Preparing Log file
            PrepareLogFile()
            ' Runs after PrepareLogFile and reads the same LogFilePath option; its errors are
            ' reported inside the method and do not affect the gate.
            PrepareTempFolder()

            'Step 2: Display Application info.
            If (bolRequiredTask) Then DisplayApplicationInfo()

            'Step 3: Load Application Configuraiton from MyConfig.cfg file
            If (bolRequiredTask) Then
                Log.Write("AbstractPlus\Splash.SplashScreen_Load", "LoadAppConfigurationFromMyConfig", True)
                ' LoadAppConfigurationFromMyConfig returns False instead of throwing. An
                ' unparsable IsDebugMode value therefore skips the remaining steps and leads to
                ' the "Failed to load critical components" message.
                bolRequiredTask = LoadAppConfigurationFromMyConfig()
            End If

            'Step 4: Prepare Connection Strings against the access database location
            If (bolRequiredTask) Then
                Log.Write("AbstractPlus\Splash.SplashScreen_Load", "Preparing Connection Strings", True)
                ' False comes back only when a required .mdb file is missing, after the method has
                ' shown its own message. Other errors are thrown to the catch below.
                bolRequiredTask = PrepareConnectionStrings()

                If (bolRequiredTask = False) Then
                    Application.Exit()
                End If
            End If

            'Step 5: Load Connection Object
            If (bolRequiredTask) Then
                Log.Write("AbstractPlus\Splash.SplashScreen_Load", "Loading Connection Object", True)
                ' Must precede step 7, because it creates objDisplayHandler, which
                ' InitializeNAACCRRecordlayout hands to EditHelper.
                bolRequiredTask = LoadingConnectionObject()
            End If

            'Step 6: Load Application Configuration from Databsae
            If (bolRequiredTask) Then
                Log.Write("AbstractPlus\Splash.SplashScreen_Load", "Loading Application from AppConfiguraiton table (From Database Table)", True)
                ' Sets objAppConfig.HelpFilePath, which LoadHelpFileInfo combines with the
                ' help-file names in step 8.
                bolRequiredTask = LoadAppConfiguration()
            End If

            'Step 7: Install Record layout
            If (bolRequiredTask) Then
                Log.Write("AbstractPlus\Splash.SplashScreen_Load", "Initializing NAACCR Record layout", True)
                ' Returns True or throws; a failure therefore goes to the outer catch rather than
                ' to the gate.
                bolRequiredTask = InitializeNAACCRRecordlayout()
            End If

            'Step 8: Load Help File
            If (bolRequiredTask) Then
                Log.Write("AbstractPlus\Splash.SplashScreen_Load", "Loading help-file location", True)
                bolRequiredTask = LoadHelpFileInfo()
            End If

            'Step 9: Store RxSummHosp to RxSumm Mapping info
            If (bolRequiredTask) Then
                Log.Write("AbstractPlus\Splash.SplashScreen_Load", "Loading Mapping info for Rx Hosp to Rx Summ Data Items", True)
                ' Exceptions from the mapping load are rethrown and end start-up through the outer
                ' catch.
                LoadMappingValue()

                ' Connection properties of objDatamanager are assigned only here. The earlier
                ' calls through it, GetAppConfiguration and GetHelpFileInfo, receive their
                ' connection as an explicit argument.
                objDatamanager.conAbsPlus = dbConnection.AbsPlus
                objDatamanager.conCustom = dbConnection.Custom
                objDatamanager.conMaster = dbConnection.Master
                objDatamanager.conLocal = dbConnection.Local

                objLookupHandler.conAbsPlus = dbConnection.AbsPlus
                objLookupHandler.conCustom = dbConnection.Custom
                objLookupHandler.conMaster = dbConnection.Master
                objLookupHandler.conLocal = dbConnection.Local

                ' Both field lists are read from the Custom database and kept in globals for use
                ' after start-up.
                FieldListToExclude = objDatamanager.GetFieldListToExclude(dbConnection.Custom)
                FieldListToClearValue = objDatamanager.GetFieldListToClearValue(dbConnection.Custom)
            End If

            'Step last: Check Autoupdate only when everything else has been done which is very highly LIKELY for a successful loading the application
            '           Application must be closed in next step after checking any updates available
            Log.Write("AbstractPlus\Splash.SplashScreen_Load", "Checking for Auto-update", True)
            ' This check runs only when the earlier steps succeeded. IsTimeToAutoupdate reads
            ' the configuration from AbsPlus again.
            If (bolRequiredTask AndAlso IsTimeToAutoupdate()) Then
                Log.Write("AbstractPlus\Splash.SplashScreen_Load", "Starting Auto-update", True)

                ' Starts the updater from the working directory. WaitForInputIdle blocks until the
                ' updater's message loop is idle, and only then is Application.Exit called.
                Process.Start(New ProcessStartInfo With {.FileName = Path.Combine(Environment.CurrentDirectory, "AbstractPlus.Autoupdate.exe"), _
                                                     .WindowStyle = ProcessWindowStyle.Normal}).WaitForInputIdle()
                Application.Exit()
            End If

            ' Reached whenever a gated step returned False, including the MyConfig,
            ' missing-database and folder-preparation failures.
            If (Not bolRequiredTask) Then
                MessageBox.Show("Failed to load critical components", _
                                    "Splash Screen Loading", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                Application.Exit()
            End If

            ' Makes the splash form visible once the sequence has run.
            Show()


        Catch ex As Exception
            ' Any exception rethrown by the helpers ends here: it is logged, a generic message is
            ' shown and the application exits.
            Log.Write("AbstractPlus\Splash.SplashScreen_Load", ex.Message, True)
            MessageBox.Show("Fatal error found on setting environment. Application is closing now. Please check log file for detail error message", "Splash Screen", MessageBoxButtons.OK)
            Application.Exit()
        End Try
    End Sub

    ''' <summary>
    ''' Initialize NAACCR Record layout
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function InitializeNAACCRRecordlayout() As Boolean
        ' Records the last completed stage so that the failure message below can show how far
        ' initialization got.
        Dim strMessage As String = String.Empty
        Dim bolRequiredTask As Boolean
        Dim dtNAACCRParameters, dtNAACCRParameters_Previous As DataTable
        dtNAACCRParameters = New DataTable
        dtNAACCRParameters_Previous = New DataTable
        Dim intDisplayID As Integer
        Dim dtDictionary As New DataTable

        Try
            strMessage = "Initilizing Connection Strings, Objects"

            ' Replaces the objDBManager created in LoadingConnectionObject with a new DataManager
            ' wired to the same four connections.
            objDBManager = New DAL.DataManager
            objDBManager.conAbsPlus = dbConnection.AbsPlus

            objDBManager.conMaster = dbConnection.Master
            objDBManager.conCustom = dbConnection.Custom
            objDBManager.conLocal = dbConnection.Local

            ' Only row 0 of each parameter table is read, so each query must return at least one
            ' row. Otherwise Rows(0) throws IndexOutOfRangeException and the catch reports it.
            dtNAACCRParameters = objDBManager.GetNAACCRParameters()
            dtNAACCRParameters_Previous = objDBManager.GetNAACCRParameters(2)
            strMessage = "Loaded NAACCRParameters "


            ' Dictionary files resolve against the current working directory, while the EditHelper
            ' path below uses g_ApplicationPath.
            Dim BaseDictPath As String = System.IO.Path.Combine(Environment.CurrentDirectory, "Data_Dictionary")

            NAACCRDictionary.ControlTableName = dtNAACCRParameters.Rows(0)("controltablename")
            NAACCRDictionary.LayoutName = dtNAACCRParameters.Rows(0)("NAACCRDATAEXCHG")

            ' MetaFileName points under CurrentDirectory\EDITS; EditHelper is given a separately
            ' built path under g_ApplicationPath\Edits.
            NAACCRDictionary.MetaFileName = Path.Combine(Environment.CurrentDirectory, "EDITS", dtNAACCRParameters.Rows(0)("NAACCRMETAFILE"))
            NAACCRDictionary.NAACCRVersionCurrent = dtNAACCRParameters.Rows(0)("iNAACCRVersion")

            ' ToString turns DBNull into an empty string, and Path.Combine with an empty second
            ' part returns BaseDictPath unchanged. A null name therefore yields the folder path
            ' rather than an error.
            NAACCRDictionary.BaseDictCurrentFilename = Path.Combine(BaseDictPath, dtNAACCRParameters.Rows(0)("BaseDictionary").ToString)
            NAACCRDictionary.UserDictCurrentFilename = Path.Combine(BaseDictPath, dtNAACCRParameters.Rows(0)("UserDictionary").ToString)
            ' Checked for DBNull explicitly because CStr of DBNull throws. A null value gives an
            ' empty file name instead of the folder path produced by the ToString pattern.
            If Not IsDBNull(dtNAACCRParameters.Rows(0)("RegistryPlusDictionary")) Then
                NAACCRDictionary.RegistryPlusDictionaryFilename = Path.Combine(BaseDictPath, CStr(dtNAACCRParameters.Rows(0)("RegistryPlusDictionary")))
            Else
                NAACCRDictionary.RegistryPlusDictionaryFilename = ""
            End If

            ' The second parameter table supplies only the version number and the two dictionary
            ' file names.
            NAACCRDictionary.NAACCRVersionPrevious = dtNAACCRParameters_Previous.Rows(0)("iNAACCRVersion")

            NAACCRDictionary.BaseDictPreviousFilename = Path.Combine(BaseDictPath, dtNAACCRParameters_Previous.Rows(0)("BaseDictionary").ToString)
            NAACCRDictionary.UserDictPreviousFilename = Path.Combine(BaseDictPath, dtNAACCRParameters_Previous.Rows(0)("UserDictionary").ToString)



            ' The display ID comes from Preference and is passed with the fixed table name to
            ' GetDictionary.
            intDisplayID = Preference.GetDefaultDisplayID()

            dtDictionary = objDBManager.GetDictionary("NCCRV210", intDisplayID, "")
            ' dtControlTable is built by NAACCRDictionary from the dictionary rows just read.
            dtControlTable = NAACCRDictionary.GetNAACCRDictionary(dtDictionary)

            strMessage = "GetNAACCRDictionary "
            ' The ControlTableName dictionary is queried twice. One result is kept as the raw
            ' dtLayout table; the other is turned into dictNAACCRLayout through
            ' LayoutManager.Layout.
            dtLayout = objDBManager.GetDictionary(NAACCRDictionary.ControlTableName, "")
            strMessage = "Loaded Layout "
            dictNAACCRLayout = New LayoutManager(objDBManager.GetDictionary(NAACCRDictionary.ControlTableName, "")).Layout
            strMessage = "Loaded NAACCRLayout "

            Log.Write("AbstractPlus\Splash.InitializeNAACCRRecordlayout", _
                        String.Format("{0}\Edits\{1}", g_ApplicationPath, dtNAACCRParameters.Rows(0)("NAACCRMetafile")) & vbCrLf & _
                      "NAACCR Data Exchg " & dtNAACCRParameters.Rows(0)("NAACCRDataExchg"), True)

            ' EditHelper receives the metafile path and the NAACCRDataExchg layout name. The same
            ' path string is rebuilt afterwards for the log entry and strMessage.
            objEditHelper = New EditHelper.EditHelper(String.Format("{0}\Edits\{1}", g_ApplicationPath, dtNAACCRParameters.Rows(0)("NAACCRMetafile")), dtNAACCRParameters.Rows(0)("NAACCRDataExchg"))
            strMessage = "Instantiated EditHelper." & _
                        "EditHelper | NAACCRMetafile: " & String.Format("{0}\Edits\{1}", g_ApplicationPath, dtNAACCRParameters.Rows(0)("NAACCRMetafile")) & "  |  NAACCRDataExchg: " & dtNAACCRParameters.Rows(0)("NAACCRDataExchg")
            Log.Write("AbstractPlus\Splash.InitializeNAACCRRecordlayout", strMessage, True)
            ' EditHelper gets its own DataManager wired to the four connections rather than
            ' sharing objDBManager.
            objEditHelper.DBManager = New DataManager()
            objEditHelper.DBManager.conAbsPlus = dbConnection.AbsPlus
            objEditHelper.DBManager.conMaster = dbConnection.Master
            objEditHelper.DBManager.conCustom = dbConnection.Custom
            objEditHelper.DBManager.conLocal = dbConnection.Local
            strMessage = "Loaded DataManager "
            Log.Write("AbstractPlus\Splash.InitializeNAACCRRecordlayout", strMessage, True)

            ' objDisplayHandler is created in LoadingConnectionObject, so this depends on step 5
            ' having run first.
            objEditHelper.DisplayManager = objDisplayHandler
            strMessage = "Loaded DisplayManager "
            Log.Write("AbstractPlus\Splash.InitializeNAACCRRecordlayout", strMessage, True)
            ' EditHelper receives the dictNAACCRLayout loaded above.
            objEditHelper.Recordlayout = dictNAACCRLayout

            strMessage = "Loaded Record layout "
            Log.Write("AbstractPlus\Splash.InitializeNAACCRRecordlayout", strMessage, True)
            bolRequiredTask = True

        Catch ex As Exception
            Log.Write("AbstractPlus\Splash.InitializeNAACCRRecordlayout ", ex.Message, True)
            ' Shows strMessage so the user sees the last stage reached, then rethrows to
            ' SplashScreen_Load.
            MessageBox.Show("Problem occurred in Main.InitializeNAACCRRecordlayout" & Chr(13) & Chr(10) & strMessage & Chr(13) & Chr(10) & ex.Message, _
                            "Splash Loading", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Throw ex
        End Try

        Return bolRequiredTask
    End Function

    ''' <summary>
    ''' Loading Application Configuration from MyConfig.cfg file
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function LoadAppConfigurationFromMyConfig() As Boolean
        Dim bolRequiredTask As Boolean
        Try
            ' Boolean.Parse accepts only True or False, ignoring case and surrounding whitespace.
            ' Any other value, empty included, throws; the catch below reports it and the function
            ' returns False.
            g_IsDebugMode = Boolean.Parse(MyConfig.GetOption("IsDebugMode"))

            'Assign the database path from the configuration file
            g_AccessDatabasePath = (MyConfig.GetOption("AccessDatabasePath"))
            g_LogFileRoot = MyConfig.GetOption("LogFilePath")

            'Assign database location from MyDoc\AbstractPlus folder If database location is not found from MyConfig file
            If g_AccessDatabasePath = Nothing Then
                g_AccessDatabasePath = g_MyDocDatabasePath
            ElseIf g_AccessDatabasePath.Length = 0 Then
                g_AccessDatabasePath = g_MyDocDatabasePath
            End If

            bolRequiredTask = True
        Catch ex As Exception
            Log.Write("AbstractPlus\Splash.LoadAppConfigurationFromMyConfig ", ex.Message, True)
            ' No rethrow here, so the caller sees False and skips the remaining steps.
            MessageBox.Show("Problem occurred in Main.LoadAppConfigurationFromMyConfig" & Chr(13) & Chr(10) & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return bolRequiredTask
    End Function

    ''' <summary>
    ''' Check for Autoupdate
    ''' </summary>
    ''' <returns>True if autoupdate checking time has reacehd, False otherwise</returns>
    ''' <remarks>Dependents on reading Auto-update time interval from Application Configuration.</remarks>
    Private Function IsTimeToAutoupdate() As Boolean
        Dim bolCheckAutoupdate As Boolean

        Try
            ' Reloads the AppConfiguration row from AbsPlus, which refreshes every objAppConfig
            ' field set in step 6 before the update settings are read.
            LoadAppConfiguration()
            ' g_LastUpdatedOn comes from AutoupdateDAO and is logged; the decision below does not
            ' use it.
            g_LastUpdatedOn = GetLastUpdatedDate()

            Log.Write("AbstractPlus\Splash.IsTimeToAutoupdate", "Last updated on " & g_LastUpdatedOn & " Autoupdate " & objAppConfig.EnableAutoApplicationUpdate & " Interval " & objAppConfig.AutoupdateCheckInterval & " Update Checked on  " & objAppConfig.LastUpdateChecked, True)


            ' Auto-updating check dependent 
            '  on the settings in the application configuration table
            If (objAppConfig.EnableAutoApplicationUpdate) AndAlso (objAppConfig.AutoupdateCheckInterval > 0) Then

                ' Consulted only when updates are enabled and the interval is positive. With
                ' EnableAutoApplicationUpdate True and an interval of 0, this call is skipped and
                ' the function returns False.
                Dim bolUpdate As Boolean = New Autoupdate().IsTimeToAutoUpdate(objAppConfig.AutoupdateCheckInterval, objAppConfig.LastUpdateChecked)
                If (bolUpdate = True) Then bolCheckAutoupdate = True
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus\Splash.IsTimeToAutoupdate", ex.Message, True)
            ' Rethrown to SplashScreen_Load, where the outer catch ends start-up.
            Throw ex
        End Try
        Return bolCheckAutoupdate
    End Function

    ''' <summary>
    ''' Preparing Connection Strings for Application, Custom, Local, Master and Audit
    ''' </summary>
    ''' <returns>True if succeeds, False otherwise</returns>
    ''' <remarks>Critical Path: This function must be called before using Database variable
    ''' like objDBManager.conAbsPlus, objDBManager.conCustom, objDBManager.conLocal,
    ''' objDBManager.conMaster</remarks>
    Private Function PrepareConnectionStrings() As Boolean
        Dim bolRequiredTask As Boolean

        Try
            'Assign database location from MyDoc\AbstractPlus folder if database location is not found from MyConfig file
            If (g_AccessDatabasePath = Nothing) Then
                ' Nothing and the empty string both fall back to the MyDoc database folder.
                g_AccessDatabasePath = g_MyDocDatabasePath
            ElseIf (g_AccessDatabasePath.Trim.Length < 4) Then
                ' Paths shorter than four characters after trimming also fall back; for example,
                ' "C:\" has three characters.
                g_AccessDatabasePath = g_MyDocDatabasePath
            ElseIf (g_AccessDatabasePath.IndexOf("MDBS") = 0) Then
                ' A path starting with MDBS at index 0 (case-sensitive) is treated as relative to
                ' the application, so "MDBS\Data" becomes g_ApplicationPath\MDBS\Data. Any other
                ' path is used as given.
                g_AccessDatabasePath = Path.Combine(g_ApplicationPath, g_AccessDatabasePath)
            End If

            ' Only AbsPlus, Master and Custom are checked. Local.mdb and Audit.mdb get connection
            ' strings without any existence check.
            If (Not System.IO.File.Exists(Path.Combine(g_AccessDatabasePath, "AbsPlus.mdb"))) Then
                ' g_ConfirmExit is cleared before exiting, as in the folder-preparation failure in
                ' SplashScreen_Load.
                g_ConfirmExit = False
                MessageBox.Show("AbsPlus.mdb not found in the following location. Please correct database path in MyConfig.cfg file " & vbCrLf & vbCrLf & g_AccessDatabasePath, "Database Location", MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
                Application.Exit()
                ' Exit Function returns the default False, which SplashScreen_Load answers with
                ' its own Application.Exit.
                Exit Function
            End If

            If (Not System.IO.File.Exists(Path.Combine(g_AccessDatabasePath, "Master.mdb"))) Then
                g_ConfirmExit = False
                MessageBox.Show("Master.mdb not found in the following location. Please specify database path in MyConfig.cfg file " & vbCrLf & vbCrLf & g_AccessDatabasePath, "Database Location", MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
                Application.Exit()
                Exit Function
            End If

            If (Not System.IO.File.Exists(Path.Combine(g_AccessDatabasePath, "Custom.mdb"))) Then
                g_ConfirmExit = False
                MessageBox.Show("Custom.mdb not found in the following location. Please specify database path in MyConfig.cfg file " & vbCrLf & vbCrLf & g_AccessDatabasePath, "Database Location", MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
                Application.Exit()
                Exit Function
            End If

            Log.Write("Access Database Path " & g_AccessDatabasePath, True)

            ' All five strings share g_Provider and g_DatabasePassword and differ only in the file
            ' name. They are set before dbConnection's members are first read in
            ' LoadingConnectionObject.
            g_AbsPlusConnString = g_Provider & "; Data Source=" & g_AccessDatabasePath & "\Absplus.mdb; Jet OLEDB:Database Password=" & g_DatabasePassword & ";"
            g_CustomConnString = g_Provider & "; Data Source=" & g_AccessDatabasePath & "\Custom.mdb; Jet OLEDB:Database Password=" & g_DatabasePassword & ";"
            g_MasterConnString = g_Provider & "; Data Source=" & g_AccessDatabasePath & "\Master.mdb; Jet OLEDB:Database Password=" & g_DatabasePassword & ";"
            g_LocalConnString = g_Provider & "; Data Source=" & g_AccessDatabasePath & "\Local.mdb; Jet OLEDB:Database Password=" & g_DatabasePassword & ";"
            g_AuditConnString = g_Provider & "; Data Source=" & g_AccessDatabasePath & "\Audit.mdb; Jet OLEDB:Database Password=" & g_DatabasePassword & ";"

            bolRequiredTask = True
        Catch ex As Exception
            Log.Write("AbstractPlus\Splash.PrepareConnectionStrings", ex.Message, True)
            Throw ex
        End Try

        Return bolRequiredTask
    End Function

    ''' <summary>
    ''' Load Application Configuration after the database connection has been successully made
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Critical Parth: This method must be called after the application configuration from
    ''' MyConfig.cfg file has been loaded and the database connection is ready</remarks>
    Function LoadAppConfiguration() As Boolean
        Dim bolRequiredTask As Boolean
        Try
            ' Only row 0 is read, so the AppConfiguration table must hold at least one row.
            Dim dtAppConfig As DataTable = objDatamanager.GetAppConfiguration(dbConnection.AbsPlus)

            objAppConfig.ReleaseMode = dtAppConfig.Rows(0)("ReleaseMode").ToString
            ' Integer.Parse, CInt and Boolean.Parse throw on blank or malformed values. The catch
            ' shows a message and rethrows, which ends start-up through the outer catch.
            objAppConfig.AutoupdateMethod = Integer.Parse(dtAppConfig.Rows(0)("AutoupdateMethod").ToString)
            objAppConfig.OfflineUpdatePackageLocation = dtAppConfig.Rows(0)("OfflineUpdatePackageLocation").ToString
            objAppConfig.HematopoieticDataBasePath = dtAppConfig.Rows(0)("HematopoieticDataBasePath").ToString.Trim
            objAppConfig.EnableAutoApplicationUpdate = Boolean.Parse(dtAppConfig.Rows(0)("EnableAutoApplicationUpdate").ToString)
            objAppConfig.AutoupdateCheckInterval = CInt(dtAppConfig.Rows(0)("AutoupdateCheckInterval").ToString)
            objAppConfig.AutoSaveInterval = CInt(dtAppConfig.Rows(0)("AutoSaveInterval").ToString)
            objAppConfig.EnableCSFor2016 = Boolean.Parse(dtAppConfig.Rows(0)("EnableCSFor2016").ToString)


            ' Blank paths fall back to the defaults that PrepareFolder created. Non-blank Audit
            ' and Backup paths are kept untrimmed, while Import and Export paths are trimmed.
            If (dtAppConfig.Rows(0)("AuditDatabasePath").ToString.Trim.Length = 0) Then
                objAppConfig.AuditDatabasePath = g_DefaultAuditDatabasePath
            Else
                objAppConfig.AuditDatabasePath = dtAppConfig.Rows(0)("AuditDatabasePath").ToString
            End If


            If (dtAppConfig.Rows(0)("DataBaseBackupPath").ToString.Trim.Length = 0) Then
                objAppConfig.DataBaseBackupPath = g_DefaultBackupPath
            Else
                objAppConfig.DataBaseBackupPath = dtAppConfig.Rows(0)("DataBaseBackupPath").ToString
            End If


            If (dtAppConfig.Rows(0)("ImportPath").ToString.Trim.Length = 0) Then
                objAppConfig.ImportPath = g_DefaultImportFilePath
            Else
                objAppConfig.ImportPath = dtAppConfig.Rows(0)("ImportPath").ToString.Trim
            End If


            If (dtAppConfig.Rows(0)("ExportPath").ToString.Trim.Length = 0) Then
                objAppConfig.ExportPath = g_DefaultExportFilePath
            Else
                objAppConfig.ExportPath = dtAppConfig.Rows(0)("ExportPath").ToString.Trim
            End If

            ' A zero-length value becomes Now. The value is not trimmed first, so a
            ' whitespace-only entry goes to DateTime.Parse and throws.
            If (dtAppConfig.Rows(0)("LastUpdateChecked").ToString.Length > 0) Then
                objAppConfig.LastUpdateChecked = DateTime.Parse(dtAppConfig.Rows(0)("LastUpdateChecked").ToString)
            Else
                objAppConfig.LastUpdateChecked = Now
            End If

            ' Report and help paths always point under the application directory; the table is not
            ' read for them.
            g_DefaultReportTempaltePath = Path.Combine(My.Application.Info.DirectoryPath, "Reports")
            objAppConfig.ReportTempaltePath = g_DefaultReportTempaltePath

            g_DefaultHelpFilePath = Path.Combine(My.Application.Info.DirectoryPath, "Help")
            objAppConfig.HelpFilePath = g_DefaultHelpFilePath

            ' Always set to the MyDoc system log folder, independent of the MyConfig LogFilePath
            ' used by PrepareLogFile.
            objAppConfig.LogFilePath = g_MyDocSystemLogFolder

            bolRequiredTask = True
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Splash.LoadAppConfiguration ", ex.Message, True)
            MessageBox.Show("Problem occurred in Splash.LoadAppConfiguration" & Chr(13) & Chr(10) & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Throw ex
        End Try

        Return bolRequiredTask
    End Function

    Private Function GetLastUpdatedDate() As Date
        Dim nextCheck As Date
        Dim autoupdateDAO As New AutoupdateDAO

        Try
            ' Despite its name, nextCheck holds the last-updated date read from AbsPlus. Errors
            ' are shown and then rethrown to IsTimeToAutoupdate.
            nextCheck = autoupdateDAO.GetLastUpdatedDate(dbConnection.AbsPlus)
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Splash.GetLastUpdatedDate", ex.Message, True)
            MessageBox.Show("Problem occurred in Splash.GetLastUpdatedDate" & Chr(13) & Chr(10) & ex.Message, "Getting last Auto-update date", MessageBoxButtons.OK)
            Throw ex
        End Try

        Return nextCheck
    End Function

    ''' <summary>
    ''' Initialize the connection object based on the customized 
    '''  information stored in the Custom database
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Critital Path: This method must be called after connection 
    ''' strings have been initialized before object initializing
    ''' </remarks>
    Private Function LoadingConnectionObject() As Boolean
        Dim dtCustomization As New DataTable
        Dim custInfoDAO As New CustomizationInfoDAO
        Dim bolRequiredTask As Boolean
        Try
            ' Reads row 0 of the customization table from Custom. IsCER must parse as True or
            ' False, or the exception is rethrown.
            dtCustomization = custInfoDAO.GetCustomInfo(dbConnection.Custom)
            objCustomInfo.PackageGroupName = dtCustomization.Rows(0)("PackageGroup").ToString
            objCustomInfo.IsCER = Boolean.Parse(dtCustomization.Rows(0)("IsCER").ToString)

            ' objProxy and objDisplayHandler both take the AbsPlus, Custom and Master connections;
            ' the display handler also gets DefaultDispalySet.
            objProxy = New DBProxy(dbConnection.AbsPlus, dbConnection.Custom, dbConnection.Master)

            objDisplayHandler = New DisplayHandler(DefaultDispalySet, dbConnection.AbsPlus, dbConnection.Custom, dbConnection.Master)
            ' This DataManager is replaced later in InitializeNAACCRRecordlayout by another one
            ' with the same connections.
            objDBManager = New DataManager()
            objDBManager.conAbsPlus = dbConnection.AbsPlus
            objDBManager.conMaster = dbConnection.Master
            objDBManager.conCustom = dbConnection.Custom
            objDBManager.conLocal = dbConnection.Local

            bolRequiredTask = True
        Catch ex As Exception
            Log.Write("AbstractPlus\Splash.LoadingConnectionObject ", ex.Message, True)
            Throw ex
        End Try
        Return bolRequiredTask
    End Function

    ''' <summary>
    ''' Prepare Logger folder for logging, temp import, transfer and export data items in Delimited files
    ''' </summary>
    ''' <returns>True if successful, False otherwise</returns>
    ''' <remarks></remarks>
    Private Function PrepareFolder() As Boolean
        Dim bolRequiredTask As Boolean
        ' These log folders sit under the AppDomain base directory, not the working directory used
        ' elsewhere.
        Dim logDirAbsPlus As Object = Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory(), "Logs")
        Dim sysLogDir As Object = Path.Combine(logDirAbsPlus, "System")
        Dim abstractLogDir As Object = Path.Combine(logDirAbsPlus, "Reviewable")

        Try
            ' Directory.CreateDirectory also creates missing parent folders, so each folder
            ' succeeds regardless of the order of these checks.
            If (Not Directory.Exists(GlobalVariables.g_MyDocAbstractPlus)) Then
                Directory.CreateDirectory(GlobalVariables.g_MyDocAbstractPlus)
            End If

            If (Not Directory.Exists(GlobalVariables.g_MyDocRootLogFolder)) Then
                Directory.CreateDirectory(GlobalVariables.g_MyDocRootLogFolder)
            End If

            If (Not Directory.Exists(GlobalVariables.g_MyDocSystemLogFolder)) Then
                Directory.CreateDirectory(GlobalVariables.g_MyDocSystemLogFolder)
            End If

            If (Not Directory.Exists(GlobalVariables.g_MyDocReviewableLogFolder)) Then
                Directory.CreateDirectory(GlobalVariables.g_MyDocReviewableLogFolder)
            End If

            If (Not Directory.Exists(GlobalVariables.g_AppUpdateBasePath)) Then
                Directory.CreateDirectory(GlobalVariables.g_AppUpdateBasePath)
            End If

            If (Not Directory.Exists(GlobalVariables.g_CustomUpdatePath)) Then
                Directory.CreateDirectory(GlobalVariables.g_CustomUpdatePath)
            End If

            If (Not Directory.Exists(GlobalVariables.g_GenericUpdatePath)) Then
                Directory.CreateDirectory(GlobalVariables.g_GenericUpdatePath)
            End If

            If (Not Directory.Exists(logDirAbsPlus)) Then
                Directory.CreateDirectory(logDirAbsPlus)
            End If

            If (Not Directory.Exists(sysLogDir)) Then
                Directory.CreateDirectory(sysLogDir)
            End If

            If (Not Directory.Exists(abstractLogDir)) Then
                Directory.CreateDirectory(abstractLogDir)
            End If

            ' No existence check is needed here, because CreateDirectory does nothing for a folder
            ' that already exists.
            For Each sFolder As String In {GlobalVariables.g_DefaultAuditDatabasePath, GlobalVariables.g_DefaultBackupPath, GlobalVariables.g_DefaultImportFilePath, GlobalVariables.g_DefaultExportFilePath}
                Directory.CreateDirectory(sFolder)
            Next

            bolRequiredTask = True
        Catch ex As Exception
            ' Reported only by message box because the log file is prepared after this method.
            ' Exit Function returns False to the caller.
            MessageBox.Show(ex.Message, "Preparing folders", MessageBoxButtons.OK)
            Exit Function
        End Try

        Return bolRequiredTask
    End Function

    ''' <summary>
    ''' Load HelpFile location from databases and store it in a global variable
    ''' </summary>
    ''' <returns>True if successful, False otherwise</returns>
    ''' <remarks></remarks>
    Function LoadHelpFileInfo() As Boolean
        Dim dtHelpFile As New DataTable
        Dim bolRequiredTask As Boolean
        Try
            ' Help-file names come from row 0 of the Master database's help table.
            dtHelpFile = objDatamanager.GetHelpFileInfo(dbConnection.Master)

            objHelpFile.ContextSensitiveHelp = dtHelpFile.Rows(0)("ContextSensitiveHelp").ToString
            objHelpFile.LocalDataDictionary = dtHelpFile.Rows(0)("LocalDataDictionary").ToString
            objHelpFile.MainHelp = dtHelpFile.Rows(0)("MainHelp").ToString
            objHelpFile.NAACCRDataDictionary = dtHelpFile.Rows(0)("NAACCRDataDictionary").ToString
            objHelpFile.ReportHelp = dtHelpFile.Rows(0)("ReportHelp").ToString

            ' HelpFilePath was set by LoadAppConfiguration to the application's Help folder. An
            ' empty file name leaves a provider pointing at that folder itself.
            g_NACCR_HelpProvider.HelpNamespace = Path.Combine(objAppConfig.HelpFilePath, objHelpFile.NAACCRDataDictionary)
            g_Local_HelpProvider.HelpNamespace = Path.Combine(objAppConfig.HelpFilePath, objHelpFile.LocalDataDictionary)
            g_Master_HelpProvider.HelpNamespace = Path.Combine(objAppConfig.HelpFilePath, objHelpFile.MainHelp)
            g_ContextSensitive_HelpProvider.HelpNamespace = Path.Combine(objAppConfig.HelpFilePath, objHelpFile.ContextSensitiveHelp)
            g_Report_HelpProvider.HelpNamespace = Path.Combine(objAppConfig.HelpFilePath, objHelpFile.ReportHelp)

            bolRequiredTask = True
        Catch ex As Exception
            Log.Write("AbstractPlus\Splash.LoadHelpFileInfo " & ex.Message, True)
            MessageBox.Show("Problem occurred in Splash.LoadHelpFileInfo" & Chr(13) & Chr(10) & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Throw ex
        End Try

        Return bolRequiredTask
    End Function

    ''' <summary>
    ''' Load data item copy mapping information from the Master database
    ''' </summary>
    Private Sub LoadMappingValue()
        Try
            Dim dtCopyMap As New DataItemCopyDAO
            ' Stores the copy map from the Master database in the global DataItemCopyDT. A failure
            ' is logged and rethrown to SplashScreen_Load.
            DataItemCopyDT = dtCopyMap.GetDataItemCopyMap(dbConnection.Master)
        Catch ex As Exception
            Log.Write("AbstractPlus\Splash.LoadMappingValue " & ex.Message, True)
            Throw ex
        End Try
    End Sub

End Class
