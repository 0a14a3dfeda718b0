' Starts the desktop application and keeps the menus and toolbar of its MDI window in step with
' the loaded edit set and audit database. MainEvents loads configuration and shows the splash
' screen. It then calls InitProgramGlobals, which links the shared proxy, database manager,
' display handler and dictionary objects and loads the edit set through SetEditSet. Finally
' LoadLogin runs the login dialog before showing the MDI. The module flag m_bDisableMenus carries
' a failed edit-set load from SetEditSet to LoadLogin, so only a reduced set of menus is usable
' after login.
Imports AbstractPlus.Common
Imports AbstractPlus.DAL
Imports EDITSWrapper = AbstractPlus.EDITS50Wrapper
Imports AbstractPlus.Entities
Imports AbstractPlus.Logger
Imports System.Windows.Forms
Imports System.Xml

Module Main
    Private objDT As DataTable
    ''' <summary>
    ''' Set to True only in SetEditSet when the edit configuration fails to load; LoadLogin reads it
    ''' after showing the MDI to reapply the reduced menu set.
    ''' </summary>
    Private m_bDisableMenus As Boolean
    ''' <summary>
    ''' Record length copied from the application options right after configuration is loaded at
    ''' startup.
    ''' </summary>
    Private lRecLen As Integer

    Public Function MainEvents() As Boolean
        ' The configuration file is looked up next to the executable, and it must be initialized
        ' before LoadAppConfig because objApp.RecordLength is read immediately afterwards.
        MyConfig.Initialize(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "MyConfig.cfg"))
        AppConfiguration.LoadAppConfig()
        lRecLen = objApp.RecordLength
        Dim form_collection As New FormCollection
        Splash.Show()
        ' Lets the splash screen paint before the long initialization below blocks the UI thread.
        My.Application.DoEvents()

        Try
            ' InitProgramGlobals ends the process itself when it hits an exception, so returning
            ' here means the globals and edit set are in place.
            If InitProgramGlobals() Then
                'get the collection of open windows
                form_collection = Application.OpenForms
                'loop through all of the open forms in the FormCollection And hide them
                For Each sampleForm As Form In form_collection
                    ' Every open form, the splash included, is hidden so that only the modal login
                    ' dialog is visible.
                    sampleForm.Hide()
                Next
                ' Returns only after a successful login; a failed login ends the process inside
                ' LoadLogin.
                LoadLogin()
            Else
                MessageBox.Show("Problem with creating necessary environment", "Loading Abstract Plus", MessageBoxButtons.OK)
                Return False
            End If

            Splash.Close()

            Return True
        Catch ex As Exception
            ' The error is logged and shown to the user, then rethrown so the caller of MainEvents
            ' sees the failure.
            Log.Write("AbstractPlus\Main.MainEvents", ex.Message, True)
            MessageBox.Show("Problem occurred in Main.MainEvents" & vbCrLf & ex.Message, "Loading Abstract Plus", MessageBoxButtons.OK)
            Throw ex
        End Try
    End Function
    Private Sub InitilizeNecessaryStuff()

    End Sub


    ''' <summary>
    ''' Shows the login dialog modally with the MDI as owner, then shows the MDI. If SetEditSet had
    ''' to restrict the menus, it restricts them again, because the MDI's menus are set up again
    ''' when it is shown.
    ''' </summary>
    Private Sub LoadLogin()
        Try
            With LoginForm
                ' ShowDialog blocks until the login form closes, so the global logon flag is final
                ' when it is checked below.
                .ShowDialog(AbstractPlusMDI)
                .Close()

                ' End stops the process at once, so the MDI is never shown after a failed login.
                ' The MDI is disposed first: Mono finalizes its undisposed controls as the
                ' process ends, after the X display has gone, and fails in them.
                If g_bLogOnSuccessful = False Then
                    Log.Write("Application ended with unsuccessful Login", True, False)
                    AbstractPlusMDI.Dispose()
                    End
                End If
            End With
            AbstractPlusMDI.Show()

            ' With no usable edit configuration, only Exit, Display Types and Admin stay enabled,
            ' so the user can switch display or change administration settings.
            If m_bDisableMenus = True Then
                DisableMDIMenu()
                DisableMDIToolbar()
                With AbstractPlusMDI
                    .MnuExit.Enabled = True
                    .MnuDisplayTypes.Enabled = True
                    .MnuAuditDisplay.Enabled = False
                    .MnuAdmin.Enabled = True
                End With
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus\Main.LoadLogin", ex.Message, True)
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Links the shared handler objects, loads application options, the data dictionary and the
    ''' edit set for the default display, then prepares lookups and popups. The order matters: the
    ''' proxy and managers need their cross-references before options are fetched, and the returned
    ''' options object is handed to each handler afterwards. Any exception shows a message and ends
    ''' the process, so a caller only ever receives True.
    ''' </summary>
    Public Function InitProgramGlobals() As Boolean
        Dim objAppInfo As New Entities.CustomInfo
        Dim DT As New DataTable
        Dim dao As New DAL.CustomizationInfoDAO

        Try
            My.Application.SaveMySettingsOnExit = True
            ' Dir returns an empty string when the report help file is missing from the template
            ' folder, and in that case the help menu item is disabled.
            If String.IsNullOrEmpty(Dir(objAppConfig.ReportTempaltePath & objHelpFile.ReportHelp)) Then
                AbstractPlusMDI.MnuReportGeneratorHelp.Enabled = False
            End If

            ' The proxy needs the display handler, database manager and dictionary before
            ' GetApplicationOptions and GetDictionary are called through it.
            objProxy.pDBDisplayHandler = objDisplayHandler
            objProxy.pDBManager = objDBManager
            objProxy.pDBNAACCR = objNAACCRDict

            objDBManager.pDBDisplayHandler = objDisplayHandler
            objNAACCRDict.pDBManager = objDBManager

            objLookupHandler = objLookupHandler
            g_lDisplayType = 1
            ' Display type 1 is the starting display, and its default display ID drives the
            ' dictionary and edit set loaded below.
            g_lDisplayID = objDisplayHandler.GetDefaultDisplayID(1)
            ' DBType is set before objApp is passed to GetApplicationOptions. The object it
            ' returns replaces objApp, so the handlers assigned on the following lines receive the
            ' loaded options.
            objApp.DBType = My.Resources.DBTypeAccess
            objApp = objProxy.GetApplicationOptions(objApp, dbConnection.Master, dbConnection.AbsPlus, dbConnection.Custom)
            objDBManager.App = objApp
            objDisplayHandler.pApp = objApp
            objLookupHandler.pApp = objApp
            objDBManager.Language = objApp.CurrentLanguage
            g_bShowEDITErrors = True
            g_bGetDefaultSSF = True
            g_bShowFieldMsg = objApp.ShowFieldMsg

            ' The layout loaded here for the default display is the table SetEditSet later marks
            ' with grid rows.
            objNAACCRLayout = objNAACCRDict.GetDictionary(objApp.DictionaryTable, g_lDisplayID, dbConnection.Custom, g_UserInfo.Initials, True)

            ' A new Editset is created before SetEditSet runs. SetEditSet compares this object's
            ' Name with the display name to decide whether to reload.
            objEdset = New EDITSWrapper.Editset

            'Populate the edit field record layout entries with the same values from the dictionary metafile
            objEditHelper.UpdateColumnPositionsFromMetafileLayout(objEditHelper.EditRecordlayout, objNAACCRLayout)

            SetEditSet(g_lDisplayID, dbConnection.Custom, False)

            ' A version mismatch only produces warnings inside ValidateExternalApps; an exception
            ' there goes to the Catch below, which ends the process.
            If Not ValidateExternalApps() Then
                Log.Write("Application Ended without Log-in", True, False)
                End
            End If

            General.CleanupTempAuditDBs()

            ' Resets the missing-critical array to a single empty element, dropping any earlier
            ' contents.
            ReDim g_sMissingCritical(0)

            g_ErrorProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink

            ' Both histology lookups are preloaded with an empty filter into their global forms.
            Lookups.LoadHistologyICDO3Lookup("", g_HistologyICDO3LookupForm)

            Lookups.LoadHistologyICDO2Lookup("", g_HistologyICDO2LookupForm)

            g_EditPopup = New PopUpMessage()
            g_MessagePopup = New PopUpMessage()

            Return True
        Catch ex As Exception
            Log.Write("AbstractPlus\Main.InitProgramGlobals " & ex.Message, True, False)
            MessageBox.Show(ex.Message)
            End

        End Try
    End Function

    ''' <summary>
    ''' Reloads the display's layout, data-entry buffer and edit configuration only when the current
    ''' edit set's name differs from the display's name. In every case that completes without an
    ''' exception, it then updates the edit-set label in the status strip.
    ''' </summary>
    Public Sub SetEditSet(ByVal DisplayID As Integer, ByVal cn As OleDbConnection, Optional ByVal bInitialized As Boolean = True)
        Dim DTLayout As New DataTable
        Dim DTEditSet As New DataTable
        Dim iIndx As Integer

        Try
            If Not objEdset.Name = objDisplayHandler.GetDisplayName(DisplayID) Then
                objDBManager.GetCurrentNACCRParameters()
                'get online/offline NAACCR metadata filtered for this display
                DTLayout = objProxy.GetDisplayEntryTable(objNAACCRLayout, g_lDisplayID, cn)
                'New the DB manager temp table
                objbuffer = objProxy.GetDataEntryTable(objNAACCRLayout, g_lDisplayID, dbConnection.Master, g_UserInfo.Initials)

                'populate Metafile layout with exceptions information and determine NAACCR fields for this display
                objDisplayHandler.GetEditExceptions(DisplayID)

                'initialize grid row for all fields in layout to invalid position
                For iIndx = 0 To objNAACCRLayout.Rows.Count - 1
                    ' Every layout row starts at -1 so fields not in this display are marked as
                    ' having no grid row.
                    objNAACCRLayout.Rows(iIndx).Item("FieldGridRow") = -1
                Next
                'set maximum index value of the NAACCR layout table
                g_iNAACCRLayoutMaxIndex = DTLayout.Rows.Count
                'populate grid row in the record layout for all fields in layout that exist in display
                For iIndx = 0 To DTLayout.Rows.Count - 1
                    ' FieldIndex points into the full layout, and the grid row is 1-based. For
                    ' example, if display row 0 has FieldIndex 12, then layout row 12 gets
                    ' FieldGridRow 1.
                    objNAACCRLayout.Rows(CType(DTLayout.Rows(iIndx).Item("FieldIndex"), Integer)).Item("FieldGridRow") = iIndx + 1
                Next
                Dim editsetPreference As EDITSWrapper.EditsetPreference = objEditHelper.GetEditsetPreference(DisplayID)
                g_iCSCalculation = objDisplayHandler.GetCSPreference(DisplayID)
                ' When the edit configuration cannot be loaded, the flag records it for LoadLogin
                ' and the menus are restricted right away.
                If Not objEditHelper.LoadConfiguration(objEdset, editsetPreference, False) Then
                    m_bDisableMenus = True
                    DisableMDIMenu()
                    DisableMDIToolbar()
                    With AbstractPlusMDI
                        .MnuExit.Enabled = True
                        .MnuDisplayTypes.Enabled = True
                        .MnuAuditDisplay.Enabled = False
                        .MnuAdmin.Enabled = True
                    End With
                End If
            End If

            With AbstractPlusMDI
                ' The label shows the helper's current edit set name whether or not a reload
                ' happened.
                .tstEditSet.Text = My.Resources.EditSetTitle & objEditHelper.CurrentEditset.Name
                .tstEditSet.Visible = True
            End With

        Catch ex As Exception
            Log.Write("AbstractPlus\Main.SetEditSet", ex.Message, True)
            ' DTLayout starts as a new table and is only reassigned by GetDisplayEntryTable. It is
            ' Nothing only if that call returned Nothing, and only then does the application stop;
            ' otherwise the message is shown and execution continues.
            If DTLayout Is Nothing Then
                MessageBox.Show("Application found severe error." & vbCrLf & _
                                "Application cannot continue. " & vbCrLf & vbCrLf & _
                                "Please see error log file")
                End
            Else
                MessageBox.Show(ex.Message)
            End If


        End Try

    End Sub

    Public Function ReplaceOldAbsPlus(ByVal Str As String) As String
        ' Replaces every occurrence. For example, "C:\AbstractPlus3\Data" becomes
        ' "C:\AbstractPlus\Data".
        Return Str.Replace("AbstractPlus3", "AbstractPlus")
    End Function

    ''' <summary>
    ''' Returns the MDI to its idle look: progress bar reset and hidden, status text "ready",
    ''' default cursor. Errors are only logged.
    ''' </summary>
    Public Sub RefreshMDI()

        Try
            With AbstractPlusMDI
                .ProgressBar.Value = 0
                .ProgressBar.Style = ProgressBarStyle.Continuous
                .ProgressBar.Visible = False
                .tsStatus.Text = My.Resources.StatusLabelReady
                .Cursor = Cursors.Default
            End With

        Catch ex As Exception
            Log.Write("AbstractPlus\Main.RefreshMDI", True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Disables the whole menu strip and, one by one, the drop-down items of the File, Admin,
    ''' Auditor, Utilities, Report and Options menus.
    ''' </summary>
    Public Sub DisableMDIMenu()

        With AbstractPlusMDI
            .MenuStrip.Enabled = False
            With .FileMenu
                For Each child As ToolStripItem In .DropDownItems
                    child.Enabled = False
                Next child
            End With

            With .AdminMenu
                For Each child As ToolStripItem In .DropDownItems
                    child.Enabled = False
                Next child
            End With

            With .AuditorMenu
                For Each child As ToolStripItem In .DropDownItems
                    child.Enabled = False
                Next child
            End With

            With .UtilitiesMenu
                For Each child As ToolStripItem In .DropDownItems
                    child.Enabled = False
                Next child
            End With

            With .ReportMenu
                For Each child As ToolStripItem In .DropDownItems
                    child.Enabled = False
                Next child
            End With

            With .OptionsMenu
                For Each child As ToolStripItem In .DropDownItems
                    child.Enabled = False
                Next child
            End With

            With .HelpMenu
                For Each child As ToolStripItem In .DropDownItems
                Next child
            End With
        End With

    End Sub

    ''' <summary>
    ''' Enables the menu strip and the items of every menu, then switches off what needs an active
    ''' entry form or a matching audit database. LoadLogin's restricted mode calls the Disable
    ''' counterparts instead.
    ''' </summary>
    Public Sub EnableMDIMenu()

        Try
            With AbstractPlusMDI
                .MenuStrip.Enabled = True
                'set Open and exit enabled
                With .FileMenu
                    For Each child As ToolStripItem In .DropDownItems
                        child.Enabled = True
                    Next child
                End With
                'not until there is an active entry form
                .MnuCopyAbstract.Enabled = False
                .MnuSaveAbstracts.Enabled = False
                .MnuPrintCurrent.Enabled = False
                .MnuCloseAbstract.Enabled = False

                'Enable admin menu options
                With .AdminMenu
                    For Each child As ToolStripItem In .DropDownItems
                        child.Enabled = True
                    Next child
                End With

                With .AuditorMenu
                    For Each child As ToolStripItem In .DropDownItems
                        child.Enabled = True
                    Next child
                End With

                ' The audit type is read from markers in the audit database name. For example,
                ' "Hosp_RECODE" turns the recode items on and the case find and reabstract items
                ' off. When no audit database is set, these items are left unchanged here.
                If Not String.IsNullOrEmpty(g_strAuditDBName) Then
                    'only make case find, recode and reabstract reports available if there are reports in live mode
                    If g_strAuditDBName.IndexOf("_CASEFIND", 0) >= 0 Then
                        .MnuCaseFind.Enabled = True
                        .MnuCaseFindReport.Enabled = True
                        .MnuExportCases.Enabled = True
                    Else
                        .MnuCaseFind.Enabled = False
                        .MnuCaseFindReport.Enabled = False
                        .MnuExportCases.Enabled = False
                    End If

                    If g_strAuditDBName.IndexOf("_RECODE", 0) >= 0 Then
                        .mnuRecode.Enabled = True
                        .MnuRecodingReport.Enabled = True
                        .mnuExportRecodes.Enabled = True
                    Else
                        .mnuRecode.Enabled = False
                        .MnuRecodingReport.Enabled = False
                        .mnuExportRecodes.Enabled = False

                    End If

                    If g_strAuditDBName.IndexOf("_REABSTRACT", 0) >= 0 Then
                        .MnuReabstract.Enabled = True
                        .MnuReabstractReport.Enabled = True
                        .MnuExportReAbstract.Enabled = True
                    Else
                        .MnuReabstract.Enabled = False
                        .MnuReabstractReport.Enabled = False
                        .MnuExportReAbstract.Enabled = False

                    End If
                End If

                With .UtilitiesMenu
                    For Each child As ToolStripItem In .DropDownItems
                        child.Enabled = True
                    Next child
                End With

                With .ReportMenu
                    For Each child As ToolStripItem In .DropDownItems
                        child.Enabled = True
                    Next child
                End With
                ' Dir with the Directory attribute returns an empty string when the help folder
                ' does not exist.
                If String.IsNullOrEmpty(Dir(objAppConfig.HelpFilePath, FileAttribute.Directory)) Then
                    .MnuReportGeneratorHelp.Enabled = False
                End If
                .MnuReportWizard.Enabled = False
                .MnuEditCustomReport.Enabled = False
                .MnuReportGeneratorHelp.Enabled = False

                With .OptionsMenu
                    For Each child As ToolStripItem In .DropDownItems
                        child.Enabled = True
                    Next child
                End With

                With .HelpMenu
                    For Each child As ToolStripItem In .DropDownItems
                        child.Enabled = True
                    Next child
                End With
            End With
            ' While the main form is visible, its window menus and buttons stay disabled except
            ' Close.
            If AbstractPlusMain.Visible = True Then
                WindowMenus.DisableWindowsMenus_ButtonsExceptClose(AbstractPlusMain)
            End If


        Catch ex As Exception
            Log.Write("AbstractPlus\Main.EnableMDIMenu", True, False)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Disables the toolbar and its menu-item buttons. The audit label stays visible only while the
    ''' audit connection is open.
    ''' </summary>
    Public Sub DisableMDIToolbar()
        Dim MenuStrip As ToolStripItem

        With AbstractPlusMDI
            .ToolStrip.Enabled = False
            For Each MenuStrip In .ToolStrip.Items
                ' Comparing full type names matches only items whose exact runtime type is
                ' ToolStripMenuItem, not subclasses of it.
                If MenuStrip.GetType.FullName = GetType(ToolStripMenuItem).FullName Then
                    MenuStrip.Enabled = False
                End If
            Next

            If dbConnection.Audit.State = System.Data.ConnectionState.Open Then
                .lblAuditDBName.Visible = True
            Else
                .lblAuditDBName.Visible = False
            End If
        End With

    End Sub

    ''' <summary>
    ''' Mirror of DisableMDIToolbar. It also keeps the copy button and the abstract-specific items
    ''' off until an entry form is active.
    ''' </summary>
    Public Sub EnableMDIToolbar()
        Dim MenuStrip As ToolStripItem

        Try
            With AbstractPlusMDI
                .ToolStrip.Enabled = True
                For Each MenuStrip In .ToolStrip.Items
                    If MenuStrip.GetType.FullName = GetType(ToolStripMenuItem).FullName Then
                        MenuStrip.Enabled = True
                    End If
                Next

                If dbConnection.Audit.State = System.Data.ConnectionState.Open Then
                    .lblAuditDBName.Visible = True
                Else
                    .lblAuditDBName.Visible = False
                End If
                'not until there is an active entry form
                .MnuCopyAbstract.Enabled = False
                .MnuSaveAbstracts.Enabled = False
                .MnuPrintCurrent.Enabled = False
                .MnuCloseAbstract.Enabled = False

                .TsbCopy.Enabled = False
            End With

        Catch ex As Exception
            Log.Write("AbstractPlus\Main.EnableMDIToolbar", True, False)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Closes any open audit connection and clears the audit names and type. It re-enables all
    ''' audit-type menu items, points the audit connection string back at the audit folder path,
    ''' saves settings and returns the MDI to idle.
    ''' </summary>
    Public Sub ResetAuditValues()
        Try
            If dbConnection.Audit.State = ConnectionState.Open Then
                ' Closing first means the connection is not left open after the names that
                ' describe it are cleared.
                dbConnection.Audit.Close()
            End If
            g_strAuditDBName = String.Empty
            g_strAuditDBNameFull = String.Empty
            g_sAuditType = String.Empty
            With AbstractPlusMDI
                .MnuCaseFind.Enabled = True
                .MnuCaseFindReport.Enabled = True
                .MnuExportCases.Enabled = True
                .mnuRecode.Enabled = True
                .MnuRecodingReport.Enabled = True
                .mnuExportRecodes.Enabled = True
                .MnuReabstract.Enabled = True
                .MnuReabstractReport.Enabled = True
                .MnuExportReAbstract.Enabled = True
            End With
            g_AuditConnString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & objAppConfig.AuditDatabasePath
            My.Settings.Save()
            AbstractPlusMDI.lblAuditDBName.Visible = False
            RefreshMDI()
        Catch ex As Exception
            Log.Write("AbstractPlus\Main.ResetAuditValues", ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' The connection string of the picked audit database (g_strAuditDBNameFull) in the audit folder.
    ''' </summary>
    Public Function PickedAuditConnString() As String
        ' With audit path "D:\Audit" and picked name "Site.mdb", the Data Source part reads
        ' "D:\Audit\Site.mdb". The provider and password come from globals.
        Return g_Provider & "; Data Source=" & objAppConfig.AuditDatabasePath & "\" & g_strAuditDBNameFull & "; Jet OLEDB:Database Password=" & g_DatabasePassword & ";"
    End Function

    ''' <summary>
    ''' Settings are saved before CopyUserSettingsToApp, so the copy sees the current values.
    ''' </summary>
    Public Sub UpdateUserConfig(ByVal strAppPath As String)

        Try
            My.Settings.Save()

            General.CopyUserSettingsToApp()

        Catch ex As Exception
            Log.Write("AbstractPlus\Main.ResetAuditValues", ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Returns the text after the last backslash: "C:\a\b.mdb" gives "b.mdb". A name with no
    ''' backslash comes back whole, a trailing backslash gives an empty string, and forward slashes
    ''' are not split.
    ''' </summary>
    Public Function ReturnFilename(ByVal Filename As String) As String
        Dim arrSplit() As String
        Dim strResults As String
        arrSplit = Filename.Split("\"c)

        strResults = arrSplit(UBound(arrSplit))

        Return strResults
    End Function

    ''' <summary>
    ''' Compares the staging and edit component versions, trimmed of null characters, with the
    ''' versions stored in the application options. A mismatch is logged and shown as a warning, but
    ''' the function still returns True; only an exception leaves it without a result.
    ''' </summary>
    Public Function ValidateExternalApps() As Boolean
        Dim strStagingVer As String
        Dim strEDITVer As String
        Dim strError As String

        Try
            strStagingVer = TrimNulls(objCStage.getVersion)
            strEDITVer = TrimNulls(objEditHelper.Version)

            If Not objApp.CSVersion = strStagingVer Then
                strError = String.Format("{0} {1} {2} {3}", My.Resources.VerCheckCSVerDLLMSG, strStagingVer, My.Resources.VerCheckCSVerDLLMSG2, objApp.CSVersion)
                Log.Write("AbstractPlus\Main.ValidateExternalApps", strError, True)
                MessageBox.Show(strError, My.Resources.VerCheckVersionDLLTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            If Not objApp.EDITSVersion = strEDITVer Then
                strError = String.Format("{0} {1} {2} {3}", My.Resources.VerCheckEDITSVerDLL, strEDITVer, My.Resources.VerCheckEDITSVerDLL2, objApp.EDITSVersion)
                MessageBox.Show(strError, My.Resources.VerCheckVersionDLLTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Log.Write("AbstractPlus\Main.ValidateExternalApps", objApp.EDITSVersion & " < > " & strEDITVer, True)
                Log.Write("AbstractPlus\Main.ValidateExternalApps", strError, True)
            End If

            Return True

        Catch ex As Exception
            Log.Write("AbstractPlus\Main.ValidateExternalApps", ex.Message, True)
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Returns the name attribute of the TitleExtension nodes under Application. When several
    ''' match, the last one wins. Any exception is logged and yields an empty string.
    ''' </summary>
    Public Function CheckForProjectTitle() As String
        Dim strTitleName As String = String.Empty
        Dim nodeList As XmlNodeList

        Try
            Dim xmlDoc As XmlDocument = New XmlDocument()

            nodeList = xmlDoc.SelectNodes("/Application/TitleExtension")
            For Each Node As XmlNode In nodeList
                strTitleName = Node.Attributes.GetNamedItem("name").Value
                Log.Write(String.Format("Application Title Extension Name: {0}", strTitleName), True, False)
            Next
            Return strTitleName
        Catch ex As Exception
            Log.Write("AbstractPlus\Main.CheckForProjectTitle", ex.Message, True)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns True only for the field numbers listed in the two conditions. For any other number,
    ''' execution reaches the end of the function, which returns Boolean's default False; for
    ''' example, 2860 gives True and 2861 gives False.
    ''' </summary>
    Public Function IsCSInputField(ByVal iFieldNum As Integer) As Boolean
        Try

            If iFieldNum = 2800 Or iFieldNum = 2810 Or iFieldNum = 2820 Or iFieldNum = 2830 Or iFieldNum = 2840 Or iFieldNum = 2850 Or iFieldNum = 2860 Or iFieldNum = 2870 Or iFieldNum = 2880 Or iFieldNum = 2890 Or iFieldNum = 2900 Or iFieldNum = 2910 Or iFieldNum = 2920 Or iFieldNum = 2930 Then
                Return True
            End If
            If iFieldNum = 2851 Or iFieldNum = 2852 Or iFieldNum = 2853 Or iFieldNum = 2854 Or iFieldNum = 2864 Or iFieldNum = 2865 Or iFieldNum = 2866 Or iFieldNum = 2867 Or iFieldNum = 2868 Or iFieldNum = 2869 Or iFieldNum = 2870 Or iFieldNum = 2871 Or iFieldNum = 2872 Or iFieldNum = 2873 Or iFieldNum = 2874 Or iFieldNum = 2875 Or iFieldNum = 2876 Or iFieldNum = 2877 Or iFieldNum = 2878 Or iFieldNum = 2879 Then
                Return True
            End If

        Catch ex As Exception
            Log.Write("AbstractPlus\Main.IsCSInputField", ex.Message, True)
            Throw ex
        End Try

    End Function

End Module
