Partial Class AbstractPlusMDI
  Inherits System.Windows.Forms.Form

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AbstractPlusMDI))
    Me.notepadProcess = New System.Diagnostics.Process()
    Me.MenuStrip = New System.Windows.Forms.MenuStrip()
    Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuNewAbstract = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuOpenAbstract = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuCopyAbstract = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuCloseAbstract = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
    Me.MnuSaveAbstracts = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuExtractAbstracts = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuImportAbstracts = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
    Me.MnuPrintCurrent = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuPrintAll = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
    Me.MnuBackupDB = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuRestore = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
    Me.MnuExit = New System.Windows.Forms.ToolStripMenuItem()
    Me.AdminMenu = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuAdmin = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuUsers = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
    Me.MnuPreferences = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuDisplayTypes = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
    Me.MnuAuditDisplay = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuManageDiscrepancyCodes = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuManageAuditDB = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
    Me.ManageMTypeRecordFieldToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ViewChangeLogMTypeRecordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
    Me.ViewExportLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.AuditorMenu = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuAuditor = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
    Me.MnuCaseFind = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuCaseFindReport = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuTumorsPre = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuDetailTumorsPre = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuCasefindingPre = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuTumorPost = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuDetailTumorsPost = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuCasefindingPost = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuReportedTumors = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuSourceGraph = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuExportCases = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
    Me.MnuReabstract = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuReabstractReport = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuReabsPatientPre = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuReabsResultsPre = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuReabsGraphPre = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuReabsPatientPost = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuReabsResultsPost = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuReabsGraphPost = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuReabsListing = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuExportReAbstract = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuRecode = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuRecodingReport = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuRecodePaitentPre = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuRecodePre = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuRecodeGraphPre = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuRecodePatientPost = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuRecodePost = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuRecodeGraphPost = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuRecodePatient = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuExportRecodes = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
    Me.MnuCloseAuditDB = New System.Windows.Forms.ToolStripMenuItem()
    Me.UtilitiesMenu = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuBatchRecheck = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuDoctorQuerySys = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
    Me.MnuManageHospCodes = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuImportHospitalCodes = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuEditHospitalCodes = New System.Windows.Forms.ToolStripMenuItem()
    Me.ExportHospitalCodes = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuManageDQSCodes = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuImportDoctorCodes = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuEditDoctorCodes = New System.Windows.Forms.ToolStripMenuItem()
    Me.ExportDoctorCodes = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuDeleteAbstract = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
    Me.MnuNotePad = New System.Windows.Forms.ToolStripMenuItem()
    Me.ReportMenu = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuAccessionRegister = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuPatientIndex = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuSelectedCases = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuStatusReport = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuCompletionStatus = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuReportWizard = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuEditCustomReport = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuViewCustomReports = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuReportGeneratorHelp = New System.Windows.Forms.ToolStripMenuItem()
    Me.OptionsMenu = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuShowEDITErrors = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuShowMessages = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuChallenge = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuChangeLanguage = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuChangePassword = New System.Windows.Forms.ToolStripMenuItem()
    Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem()
    Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.SearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
    Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
    Me.tsmiWhatsNew = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator()
    Me.MnuSEERHeme = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
    Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
    Me.ViewUpdateHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.tstEditSet = New System.Windows.Forms.ToolStripTextBox()
    Me.ToolStrip = New System.Windows.Forms.ToolStrip()
    Me.TsbNewAbstract = New System.Windows.Forms.ToolStripButton()
    Me.TsbOpenFindAbstract = New System.Windows.Forms.ToolStripButton()
    Me.TsbCloseAbstract = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.TsbSave = New System.Windows.Forms.ToolStripButton()
    Me.TsbPrintCurrent = New System.Windows.Forms.ToolStripButton()
    Me.TsbCopy = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
    Me.TsbReCheckEDITS = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
    Me.TsbDoctor = New System.Windows.Forms.ToolStripButton()
    Me.TsbImport = New System.Windows.Forms.ToolStripButton()
    Me.TsbExport = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
    Me.TsbSearchHelp = New System.Windows.Forms.ToolStripButton()
    Me.tsbHemeDB = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
    Me.lblAuditDBName = New System.Windows.Forms.ToolStripLabel()
    Me.HelpProvider = New System.Windows.Forms.HelpProvider()
    Me.StatusStrip = New System.Windows.Forms.StatusStrip()
    Me.tsStatus = New System.Windows.Forms.ToolStripStatusLabel()
    Me.tsEditErrCnt = New System.Windows.Forms.ToolStripStatusLabel()
    Me.tsCompletionStatus = New System.Windows.Forms.ToolStripStatusLabel()
    Me.tsDate = New System.Windows.Forms.ToolStripStatusLabel()
    Me.tsUser = New System.Windows.Forms.ToolStripStatusLabel()
    Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
    Me.AbsHelpProvider = New System.Windows.Forms.HelpProvider()
    Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
    Me.ReportHelpProvider = New System.Windows.Forms.HelpProvider()
    Me.ReportDemoProcess = New System.Diagnostics.Process()
    Me.MenuStrip.SuspendLayout()
    Me.ToolStrip.SuspendLayout()
    Me.StatusStrip.SuspendLayout()
    Me.SuspendLayout()
    '
    'notepadProcess
    '
    Me.notepadProcess.StartInfo.Domain = ""
    Me.notepadProcess.StartInfo.FileName = "notepad.exe"
    Me.notepadProcess.StartInfo.LoadUserProfile = False
    Me.notepadProcess.StartInfo.Password = Nothing
    Me.notepadProcess.StartInfo.StandardErrorEncoding = Nothing
    Me.notepadProcess.StartInfo.StandardOutputEncoding = Nothing
    Me.notepadProcess.StartInfo.UserName = ""
    Me.notepadProcess.SynchronizingObject = Me
    '
    'MenuStrip
    '
    resources.ApplyResources(Me.MenuStrip, "MenuStrip")
    Me.MenuStrip.BackColor = System.Drawing.SystemColors.Control
    Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.AdminMenu, Me.AuditorMenu, Me.UtilitiesMenu, Me.ReportMenu, Me.OptionsMenu, Me.HelpMenu, Me.tstEditSet})
    Me.MenuStrip.Name = "MenuStrip"
    Me.AbsHelpProvider.SetShowHelp(Me.MenuStrip, CType(resources.GetObject("MenuStrip.ShowHelp"), Boolean))
    Me.HelpProvider.SetShowHelp(Me.MenuStrip, CType(resources.GetObject("MenuStrip.ShowHelp1"), Boolean))
    Me.ReportHelpProvider.SetShowHelp(Me.MenuStrip, CType(resources.GetObject("MenuStrip.ShowHelp2"), Boolean))
    '
    'FileMenu
    '
    Me.FileMenu.BackColor = System.Drawing.SystemColors.Control
    Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuNewAbstract, Me.MnuOpenAbstract, Me.MnuCopyAbstract, Me.MnuCloseAbstract, Me.ToolStripSeparator3, Me.MnuSaveAbstracts, Me.MnuExtractAbstracts, Me.MnuImportAbstracts, Me.ToolStripSeparator4, Me.MnuPrintCurrent, Me.MnuPrintAll, Me.ToolStripSeparator5, Me.MnuBackupDB, Me.MnuRestore, Me.ToolStripSeparator7, Me.MnuExit})
    resources.ApplyResources(Me.FileMenu, "FileMenu")
    Me.FileMenu.Name = "FileMenu"
    '
    'MnuNewAbstract
    '
    resources.ApplyResources(Me.MnuNewAbstract, "MnuNewAbstract")
    Me.MnuNewAbstract.Name = "MnuNewAbstract"
    '
    'MnuOpenAbstract
    '
    Me.MnuOpenAbstract.BackColor = System.Drawing.SystemColors.Control
    resources.ApplyResources(Me.MnuOpenAbstract, "MnuOpenAbstract")
    Me.MnuOpenAbstract.Name = "MnuOpenAbstract"
    '
    'MnuCopyAbstract
    '
    Me.MnuCopyAbstract.BackColor = System.Drawing.SystemColors.Control
    resources.ApplyResources(Me.MnuCopyAbstract, "MnuCopyAbstract")
    Me.MnuCopyAbstract.Image = My.Resources.Resources.page_copy
    Me.MnuCopyAbstract.Name = "MnuCopyAbstract"
    '
    'MnuCloseAbstract
    '
    resources.ApplyResources(Me.MnuCloseAbstract, "MnuCloseAbstract")
    Me.MnuCloseAbstract.Image = My.Resources.Resources.door
    Me.MnuCloseAbstract.Name = "MnuCloseAbstract"
    '
    'ToolStripSeparator3
    '
    Me.ToolStripSeparator3.BackColor = System.Drawing.SystemColors.InactiveCaptionText
    Me.ToolStripSeparator3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
    Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
    resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
    '
    'MnuSaveAbstracts
    '
    Me.MnuSaveAbstracts.BackColor = System.Drawing.SystemColors.Control
    resources.ApplyResources(Me.MnuSaveAbstracts, "MnuSaveAbstracts")
    Me.MnuSaveAbstracts.Image = My.Resources.Resources.disk
    Me.MnuSaveAbstracts.Name = "MnuSaveAbstracts"
    '
    'MnuExtractAbstracts
    '
    resources.ApplyResources(Me.MnuExtractAbstracts, "MnuExtractAbstracts")
    Me.MnuExtractAbstracts.Image = My.Resources.Resources.Export
    Me.MnuExtractAbstracts.Name = "MnuExtractAbstracts"
    '
    'MnuImportAbstracts
    '
    resources.ApplyResources(Me.MnuImportAbstracts, "MnuImportAbstracts")
    Me.MnuImportAbstracts.Image = My.Resources.Resources.Import
    Me.MnuImportAbstracts.Name = "MnuImportAbstracts"
    '
    'ToolStripSeparator4
    '
    Me.ToolStripSeparator4.BackColor = System.Drawing.SystemColors.InactiveCaptionText
    Me.ToolStripSeparator4.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
    Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
    resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
    '
    'MnuPrintCurrent
    '
    Me.MnuPrintCurrent.BackColor = System.Drawing.SystemColors.Control
    resources.ApplyResources(Me.MnuPrintCurrent, "MnuPrintCurrent")
    Me.MnuPrintCurrent.Image = My.Resources.Resources.printer
    Me.MnuPrintCurrent.Name = "MnuPrintCurrent"
    '
    'MnuPrintAll
    '
    Me.MnuPrintAll.BackColor = System.Drawing.SystemColors.Control
    resources.ApplyResources(Me.MnuPrintAll, "MnuPrintAll")
    Me.MnuPrintAll.Name = "MnuPrintAll"
    '
    'ToolStripSeparator5
    '
    Me.ToolStripSeparator5.BackColor = System.Drawing.SystemColors.InactiveCaptionText
    Me.ToolStripSeparator5.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
    Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
    resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
    '
    'MnuBackupDB
    '
    resources.ApplyResources(Me.MnuBackupDB, "MnuBackupDB")
    Me.MnuBackupDB.Image = My.Resources.Resources.database_save
    Me.MnuBackupDB.Name = "MnuBackupDB"
    '
    'MnuRestore
    '
    resources.ApplyResources(Me.MnuRestore, "MnuRestore")
    Me.MnuRestore.Image = My.Resources.Resources.database_refresh
    Me.MnuRestore.Name = "MnuRestore"
    '
    'ToolStripSeparator7
    '
    Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
    resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
    '
    'MnuExit
    '
    Me.MnuExit.BackColor = System.Drawing.SystemColors.Control
    resources.ApplyResources(Me.MnuExit, "MnuExit")
    Me.MnuExit.Image = My.Resources.Resources.door_out
    Me.MnuExit.Name = "MnuExit"
    '
    'AdminMenu
    '
    Me.AdminMenu.BackColor = System.Drawing.SystemColors.Control
    Me.AdminMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuAdmin, Me.MnuUsers, Me.ToolStripSeparator6, Me.MnuPreferences, Me.MnuDisplayTypes, Me.ToolStripSeparator9, Me.MnuAuditDisplay, Me.MnuManageDiscrepancyCodes, Me.MnuManageAuditDB, Me.ToolStripSeparator22, Me.ManageMTypeRecordFieldToolStripMenuItem, Me.ViewChangeLogMTypeRecordToolStripMenuItem, Me.ToolStripSeparator21, Me.ViewExportLogToolStripMenuItem})
    resources.ApplyResources(Me.AdminMenu, "AdminMenu")
    Me.AdminMenu.Name = "AdminMenu"
    '
    'MnuAdmin
    '
    resources.ApplyResources(Me.MnuAdmin, "MnuAdmin")
    Me.MnuAdmin.Image = My.Resources.Resources.security
    Me.MnuAdmin.Name = "MnuAdmin"
    '
    'MnuUsers
    '
    Me.MnuUsers.BackColor = System.Drawing.SystemColors.Control
    resources.ApplyResources(Me.MnuUsers, "MnuUsers")
    Me.MnuUsers.Image = My.Resources.Resources.group
    Me.MnuUsers.Name = "MnuUsers"
    '
    'ToolStripSeparator6
    '
    Me.ToolStripSeparator6.BackColor = System.Drawing.SystemColors.InactiveCaptionText
    Me.ToolStripSeparator6.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
    Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
    resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
    '
    'MnuPreferences
    '
    resources.ApplyResources(Me.MnuPreferences, "MnuPreferences")
    Me.MnuPreferences.Image = My.Resources.Resources.Properties
    Me.MnuPreferences.Name = "MnuPreferences"
    '
    'MnuDisplayTypes
    '
    resources.ApplyResources(Me.MnuDisplayTypes, "MnuDisplayTypes")
    Me.MnuDisplayTypes.Name = "MnuDisplayTypes"
    '
    'ToolStripSeparator9
    '
    Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
    resources.ApplyResources(Me.ToolStripSeparator9, "ToolStripSeparator9")
    '
    'MnuAuditDisplay
    '
    resources.ApplyResources(Me.MnuAuditDisplay, "MnuAuditDisplay")
    Me.MnuAuditDisplay.Image = My.Resources.Resources.monitor_edit
    Me.MnuAuditDisplay.Name = "MnuAuditDisplay"
    '
    'MnuManageDiscrepancyCodes
    '
    resources.ApplyResources(Me.MnuManageDiscrepancyCodes, "MnuManageDiscrepancyCodes")
    Me.MnuManageDiscrepancyCodes.Image = My.Resources.Resources.table_pencil
    Me.MnuManageDiscrepancyCodes.Name = "MnuManageDiscrepancyCodes"
    '
    'MnuManageAuditDB
    '
    resources.ApplyResources(Me.MnuManageAuditDB, "MnuManageAuditDB")
    Me.MnuManageAuditDB.Image = My.Resources.Resources.database_edit
    Me.MnuManageAuditDB.Name = "MnuManageAuditDB"
    '
    'ToolStripSeparator22
    '
    Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
    resources.ApplyResources(Me.ToolStripSeparator22, "ToolStripSeparator22")
    '
    'ManageMTypeRecordFieldToolStripMenuItem
    '
    Me.ManageMTypeRecordFieldToolStripMenuItem.Name = "ManageMTypeRecordFieldToolStripMenuItem"
    resources.ApplyResources(Me.ManageMTypeRecordFieldToolStripMenuItem, "ManageMTypeRecordFieldToolStripMenuItem")
    '
    'ViewChangeLogMTypeRecordToolStripMenuItem
    '
    Me.ViewChangeLogMTypeRecordToolStripMenuItem.Name = "ViewChangeLogMTypeRecordToolStripMenuItem"
    resources.ApplyResources(Me.ViewChangeLogMTypeRecordToolStripMenuItem, "ViewChangeLogMTypeRecordToolStripMenuItem")
    '
    'ToolStripSeparator21
    '
    Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
    resources.ApplyResources(Me.ToolStripSeparator21, "ToolStripSeparator21")
    '
    'ViewExportLogToolStripMenuItem
    '
    Me.ViewExportLogToolStripMenuItem.Name = "ViewExportLogToolStripMenuItem"
    resources.ApplyResources(Me.ViewExportLogToolStripMenuItem, "ViewExportLogToolStripMenuItem")
    '
    'AuditorMenu
    '
    Me.AuditorMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuAuditor, Me.ToolStripSeparator14, Me.MnuCaseFind, Me.MnuCaseFindReport, Me.MnuExportCases, Me.ToolStripSeparator15, Me.MnuReabstract, Me.MnuReabstractReport, Me.MnuExportReAbstract, Me.ToolStripSeparator18, Me.mnuRecode, Me.MnuRecodingReport, Me.mnuExportRecodes, Me.ToolStripSeparator10, Me.MnuCloseAuditDB})
    resources.ApplyResources(Me.AuditorMenu, "AuditorMenu")
    Me.AuditorMenu.Name = "AuditorMenu"
    '
    'MnuAuditor
    '
    resources.ApplyResources(Me.MnuAuditor, "MnuAuditor")
    Me.MnuAuditor.Image = My.Resources.Resources.Shield_Check
    Me.MnuAuditor.Name = "MnuAuditor"
    '
    'ToolStripSeparator14
    '
    Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
    resources.ApplyResources(Me.ToolStripSeparator14, "ToolStripSeparator14")
    '
    'MnuCaseFind
    '
    resources.ApplyResources(Me.MnuCaseFind, "MnuCaseFind")
    Me.MnuCaseFind.Name = "MnuCaseFind"
    '
    'MnuCaseFindReport
    '
    Me.MnuCaseFindReport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTumorsPre, Me.mnuDetailTumorsPre, Me.mnuCasefindingPre, Me.mnuTumorPost, Me.mnuDetailTumorsPost, Me.mnuCasefindingPost, Me.mnuReportedTumors, Me.mnuSourceGraph})
    resources.ApplyResources(Me.MnuCaseFindReport, "MnuCaseFindReport")
    Me.MnuCaseFindReport.Name = "MnuCaseFindReport"
    '
    'mnuTumorsPre
    '
    Me.mnuTumorsPre.Image = My.Resources.Resources.report2
    Me.mnuTumorsPre.Name = "mnuTumorsPre"
    resources.ApplyResources(Me.mnuTumorsPre, "mnuTumorsPre")
    '
    'mnuDetailTumorsPre
    '
    Me.mnuDetailTumorsPre.Image = My.Resources.Resources.report_user
    Me.mnuDetailTumorsPre.Name = "mnuDetailTumorsPre"
    resources.ApplyResources(Me.mnuDetailTumorsPre, "mnuDetailTumorsPre")
    '
    'mnuCasefindingPre
    '
    Me.mnuCasefindingPre.Image = My.Resources.Resources.report2
    Me.mnuCasefindingPre.Name = "mnuCasefindingPre"
    resources.ApplyResources(Me.mnuCasefindingPre, "mnuCasefindingPre")
    '
    'mnuTumorPost
    '
    Me.mnuTumorPost.Image = My.Resources.Resources.report2
    Me.mnuTumorPost.Name = "mnuTumorPost"
    resources.ApplyResources(Me.mnuTumorPost, "mnuTumorPost")
    '
    'mnuDetailTumorsPost
    '
    Me.mnuDetailTumorsPost.Image = My.Resources.Resources.report_user
    Me.mnuDetailTumorsPost.Name = "mnuDetailTumorsPost"
    resources.ApplyResources(Me.mnuDetailTumorsPost, "mnuDetailTumorsPost")
    '
    'mnuCasefindingPost
    '
    Me.mnuCasefindingPost.Image = My.Resources.Resources.report2
    Me.mnuCasefindingPost.Name = "mnuCasefindingPost"
    resources.ApplyResources(Me.mnuCasefindingPost, "mnuCasefindingPost")
    '
    'mnuReportedTumors
    '
    Me.mnuReportedTumors.Image = My.Resources.Resources.report_minus
    Me.mnuReportedTumors.Name = "mnuReportedTumors"
    resources.ApplyResources(Me.mnuReportedTumors, "mnuReportedTumors")
    '
    'mnuSourceGraph
    '
    Me.mnuSourceGraph.Image = My.Resources.Resources.chart_pie
    Me.mnuSourceGraph.Name = "mnuSourceGraph"
    resources.ApplyResources(Me.mnuSourceGraph, "mnuSourceGraph")
    '
    'MnuExportCases
    '
    resources.ApplyResources(Me.MnuExportCases, "MnuExportCases")
    Me.MnuExportCases.Name = "MnuExportCases"
    '
    'ToolStripSeparator15
    '
    Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
    resources.ApplyResources(Me.ToolStripSeparator15, "ToolStripSeparator15")
    '
    'MnuReabstract
    '
    resources.ApplyResources(Me.MnuReabstract, "MnuReabstract")
    Me.MnuReabstract.Image = My.Resources.Resources.page_edit
    Me.MnuReabstract.Name = "MnuReabstract"
    '
    'MnuReabstractReport
    '
    Me.MnuReabstractReport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuReabsPatientPre, Me.mnuReabsResultsPre, Me.mnuReabsGraphPre, Me.mnuReabsPatientPost, Me.mnuReabsResultsPost, Me.mnuReabsGraphPost, Me.mnuReabsListing})
    resources.ApplyResources(Me.MnuReabstractReport, "MnuReabstractReport")
    Me.MnuReabstractReport.Name = "MnuReabstractReport"
    '
    'mnuReabsPatientPre
    '
    Me.mnuReabsPatientPre.Image = My.Resources.Resources.report_user
    Me.mnuReabsPatientPre.Name = "mnuReabsPatientPre"
    resources.ApplyResources(Me.mnuReabsPatientPre, "mnuReabsPatientPre")
    '
    'mnuReabsResultsPre
    '
    Me.mnuReabsResultsPre.Image = My.Resources.Resources.report2
    Me.mnuReabsResultsPre.Name = "mnuReabsResultsPre"
    resources.ApplyResources(Me.mnuReabsResultsPre, "mnuReabsResultsPre")
    '
    'mnuReabsGraphPre
    '
    Me.mnuReabsGraphPre.Image = My.Resources.Resources.ReportWithGraph
    Me.mnuReabsGraphPre.Name = "mnuReabsGraphPre"
    resources.ApplyResources(Me.mnuReabsGraphPre, "mnuReabsGraphPre")
    '
    'mnuReabsPatientPost
    '
    Me.mnuReabsPatientPost.Image = My.Resources.Resources.report_user
    Me.mnuReabsPatientPost.Name = "mnuReabsPatientPost"
    resources.ApplyResources(Me.mnuReabsPatientPost, "mnuReabsPatientPost")
    '
    'mnuReabsResultsPost
    '
    Me.mnuReabsResultsPost.Image = My.Resources.Resources.report2
    Me.mnuReabsResultsPost.Name = "mnuReabsResultsPost"
    resources.ApplyResources(Me.mnuReabsResultsPost, "mnuReabsResultsPost")
    '
    'mnuReabsGraphPost
    '
    Me.mnuReabsGraphPost.Image = My.Resources.Resources.ReportWithGraph
    Me.mnuReabsGraphPost.Name = "mnuReabsGraphPost"
    resources.ApplyResources(Me.mnuReabsGraphPost, "mnuReabsGraphPost")
    '
    'mnuReabsListing
    '
    Me.mnuReabsListing.Image = My.Resources.Resources.page_white_text
    Me.mnuReabsListing.Name = "mnuReabsListing"
    resources.ApplyResources(Me.mnuReabsListing, "mnuReabsListing")
    '
    'MnuExportReAbstract
    '
    resources.ApplyResources(Me.MnuExportReAbstract, "MnuExportReAbstract")
    Me.MnuExportReAbstract.Name = "MnuExportReAbstract"
    '
    'ToolStripSeparator18
    '
    Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
    resources.ApplyResources(Me.ToolStripSeparator18, "ToolStripSeparator18")
    '
    'mnuRecode
    '
    resources.ApplyResources(Me.mnuRecode, "mnuRecode")
    Me.mnuRecode.Name = "mnuRecode"
    '
    'MnuRecodingReport
    '
    Me.MnuRecodingReport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRecodePaitentPre, Me.mnuRecodePre, Me.mnuRecodeGraphPre, Me.mnuRecodePatientPost, Me.mnuRecodePost, Me.mnuRecodeGraphPost, Me.mnuRecodePatient})
    resources.ApplyResources(Me.MnuRecodingReport, "MnuRecodingReport")
    Me.MnuRecodingReport.Name = "MnuRecodingReport"
    '
    'mnuRecodePaitentPre
    '
    Me.mnuRecodePaitentPre.Image = My.Resources.Resources.report_user
    Me.mnuRecodePaitentPre.Name = "mnuRecodePaitentPre"
    resources.ApplyResources(Me.mnuRecodePaitentPre, "mnuRecodePaitentPre")
    '
    'mnuRecodePre
    '
    Me.mnuRecodePre.Image = My.Resources.Resources.report2
    Me.mnuRecodePre.Name = "mnuRecodePre"
    resources.ApplyResources(Me.mnuRecodePre, "mnuRecodePre")
    '
    'mnuRecodeGraphPre
    '
    Me.mnuRecodeGraphPre.Image = My.Resources.Resources.ReportWithGraph
    Me.mnuRecodeGraphPre.Name = "mnuRecodeGraphPre"
    resources.ApplyResources(Me.mnuRecodeGraphPre, "mnuRecodeGraphPre")
    '
    'mnuRecodePatientPost
    '
    Me.mnuRecodePatientPost.Image = My.Resources.Resources.report_user
    Me.mnuRecodePatientPost.Name = "mnuRecodePatientPost"
    resources.ApplyResources(Me.mnuRecodePatientPost, "mnuRecodePatientPost")
    '
    'mnuRecodePost
    '
    Me.mnuRecodePost.Image = My.Resources.Resources.report2
    Me.mnuRecodePost.Name = "mnuRecodePost"
    resources.ApplyResources(Me.mnuRecodePost, "mnuRecodePost")
    '
    'mnuRecodeGraphPost
    '
    Me.mnuRecodeGraphPost.Image = My.Resources.Resources.ReportWithGraph
    Me.mnuRecodeGraphPost.Name = "mnuRecodeGraphPost"
    resources.ApplyResources(Me.mnuRecodeGraphPost, "mnuRecodeGraphPost")
    '
    'mnuRecodePatient
    '
    Me.mnuRecodePatient.Image = My.Resources.Resources.page_white_text
    Me.mnuRecodePatient.Name = "mnuRecodePatient"
    resources.ApplyResources(Me.mnuRecodePatient, "mnuRecodePatient")
    '
    'mnuExportRecodes
    '
    resources.ApplyResources(Me.mnuExportRecodes, "mnuExportRecodes")
    Me.mnuExportRecodes.Name = "mnuExportRecodes"
    '
    'ToolStripSeparator10
    '
    Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
    resources.ApplyResources(Me.ToolStripSeparator10, "ToolStripSeparator10")
    '
    'MnuCloseAuditDB
    '
    Me.MnuCloseAuditDB.Image = My.Resources.Resources.database_save
    Me.MnuCloseAuditDB.Name = "MnuCloseAuditDB"
    resources.ApplyResources(Me.MnuCloseAuditDB, "MnuCloseAuditDB")
    '
    'UtilitiesMenu
    '
    Me.UtilitiesMenu.BackColor = System.Drawing.SystemColors.Control
    Me.UtilitiesMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuBatchRecheck, Me.MnuDoctorQuerySys, Me.ToolStripSeparator11, Me.MnuManageHospCodes, Me.MnuManageDQSCodes, Me.MnuDeleteAbstract, Me.ToolStripSeparator16, Me.MnuNotePad})
    resources.ApplyResources(Me.UtilitiesMenu, "UtilitiesMenu")
    Me.UtilitiesMenu.Name = "UtilitiesMenu"
    '
    'MnuBatchRecheck
    '
    resources.ApplyResources(Me.MnuBatchRecheck, "MnuBatchRecheck")
    Me.MnuBatchRecheck.Image = My.Resources.Resources.refresh
    Me.MnuBatchRecheck.Name = "MnuBatchRecheck"
    '
    'MnuDoctorQuerySys
    '
    resources.ApplyResources(Me.MnuDoctorQuerySys, "MnuDoctorQuerySys")
    Me.MnuDoctorQuerySys.Image = My.Resources.Resources.doctor_32
    Me.MnuDoctorQuerySys.Name = "MnuDoctorQuerySys"
    '
    'ToolStripSeparator11
    '
    Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
    resources.ApplyResources(Me.ToolStripSeparator11, "ToolStripSeparator11")
    '
    'MnuManageHospCodes
    '
    Me.MnuManageHospCodes.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuImportHospitalCodes, Me.MnuEditHospitalCodes, Me.ExportHospitalCodes})
    resources.ApplyResources(Me.MnuManageHospCodes, "MnuManageHospCodes")
    Me.MnuManageHospCodes.Image = My.Resources.Resources.building
    Me.MnuManageHospCodes.Name = "MnuManageHospCodes"
    '
    'MnuImportHospitalCodes
    '
    Me.MnuImportHospitalCodes.Image = My.Resources.Resources.Import
    Me.MnuImportHospitalCodes.Name = "MnuImportHospitalCodes"
    resources.ApplyResources(Me.MnuImportHospitalCodes, "MnuImportHospitalCodes")
    '
    'MnuEditHospitalCodes
    '
    resources.ApplyResources(Me.MnuEditHospitalCodes, "MnuEditHospitalCodes")
    Me.MnuEditHospitalCodes.Name = "MnuEditHospitalCodes"
    '
    'ExportHospitalCodes
    '
    Me.ExportHospitalCodes.Image = My.Resources.Resources.Export
    Me.ExportHospitalCodes.Name = "ExportHospitalCodes"
    resources.ApplyResources(Me.ExportHospitalCodes, "ExportHospitalCodes")
    '
    'MnuManageDQSCodes
    '
    Me.MnuManageDQSCodes.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuImportDoctorCodes, Me.MnuEditDoctorCodes, Me.ExportDoctorCodes})
    resources.ApplyResources(Me.MnuManageDQSCodes, "MnuManageDQSCodes")
    Me.MnuManageDQSCodes.Image = My.Resources.Resources.doctor_assistant_32
    Me.MnuManageDQSCodes.Name = "MnuManageDQSCodes"
    '
    'MnuImportDoctorCodes
    '
    Me.MnuImportDoctorCodes.Image = My.Resources.Resources.Import
    Me.MnuImportDoctorCodes.Name = "MnuImportDoctorCodes"
    resources.ApplyResources(Me.MnuImportDoctorCodes, "MnuImportDoctorCodes")
    '
    'MnuEditDoctorCodes
    '
    resources.ApplyResources(Me.MnuEditDoctorCodes, "MnuEditDoctorCodes")
    Me.MnuEditDoctorCodes.Name = "MnuEditDoctorCodes"
    '
    'ExportDoctorCodes
    '
    Me.ExportDoctorCodes.Image = My.Resources.Resources.Export
    Me.ExportDoctorCodes.Name = "ExportDoctorCodes"
    resources.ApplyResources(Me.ExportDoctorCodes, "ExportDoctorCodes")
    '
    'MnuDeleteAbstract
    '
    resources.ApplyResources(Me.MnuDeleteAbstract, "MnuDeleteAbstract")
    Me.MnuDeleteAbstract.Image = My.Resources.Resources.delete
    Me.MnuDeleteAbstract.Name = "MnuDeleteAbstract"
    '
    'ToolStripSeparator16
    '
    Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
    resources.ApplyResources(Me.ToolStripSeparator16, "ToolStripSeparator16")
    '
    'MnuNotePad
    '
    resources.ApplyResources(Me.MnuNotePad, "MnuNotePad")
    Me.MnuNotePad.Image = My.Resources.Resources.note_go
    Me.MnuNotePad.Name = "MnuNotePad"
    '
    'ReportMenu
    '
    Me.ReportMenu.BackColor = System.Drawing.SystemColors.Control
    Me.ReportMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuAccessionRegister, Me.MnuPatientIndex, Me.MnuSelectedCases, Me.MnuStatusReport, Me.MnuCompletionStatus, Me.MnuReportWizard, Me.MnuEditCustomReport, Me.MnuViewCustomReports, Me.MnuReportGeneratorHelp})
    resources.ApplyResources(Me.ReportMenu, "ReportMenu")
    Me.ReportMenu.Name = "ReportMenu"
    '
    'MnuAccessionRegister
    '
    resources.ApplyResources(Me.MnuAccessionRegister, "MnuAccessionRegister")
    Me.MnuAccessionRegister.Image = My.Resources.Resources.report
    Me.MnuAccessionRegister.Name = "MnuAccessionRegister"
    '
    'MnuPatientIndex
    '
    resources.ApplyResources(Me.MnuPatientIndex, "MnuPatientIndex")
    Me.MnuPatientIndex.Image = My.Resources.Resources.report_user
    Me.MnuPatientIndex.Name = "MnuPatientIndex"
    '
    'MnuSelectedCases
    '
    resources.ApplyResources(Me.MnuSelectedCases, "MnuSelectedCases")
    Me.MnuSelectedCases.Image = My.Resources.Resources.report
    Me.MnuSelectedCases.Name = "MnuSelectedCases"
    '
    'MnuStatusReport
    '
    resources.ApplyResources(Me.MnuStatusReport, "MnuStatusReport")
    Me.MnuStatusReport.Image = My.Resources.Resources.report
    Me.MnuStatusReport.Name = "MnuStatusReport"
    '
    'MnuCompletionStatus
    '
    resources.ApplyResources(Me.MnuCompletionStatus, "MnuCompletionStatus")
    Me.MnuCompletionStatus.Image = My.Resources.Resources.report
    Me.MnuCompletionStatus.Name = "MnuCompletionStatus"
    '
    'MnuReportWizard
    '
    resources.ApplyResources(Me.MnuReportWizard, "MnuReportWizard")
    Me.MnuReportWizard.Image = My.Resources.Resources.Wizard
    Me.MnuReportWizard.Name = "MnuReportWizard"
    '
    'MnuEditCustomReport
    '
    resources.ApplyResources(Me.MnuEditCustomReport, "MnuEditCustomReport")
    Me.MnuEditCustomReport.Image = My.Resources.Resources.wand_pencil
    Me.MnuEditCustomReport.Name = "MnuEditCustomReport"
    '
    'MnuViewCustomReports
    '
    Me.MnuViewCustomReports.Image = My.Resources.Resources.wand_arrow
    Me.MnuViewCustomReports.Name = "MnuViewCustomReports"
    resources.ApplyResources(Me.MnuViewCustomReports, "MnuViewCustomReports")
    '
    'MnuReportGeneratorHelp
    '
    resources.ApplyResources(Me.MnuReportGeneratorHelp, "MnuReportGeneratorHelp")
    Me.MnuReportGeneratorHelp.Image = My.Resources.Resources.help2
    Me.MnuReportGeneratorHelp.Name = "MnuReportGeneratorHelp"
    '
    'OptionsMenu
    '
    Me.OptionsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuShowEDITErrors, Me.MnuShowMessages, Me.MnuChallenge, Me.MnuChangeLanguage, Me.MnuChangePassword})
    resources.ApplyResources(Me.OptionsMenu, "OptionsMenu")
    Me.OptionsMenu.Name = "OptionsMenu"
    '
    'MnuShowEDITErrors
    '
    Me.MnuShowEDITErrors.Checked = True
    Me.MnuShowEDITErrors.CheckOnClick = True
    Me.MnuShowEDITErrors.CheckState = System.Windows.Forms.CheckState.Checked
    resources.ApplyResources(Me.MnuShowEDITErrors, "MnuShowEDITErrors")
    Me.MnuShowEDITErrors.Name = "MnuShowEDITErrors"
    '
    'MnuShowMessages
    '
    Me.MnuShowMessages.Checked = True
    Me.MnuShowMessages.CheckOnClick = True
    Me.MnuShowMessages.CheckState = System.Windows.Forms.CheckState.Checked
    resources.ApplyResources(Me.MnuShowMessages, "MnuShowMessages")
    Me.MnuShowMessages.Name = "MnuShowMessages"
    '
    'MnuChallenge
    '
    resources.ApplyResources(Me.MnuChallenge, "MnuChallenge")
    Me.MnuChallenge.Image = My.Resources.Resources.Shield_Windows
    Me.MnuChallenge.Name = "MnuChallenge"
    '
    'MnuChangeLanguage
    '
    resources.ApplyResources(Me.MnuChangeLanguage, "MnuChangeLanguage")
    Me.MnuChangeLanguage.Name = "MnuChangeLanguage"
    '
    'MnuChangePassword
    '
    resources.ApplyResources(Me.MnuChangePassword, "MnuChangePassword")
    Me.MnuChangePassword.Name = "MnuChangePassword"
    '
    'HelpMenu
    '
    Me.HelpMenu.BackColor = System.Drawing.SystemColors.Control
    Me.HelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.SearchToolStripMenuItem, Me.ToolStripSeparator8, Me.AboutToolStripMenuItem, Me.ToolStripSeparator19, Me.tsmiWhatsNew, Me.ToolStripSeparator23, Me.MnuSEERHeme, Me.ToolStripSeparator20, Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ViewUpdateHistoryToolStripMenuItem})
    resources.ApplyResources(Me.HelpMenu, "HelpMenu")
    Me.HelpMenu.Name = "HelpMenu"
    '
    'ContentsToolStripMenuItem
    '
    Me.ContentsToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control
    resources.ApplyResources(Me.ContentsToolStripMenuItem, "ContentsToolStripMenuItem")
    Me.ContentsToolStripMenuItem.Image = My.Resources.Resources.book_open
    Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
    '
    'SearchToolStripMenuItem
    '
    Me.SearchToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control
    resources.ApplyResources(Me.SearchToolStripMenuItem, "SearchToolStripMenuItem")
    Me.SearchToolStripMenuItem.Image = My.Resources.Resources.help2
    Me.SearchToolStripMenuItem.Name = "SearchToolStripMenuItem"
    '
    'ToolStripSeparator8
    '
    Me.ToolStripSeparator8.BackColor = System.Drawing.SystemColors.InactiveCaptionText
    Me.ToolStripSeparator8.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
    Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
    resources.ApplyResources(Me.ToolStripSeparator8, "ToolStripSeparator8")
    '
    'AboutToolStripMenuItem
    '
    Me.AboutToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control
    resources.ApplyResources(Me.AboutToolStripMenuItem, "AboutToolStripMenuItem")
    Me.AboutToolStripMenuItem.Image = My.Resources.Resources.about
    Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
    '
    'ToolStripSeparator19
    '
    Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
    resources.ApplyResources(Me.ToolStripSeparator19, "ToolStripSeparator19")
    '
    'tsmiWhatsNew
    '
    Me.tsmiWhatsNew.Name = "tsmiWhatsNew"
    resources.ApplyResources(Me.tsmiWhatsNew, "tsmiWhatsNew")
    '
    'ToolStripSeparator23
    '
    Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
    resources.ApplyResources(Me.ToolStripSeparator23, "ToolStripSeparator23")
    '
    'MnuSEERHeme
    '
    Me.MnuSEERHeme.Image = My.Resources.Resources.SEERHistDB
    resources.ApplyResources(Me.MnuSEERHeme, "MnuSEERHeme")
    Me.MnuSEERHeme.Name = "MnuSEERHeme"
    '
    'ToolStripSeparator20
    '
    Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
    resources.ApplyResources(Me.ToolStripSeparator20, "ToolStripSeparator20")
    '
    'ToolStripMenuItem1
    '
    Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
    resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
    '
    'ToolStripMenuItem2
    '
    Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
    resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
    '
    'ViewUpdateHistoryToolStripMenuItem
    '
    Me.ViewUpdateHistoryToolStripMenuItem.Name = "ViewUpdateHistoryToolStripMenuItem"
    resources.ApplyResources(Me.ViewUpdateHistoryToolStripMenuItem, "ViewUpdateHistoryToolStripMenuItem")
    '
    'tstEditSet
    '
    Me.tstEditSet.BackColor = System.Drawing.SystemColors.InactiveCaption
    resources.ApplyResources(Me.tstEditSet, "tstEditSet")
    Me.tstEditSet.Name = "tstEditSet"
    Me.tstEditSet.ReadOnly = True
    '
    'ToolStrip
    '
    Me.ToolStrip.AllowItemReorder = True
    Me.ToolStrip.AllowMerge = False
    Me.ToolStrip.BackColor = System.Drawing.SystemColors.Control
    resources.ApplyResources(Me.ToolStrip, "ToolStrip")
    Me.ToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsbNewAbstract, Me.TsbOpenFindAbstract, Me.TsbCloseAbstract, Me.ToolStripSeparator1, Me.TsbSave, Me.TsbPrintCurrent, Me.TsbCopy, Me.ToolStripSeparator2, Me.TsbReCheckEDITS, Me.ToolStripSeparator12, Me.TsbDoctor, Me.TsbImport, Me.TsbExport, Me.ToolStripSeparator13, Me.TsbSearchHelp, Me.tsbHemeDB, Me.ToolStripSeparator17, Me.lblAuditDBName})
    Me.ToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
    Me.ToolStrip.Name = "ToolStrip"
    Me.ToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
    Me.HelpProvider.SetShowHelp(Me.ToolStrip, CType(resources.GetObject("ToolStrip.ShowHelp"), Boolean))
    Me.AbsHelpProvider.SetShowHelp(Me.ToolStrip, CType(resources.GetObject("ToolStrip.ShowHelp1"), Boolean))
    Me.ReportHelpProvider.SetShowHelp(Me.ToolStrip, CType(resources.GetObject("ToolStrip.ShowHelp2"), Boolean))
    '
    'TsbNewAbstract
    '
    Me.TsbNewAbstract.BackColor = System.Drawing.SystemColors.Control
    resources.ApplyResources(Me.TsbNewAbstract, "TsbNewAbstract")
    Me.TsbNewAbstract.Name = "TsbNewAbstract"
    '
    'TsbOpenFindAbstract
    '
    Me.TsbOpenFindAbstract.BackColor = System.Drawing.SystemColors.Control
    resources.ApplyResources(Me.TsbOpenFindAbstract, "TsbOpenFindAbstract")
    Me.TsbOpenFindAbstract.Name = "TsbOpenFindAbstract"
    '
    'TsbCloseAbstract
    '
    Me.TsbCloseAbstract.BackColor = System.Drawing.SystemColors.Control
    Me.TsbCloseAbstract.Image = My.Resources.Resources.door
    resources.ApplyResources(Me.TsbCloseAbstract, "TsbCloseAbstract")
    Me.TsbCloseAbstract.Name = "TsbCloseAbstract"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
    '
    'TsbSave
    '
    Me.TsbSave.BackColor = System.Drawing.SystemColors.Control
    Me.TsbSave.Image = My.Resources.Resources.disk
    resources.ApplyResources(Me.TsbSave, "TsbSave")
    Me.TsbSave.Name = "TsbSave"
    '
    'TsbPrintCurrent
    '
    Me.TsbPrintCurrent.BackColor = System.Drawing.SystemColors.Control
    Me.TsbPrintCurrent.Image = My.Resources.Resources.printer
    resources.ApplyResources(Me.TsbPrintCurrent, "TsbPrintCurrent")
    Me.TsbPrintCurrent.Name = "TsbPrintCurrent"
    '
    'TsbCopy
    '
    Me.TsbCopy.BackColor = System.Drawing.SystemColors.Control
    Me.TsbCopy.Image = My.Resources.Resources.page_copy
    resources.ApplyResources(Me.TsbCopy, "TsbCopy")
    Me.TsbCopy.Name = "TsbCopy"
    '
    'ToolStripSeparator2
    '
    Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
    resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
    '
    'TsbReCheckEDITS
    '
    Me.TsbReCheckEDITS.BackColor = System.Drawing.SystemColors.Control
    Me.TsbReCheckEDITS.Image = My.Resources.Resources.refresh
    resources.ApplyResources(Me.TsbReCheckEDITS, "TsbReCheckEDITS")
    Me.TsbReCheckEDITS.Name = "TsbReCheckEDITS"
    '
    'ToolStripSeparator12
    '
    Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
    resources.ApplyResources(Me.ToolStripSeparator12, "ToolStripSeparator12")
    '
    'TsbDoctor
    '
    Me.TsbDoctor.BackColor = System.Drawing.SystemColors.Control
    Me.TsbDoctor.Image = My.Resources.Resources.doctor_assistant_32
    resources.ApplyResources(Me.TsbDoctor, "TsbDoctor")
    Me.TsbDoctor.Name = "TsbDoctor"
    '
    'TsbImport
    '
    Me.TsbImport.BackColor = System.Drawing.SystemColors.Control
    Me.TsbImport.Image = My.Resources.Resources.Import
    resources.ApplyResources(Me.TsbImport, "TsbImport")
    Me.TsbImport.Name = "TsbImport"
    '
    'TsbExport
    '
    Me.TsbExport.BackColor = System.Drawing.SystemColors.Control
    Me.TsbExport.Image = My.Resources.Resources.Export
    resources.ApplyResources(Me.TsbExport, "TsbExport")
    Me.TsbExport.Name = "TsbExport"
    '
    'ToolStripSeparator13
    '
    Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
    resources.ApplyResources(Me.ToolStripSeparator13, "ToolStripSeparator13")
    '
    'TsbSearchHelp
    '
    Me.TsbSearchHelp.BackColor = System.Drawing.SystemColors.Control
    Me.TsbSearchHelp.Image = My.Resources.Resources.help2
    resources.ApplyResources(Me.TsbSearchHelp, "TsbSearchHelp")
    Me.TsbSearchHelp.Name = "TsbSearchHelp"
    '
    'tsbHemeDB
    '
    resources.ApplyResources(Me.tsbHemeDB, "tsbHemeDB")
    Me.tsbHemeDB.Image = My.Resources.Resources.SEERHistDB
    Me.tsbHemeDB.Name = "tsbHemeDB"
    '
    'ToolStripSeparator17
    '
    Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
    resources.ApplyResources(Me.ToolStripSeparator17, "ToolStripSeparator17")
    '
    'lblAuditDBName
    '
    Me.lblAuditDBName.AutoToolTip = True
    Me.lblAuditDBName.BackColor = System.Drawing.SystemColors.ControlLight
    Me.lblAuditDBName.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.lblAuditDBName.Name = "lblAuditDBName"
    resources.ApplyResources(Me.lblAuditDBName, "lblAuditDBName")
    '
    'HelpProvider
    '
    resources.ApplyResources(Me.HelpProvider, "HelpProvider")
    '
    'StatusStrip
    '
    Me.StatusStrip.BackColor = System.Drawing.SystemColors.Control
    resources.ApplyResources(Me.StatusStrip, "StatusStrip")
    Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsStatus, Me.tsEditErrCnt, Me.tsCompletionStatus, Me.tsDate, Me.tsUser, Me.ProgressBar})
    Me.StatusStrip.Name = "StatusStrip"
    Me.HelpProvider.SetShowHelp(Me.StatusStrip, CType(resources.GetObject("StatusStrip.ShowHelp"), Boolean))
    Me.AbsHelpProvider.SetShowHelp(Me.StatusStrip, CType(resources.GetObject("StatusStrip.ShowHelp1"), Boolean))
    Me.ReportHelpProvider.SetShowHelp(Me.StatusStrip, CType(resources.GetObject("StatusStrip.ShowHelp2"), Boolean))
    '
    'tsStatus
    '
    resources.ApplyResources(Me.tsStatus, "tsStatus")
    Me.tsStatus.AutoToolTip = True
    Me.tsStatus.BackColor = System.Drawing.SystemColors.Control
    Me.tsStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.tsStatus.Name = "tsStatus"
    '
    'tsEditErrCnt
    '
    Me.tsEditErrCnt.AutoToolTip = True
    Me.tsEditErrCnt.BackColor = System.Drawing.Color.MediumSeaGreen
    Me.tsEditErrCnt.DoubleClickEnabled = True
    resources.ApplyResources(Me.tsEditErrCnt, "tsEditErrCnt")
    Me.tsEditErrCnt.Margin = New System.Windows.Forms.Padding(0, 3, 3, 2)
    Me.tsEditErrCnt.Name = "tsEditErrCnt"
    Me.tsEditErrCnt.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
    '
    'tsCompletionStatus
    '
    Me.tsCompletionStatus.AutoToolTip = True
    Me.tsCompletionStatus.BackColor = System.Drawing.SystemColors.InactiveCaptionText
    Me.tsCompletionStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    resources.ApplyResources(Me.tsCompletionStatus, "tsCompletionStatus")
    Me.tsCompletionStatus.Margin = New System.Windows.Forms.Padding(0, 3, 3, 2)
    Me.tsCompletionStatus.Name = "tsCompletionStatus"
    Me.tsCompletionStatus.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
    '
    'tsDate
    '
    Me.tsDate.AutoToolTip = True
    Me.tsDate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    resources.ApplyResources(Me.tsDate, "tsDate")
    Me.tsDate.Margin = New System.Windows.Forms.Padding(0, 3, 3, 2)
    Me.tsDate.Name = "tsDate"
    Me.tsDate.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
    '
    'tsUser
    '
    Me.tsUser.AutoToolTip = True
    Me.tsUser.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    resources.ApplyResources(Me.tsUser, "tsUser")
    Me.tsUser.Margin = New System.Windows.Forms.Padding(0, 3, 3, 2)
    Me.tsUser.Name = "tsUser"
    Me.tsUser.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
    '
    'ProgressBar
    '
    Me.ProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
    resources.ApplyResources(Me.ProgressBar, "ProgressBar")
    Me.ProgressBar.AutoToolTip = True
    Me.ProgressBar.ForeColor = System.Drawing.SystemColors.GradientActiveCaption
    Me.ProgressBar.Margin = New System.Windows.Forms.Padding(5, 3, 0, 3)
    Me.ProgressBar.Name = "ProgressBar"
    Me.ProgressBar.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
    Me.ProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
    '
    'AbsHelpProvider
    '
    resources.ApplyResources(Me.AbsHelpProvider, "AbsHelpProvider")
    '
    'OpenFileDialog
    '
    Me.OpenFileDialog.ShowHelp = True
    Me.OpenFileDialog.ShowReadOnly = True
    '
    'ReportHelpProvider
    '
    resources.ApplyResources(Me.ReportHelpProvider, "ReportHelpProvider")
    '
    'ReportDemoProcess
    '
    Me.ReportDemoProcess.StartInfo.Domain = ""
    Me.ReportDemoProcess.StartInfo.FileName = "C:\RegPlus\AbstractPlus\Reports\Help\Demo.exe"
    Me.ReportDemoProcess.StartInfo.LoadUserProfile = False
    Me.ReportDemoProcess.StartInfo.Password = Nothing
    Me.ReportDemoProcess.StartInfo.StandardErrorEncoding = Nothing
    Me.ReportDemoProcess.StartInfo.StandardOutputEncoding = Nothing
    Me.ReportDemoProcess.StartInfo.UserName = ""
    Me.ReportDemoProcess.SynchronizingObject = Me
    '
    'AbstractPlusMDI
    '
    resources.ApplyResources(Me, "$this")
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.Controls.Add(Me.StatusStrip)
    Me.Controls.Add(Me.ToolStrip)
    Me.Controls.Add(Me.MenuStrip)
    Me.IsMdiContainer = True
    Me.MainMenuStrip = Me.MenuStrip
    Me.Name = "AbstractPlusMDI"
    Me.ReportHelpProvider.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
    Me.HelpProvider.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp1"), Boolean))
    Me.AbsHelpProvider.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp2"), Boolean))
    Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
    Me.MenuStrip.ResumeLayout(False)
    Me.MenuStrip.PerformLayout()
    Me.ToolStrip.ResumeLayout(False)
    Me.ToolStrip.PerformLayout()
    Me.StatusStrip.ResumeLayout(False)
    Me.StatusStrip.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
End Class
