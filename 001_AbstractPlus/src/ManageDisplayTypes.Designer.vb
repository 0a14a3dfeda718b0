Partial Class ManageDisplayTypes
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ManageDisplayTypes))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.MDTImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.tabManageDT = New System.Windows.Forms.TabControl()
        Me.TabDType = New System.Windows.Forms.TabPage()
        Me.btnContinueDT = New System.Windows.Forms.Button()
        Me.lblCurrentDT = New System.Windows.Forms.Label()
        Me.btnHelpDT = New System.Windows.Forms.Button()
        Me.btnDeleteDT = New System.Windows.Forms.Button()
        Me.btnCopyDT = New System.Windows.Forms.Button()
        Me.btnAddDT = New System.Windows.Forms.Button()
        Me.lstCurrentTypes = New System.Windows.Forms.ListBox()
        Me.grpDisplayName = New System.Windows.Forms.GroupBox()
        Me.txtDisplayTypeName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.TabDFields = New System.Windows.Forms.TabPage()
        Me.grpSectionDF = New System.Windows.Forms.GroupBox()
        Me.btnEditSec = New System.Windows.Forms.Button()
        Me.lstSectionDF = New System.Windows.Forms.ListBox()
        Me.btnContinueDF = New System.Windows.Forms.Button()
        Me.BtnProjects = New System.Windows.Forms.Button()
        Me.btnPrintDF = New System.Windows.Forms.Button()
        Me.lstAvailableDF = New System.Windows.Forms.ListBox()
        Me.lblAvalDF = New System.Windows.Forms.Label()
        Me.lblSeqDF = New System.Windows.Forms.Label()
        Me.btnClearDF = New System.Windows.Forms.Button()
        Me.btnProperties = New System.Windows.Forms.Button()
        Me.btnLeftDF = New System.Windows.Forms.Button()
        Me.btnRightDF = New System.Windows.Forms.Button()
        Me.btnDownDF = New System.Windows.Forms.Button()
        Me.btnUpDF = New System.Windows.Forms.Button()
        Me.btnHelpDF = New System.Windows.Forms.Button()
        Me.lstSelectedDF = New System.Windows.Forms.ListBox()
        Me.lblSelectDF = New System.Windows.Forms.Label()
        Me.TabCFields = New System.Windows.Forms.TabPage()
        Me.btnContinueCF = New System.Windows.Forms.Button()
        Me.lstAvailableCF = New System.Windows.Forms.ListBox()
        Me.lblAvalCF = New System.Windows.Forms.Label()
        Me.btnClearCF = New System.Windows.Forms.Button()
        Me.btnLeftCF = New System.Windows.Forms.Button()
        Me.btnRightCF = New System.Windows.Forms.Button()
        Me.btnHelpCF = New System.Windows.Forms.Button()
        Me.lstSelectedCF = New System.Windows.Forms.ListBox()
        Me.lblSelectCF = New System.Windows.Forms.Label()
        Me.TabEOptions = New System.Windows.Forms.TabPage()
        Me.btnHelpEO = New System.Windows.Forms.Button()
        Me.btnContinueEO = New System.Windows.Forms.Button()
        Me.cboEDITSet = New System.Windows.Forms.ComboBox()
        Me.lblActEditSet = New System.Windows.Forms.Label()
        Me.grpExePoints = New System.Windows.Forms.GroupBox()
        Me.chkRunEditsSave = New System.Windows.Forms.CheckBox()
        Me.chkRunEditsOpen = New System.Windows.Forms.CheckBox()
        Me.grpExeOpt = New System.Windows.Forms.GroupBox()
        Me.chkSuppressInit = New System.Windows.Forms.CheckBox()
        Me.chkWarnings = New System.Windows.Forms.CheckBox()
        Me.chkFailed = New System.Windows.Forms.CheckBox()
        Me.chkEmpty = New System.Windows.Forms.CheckBox()
        Me.TabIndvEdits = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblInsIE2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkNoSkips = New System.Windows.Forms.CheckBox()
        Me.chkSupressWarning = New System.Windows.Forms.CheckBox()
        Me.chkSkipFail = New System.Windows.Forms.CheckBox()
        Me.chkSkipEmpty = New System.Windows.Forms.CheckBox()
        Me.chkSuppressEDIT = New System.Windows.Forms.CheckBox()
        Me.chkEDIT = New System.Windows.Forms.CheckBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.lblInsIE = New System.Windows.Forms.Label()
        Me.lblEditSetIE = New System.Windows.Forms.Label()
        Me.btnContinueIE = New System.Windows.Forms.Button()
        Me.btnHelpIE = New System.Windows.Forms.Button()
        Me.tblIndividualEDITS = New System.Windows.Forms.DataGridView()
        Me.fldEDITname = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldOptions = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.fldSuppress = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.fldEmpty = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.fldFailed = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.fldWarning = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.fldSkips = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TabEConfig = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkAutoCalculateUponSave = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkAJCC = New System.Windows.Forms.CheckBox()
        Me.chkSEER2000 = New System.Windows.Forms.CheckBox()
        Me.chkSEER77 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnHelpEC = New System.Windows.Forms.Button()
        Me.tslStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DTToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblDefault = New System.Windows.Forms.Label()
        Me.cboDisplay = New System.Windows.Forms.ComboBox()
        Me.lblDisplayDF = New System.Windows.Forms.Label()
        Me.HelpProvider = New System.Windows.Forms.HelpProvider()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.tabManageDT.SuspendLayout()
        Me.TabDType.SuspendLayout()
        Me.grpDisplayName.SuspendLayout()
        Me.TabDFields.SuspendLayout()
        Me.grpSectionDF.SuspendLayout()
        Me.TabCFields.SuspendLayout()
        Me.TabEOptions.SuspendLayout()
        Me.grpExePoints.SuspendLayout()
        Me.grpExeOpt.SuspendLayout()
        Me.TabIndvEdits.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.tblIndividualEDITS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabEConfig.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MDTImageList
        '
        Me.MDTImageList.ImageStream = CType(resources.GetObject("MDTImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.MDTImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.MDTImageList.Images.SetKeyName(0, "paste.ico")
        Me.MDTImageList.Images.SetKeyName(1, "page_white_wrench.png")
        Me.MDTImageList.Images.SetKeyName(2, "error.png")
        Me.MDTImageList.Images.SetKeyName(3, "page_paste.png")
        Me.MDTImageList.Images.SetKeyName(4, "arrow_refresh.png")
        Me.MDTImageList.Images.SetKeyName(5, "monitor.png")
        Me.MDTImageList.Images.SetKeyName(6, "calculator.png")
        Me.MDTImageList.Images.SetKeyName(7, "folder_wrench.png")
        '
        'tabManageDT
        '
        resources.ApplyResources(Me.tabManageDT, "tabManageDT")
        Me.tabManageDT.Controls.Add(Me.TabDType)
        Me.tabManageDT.Controls.Add(Me.TabDFields)
        Me.tabManageDT.Controls.Add(Me.TabCFields)
        Me.tabManageDT.Controls.Add(Me.TabEOptions)
        Me.tabManageDT.Controls.Add(Me.TabIndvEdits)
        Me.tabManageDT.Controls.Add(Me.TabEConfig)
        Me.tabManageDT.ImageList = Me.MDTImageList
        Me.tabManageDT.Name = "tabManageDT"
        Me.tabManageDT.SelectedIndex = 0
        Me.HelpProvider.SetShowHelp(Me.tabManageDT, CType(resources.GetObject("tabManageDT.ShowHelp"), Boolean))
        '
        'TabDType
        '
        Me.TabDType.Controls.Add(Me.btnContinueDT)
        Me.TabDType.Controls.Add(Me.lblCurrentDT)
        Me.TabDType.Controls.Add(Me.btnHelpDT)
        Me.TabDType.Controls.Add(Me.btnDeleteDT)
        Me.TabDType.Controls.Add(Me.btnCopyDT)
        Me.TabDType.Controls.Add(Me.btnAddDT)
        Me.TabDType.Controls.Add(Me.lstCurrentTypes)
        Me.TabDType.Controls.Add(Me.grpDisplayName)
        resources.ApplyResources(Me.TabDType, "TabDType")
        Me.TabDType.Name = "TabDType"
        Me.HelpProvider.SetShowHelp(Me.TabDType, CType(resources.GetObject("TabDType.ShowHelp"), Boolean))
        Me.TabDType.UseVisualStyleBackColor = True
        '
        'btnContinueDT
        '
        resources.ApplyResources(Me.btnContinueDT, "btnContinueDT")
        Me.btnContinueDT.Image = My.Resources.Resources.arrow_right
        Me.btnContinueDT.Name = "btnContinueDT"
        Me.HelpProvider.SetShowHelp(Me.btnContinueDT, CType(resources.GetObject("btnContinueDT.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnContinueDT, resources.GetString("btnContinueDT.ToolTip"))
        Me.btnContinueDT.UseVisualStyleBackColor = True
        '
        'lblCurrentDT
        '
        resources.ApplyResources(Me.lblCurrentDT, "lblCurrentDT")
        Me.lblCurrentDT.Name = "lblCurrentDT"
        Me.HelpProvider.SetShowHelp(Me.lblCurrentDT, CType(resources.GetObject("lblCurrentDT.ShowHelp"), Boolean))
        '
        'btnHelpDT
        '
        resources.ApplyResources(Me.btnHelpDT, "btnHelpDT")
        Me.btnHelpDT.BackgroundImage = My.Resources.Resources.Help32x32
        Me.HelpProvider.SetHelpNavigator(Me.btnHelpDT, CType(resources.GetObject("btnHelpDT.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.btnHelpDT.Name = "btnHelpDT"
        Me.HelpProvider.SetShowHelp(Me.btnHelpDT, CType(resources.GetObject("btnHelpDT.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnHelpDT, resources.GetString("btnHelpDT.ToolTip"))
        Me.btnHelpDT.UseVisualStyleBackColor = True
        '
        'btnDeleteDT
        '
        resources.ApplyResources(Me.btnDeleteDT, "btnDeleteDT")
        Me.btnDeleteDT.Name = "btnDeleteDT"
        Me.HelpProvider.SetShowHelp(Me.btnDeleteDT, CType(resources.GetObject("btnDeleteDT.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnDeleteDT, resources.GetString("btnDeleteDT.ToolTip"))
        Me.btnDeleteDT.UseVisualStyleBackColor = True
        '
        'btnCopyDT
        '
        Me.btnCopyDT.Image = My.Resources.Resources.page_copy
        resources.ApplyResources(Me.btnCopyDT, "btnCopyDT")
        Me.btnCopyDT.Name = "btnCopyDT"
        Me.HelpProvider.SetShowHelp(Me.btnCopyDT, CType(resources.GetObject("btnCopyDT.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnCopyDT, resources.GetString("btnCopyDT.ToolTip"))
        Me.btnCopyDT.UseVisualStyleBackColor = True
        '
        'btnAddDT
        '
        resources.ApplyResources(Me.btnAddDT, "btnAddDT")
        Me.btnAddDT.Name = "btnAddDT"
        Me.HelpProvider.SetShowHelp(Me.btnAddDT, CType(resources.GetObject("btnAddDT.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnAddDT, resources.GetString("btnAddDT.ToolTip"))
        Me.btnAddDT.UseVisualStyleBackColor = True
        '
        'lstCurrentTypes
        '
        Me.lstCurrentTypes.FormattingEnabled = True
        resources.ApplyResources(Me.lstCurrentTypes, "lstCurrentTypes")
        Me.lstCurrentTypes.Name = "lstCurrentTypes"
        Me.HelpProvider.SetShowHelp(Me.lstCurrentTypes, CType(resources.GetObject("lstCurrentTypes.ShowHelp"), Boolean))
        '
        'grpDisplayName
        '
        Me.grpDisplayName.Controls.Add(Me.txtDisplayTypeName)
        Me.grpDisplayName.Controls.Add(Me.lblName)
        resources.ApplyResources(Me.grpDisplayName, "grpDisplayName")
        Me.grpDisplayName.Name = "grpDisplayName"
        Me.HelpProvider.SetShowHelp(Me.grpDisplayName, CType(resources.GetObject("grpDisplayName.ShowHelp"), Boolean))
        Me.grpDisplayName.TabStop = False
        '
        'txtDisplayTypeName
        '
        resources.ApplyResources(Me.txtDisplayTypeName, "txtDisplayTypeName")
        Me.txtDisplayTypeName.Name = "txtDisplayTypeName"
        Me.HelpProvider.SetShowHelp(Me.txtDisplayTypeName, CType(resources.GetObject("txtDisplayTypeName.ShowHelp"), Boolean))
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        Me.HelpProvider.SetShowHelp(Me.lblName, CType(resources.GetObject("lblName.ShowHelp"), Boolean))
        '
        'TabDFields
        '
        Me.TabDFields.Controls.Add(Me.grpSectionDF)
        Me.TabDFields.Controls.Add(Me.btnContinueDF)
        Me.TabDFields.Controls.Add(Me.BtnProjects)
        Me.TabDFields.Controls.Add(Me.btnPrintDF)
        Me.TabDFields.Controls.Add(Me.lstAvailableDF)
        Me.TabDFields.Controls.Add(Me.lblAvalDF)
        Me.TabDFields.Controls.Add(Me.lblSeqDF)
        Me.TabDFields.Controls.Add(Me.btnClearDF)
        Me.TabDFields.Controls.Add(Me.btnProperties)
        Me.TabDFields.Controls.Add(Me.btnLeftDF)
        Me.TabDFields.Controls.Add(Me.btnRightDF)
        Me.TabDFields.Controls.Add(Me.btnDownDF)
        Me.TabDFields.Controls.Add(Me.btnUpDF)
        Me.TabDFields.Controls.Add(Me.btnHelpDF)
        Me.TabDFields.Controls.Add(Me.lstSelectedDF)
        Me.TabDFields.Controls.Add(Me.lblSelectDF)
        resources.ApplyResources(Me.TabDFields, "TabDFields")
        Me.TabDFields.Name = "TabDFields"
        Me.HelpProvider.SetShowHelp(Me.TabDFields, CType(resources.GetObject("TabDFields.ShowHelp"), Boolean))
        Me.TabDFields.UseVisualStyleBackColor = True
        '
        'grpSectionDF
        '
        Me.grpSectionDF.Controls.Add(Me.btnEditSec)
        Me.grpSectionDF.Controls.Add(Me.lstSectionDF)
        resources.ApplyResources(Me.grpSectionDF, "grpSectionDF")
        Me.grpSectionDF.Name = "grpSectionDF"
        Me.HelpProvider.SetShowHelp(Me.grpSectionDF, CType(resources.GetObject("grpSectionDF.ShowHelp"), Boolean))
        Me.grpSectionDF.TabStop = False
        '
        'btnEditSec
        '
        resources.ApplyResources(Me.btnEditSec, "btnEditSec")
        Me.btnEditSec.Name = "btnEditSec"
        Me.HelpProvider.SetShowHelp(Me.btnEditSec, CType(resources.GetObject("btnEditSec.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnEditSec, resources.GetString("btnEditSec.ToolTip"))
        Me.btnEditSec.UseVisualStyleBackColor = True
        '
        'lstSectionDF
        '
        Me.lstSectionDF.FormattingEnabled = True
        resources.ApplyResources(Me.lstSectionDF, "lstSectionDF")
        Me.lstSectionDF.Name = "lstSectionDF"
        Me.HelpProvider.SetShowHelp(Me.lstSectionDF, CType(resources.GetObject("lstSectionDF.ShowHelp"), Boolean))
        Me.lstSectionDF.Sorted = True
        '
        'btnContinueDF
        '
        resources.ApplyResources(Me.btnContinueDF, "btnContinueDF")
        Me.btnContinueDF.Image = My.Resources.Resources.arrow_right
        Me.btnContinueDF.Name = "btnContinueDF"
        Me.HelpProvider.SetShowHelp(Me.btnContinueDF, CType(resources.GetObject("btnContinueDF.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnContinueDF, resources.GetString("btnContinueDF.ToolTip"))
        Me.btnContinueDF.UseVisualStyleBackColor = True
        '
        'BtnProjects
        '
        resources.ApplyResources(Me.BtnProjects, "BtnProjects")
        Me.BtnProjects.Image = My.Resources.Resources.page_paste
        Me.BtnProjects.Name = "BtnProjects"
        Me.HelpProvider.SetShowHelp(Me.BtnProjects, CType(resources.GetObject("BtnProjects.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.BtnProjects, resources.GetString("BtnProjects.ToolTip"))
        Me.BtnProjects.UseVisualStyleBackColor = True
        '
        'btnPrintDF
        '
        resources.ApplyResources(Me.btnPrintDF, "btnPrintDF")
        Me.btnPrintDF.Image = My.Resources.Resources.printer
        Me.btnPrintDF.Name = "btnPrintDF"
        Me.HelpProvider.SetShowHelp(Me.btnPrintDF, CType(resources.GetObject("btnPrintDF.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnPrintDF, resources.GetString("btnPrintDF.ToolTip"))
        Me.btnPrintDF.UseVisualStyleBackColor = True
        '
        'lstAvailableDF
        '
        Me.lstAvailableDF.FormattingEnabled = True
        resources.ApplyResources(Me.lstAvailableDF, "lstAvailableDF")
        Me.lstAvailableDF.Name = "lstAvailableDF"
        Me.lstAvailableDF.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.HelpProvider.SetShowHelp(Me.lstAvailableDF, CType(resources.GetObject("lstAvailableDF.ShowHelp"), Boolean))
        Me.lstAvailableDF.Sorted = True
        '
        'lblAvalDF
        '
        resources.ApplyResources(Me.lblAvalDF, "lblAvalDF")
        Me.lblAvalDF.Name = "lblAvalDF"
        Me.HelpProvider.SetShowHelp(Me.lblAvalDF, CType(resources.GetObject("lblAvalDF.ShowHelp"), Boolean))
        '
        'lblSeqDF
        '
        resources.ApplyResources(Me.lblSeqDF, "lblSeqDF")
        Me.lblSeqDF.Name = "lblSeqDF"
        Me.HelpProvider.SetShowHelp(Me.lblSeqDF, CType(resources.GetObject("lblSeqDF.ShowHelp"), Boolean))
        '
        'btnClearDF
        '
        resources.ApplyResources(Me.btnClearDF, "btnClearDF")
        Me.btnClearDF.Image = My.Resources.Resources.cross
        Me.btnClearDF.Name = "btnClearDF"
        Me.HelpProvider.SetShowHelp(Me.btnClearDF, CType(resources.GetObject("btnClearDF.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnClearDF, resources.GetString("btnClearDF.ToolTip"))
        Me.btnClearDF.UseVisualStyleBackColor = True
        '
        'btnProperties
        '
        resources.ApplyResources(Me.btnProperties, "btnProperties")
        Me.btnProperties.Name = "btnProperties"
        Me.HelpProvider.SetShowHelp(Me.btnProperties, CType(resources.GetObject("btnProperties.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnProperties, resources.GetString("btnProperties.ToolTip"))
        Me.btnProperties.UseVisualStyleBackColor = True
        '
        'btnLeftDF
        '
        resources.ApplyResources(Me.btnLeftDF, "btnLeftDF")
        Me.btnLeftDF.Image = My.Resources.Resources.arrow_left
        Me.btnLeftDF.Name = "btnLeftDF"
        Me.HelpProvider.SetShowHelp(Me.btnLeftDF, CType(resources.GetObject("btnLeftDF.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnLeftDF, resources.GetString("btnLeftDF.ToolTip"))
        Me.btnLeftDF.UseVisualStyleBackColor = True
        '
        'btnRightDF
        '
        resources.ApplyResources(Me.btnRightDF, "btnRightDF")
        Me.btnRightDF.Image = My.Resources.Resources.arrow_right
        Me.btnRightDF.Name = "btnRightDF"
        Me.HelpProvider.SetShowHelp(Me.btnRightDF, CType(resources.GetObject("btnRightDF.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnRightDF, resources.GetString("btnRightDF.ToolTip"))
        Me.btnRightDF.UseVisualStyleBackColor = True
        '
        'btnDownDF
        '
        resources.ApplyResources(Me.btnDownDF, "btnDownDF")
        Me.btnDownDF.Image = My.Resources.Resources.arrow_down
        Me.btnDownDF.Name = "btnDownDF"
        Me.HelpProvider.SetShowHelp(Me.btnDownDF, CType(resources.GetObject("btnDownDF.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnDownDF, resources.GetString("btnDownDF.ToolTip"))
        Me.btnDownDF.UseVisualStyleBackColor = True
        '
        'btnUpDF
        '
        resources.ApplyResources(Me.btnUpDF, "btnUpDF")
        Me.btnUpDF.Image = My.Resources.Resources.arrow_up
        Me.btnUpDF.Name = "btnUpDF"
        Me.HelpProvider.SetShowHelp(Me.btnUpDF, CType(resources.GetObject("btnUpDF.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnUpDF, resources.GetString("btnUpDF.ToolTip"))
        Me.btnUpDF.UseVisualStyleBackColor = True
        '
        'btnHelpDF
        '
        resources.ApplyResources(Me.btnHelpDF, "btnHelpDF")
        Me.btnHelpDF.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelpDF.Name = "btnHelpDF"
        Me.HelpProvider.SetShowHelp(Me.btnHelpDF, CType(resources.GetObject("btnHelpDF.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnHelpDF, resources.GetString("btnHelpDF.ToolTip"))
        Me.btnHelpDF.UseVisualStyleBackColor = True
        '
        'lstSelectedDF
        '
        resources.ApplyResources(Me.lstSelectedDF, "lstSelectedDF")
        Me.lstSelectedDF.FormattingEnabled = True
        Me.lstSelectedDF.Name = "lstSelectedDF"
        Me.lstSelectedDF.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.HelpProvider.SetShowHelp(Me.lstSelectedDF, CType(resources.GetObject("lstSelectedDF.ShowHelp"), Boolean))
        '
        'lblSelectDF
        '
        resources.ApplyResources(Me.lblSelectDF, "lblSelectDF")
        Me.lblSelectDF.Name = "lblSelectDF"
        Me.HelpProvider.SetShowHelp(Me.lblSelectDF, CType(resources.GetObject("lblSelectDF.ShowHelp"), Boolean))
        '
        'TabCFields
        '
        Me.TabCFields.Controls.Add(Me.btnContinueCF)
        Me.TabCFields.Controls.Add(Me.lstAvailableCF)
        Me.TabCFields.Controls.Add(Me.lblAvalCF)
        Me.TabCFields.Controls.Add(Me.btnClearCF)
        Me.TabCFields.Controls.Add(Me.btnLeftCF)
        Me.TabCFields.Controls.Add(Me.btnRightCF)
        Me.TabCFields.Controls.Add(Me.btnHelpCF)
        Me.TabCFields.Controls.Add(Me.lstSelectedCF)
        Me.TabCFields.Controls.Add(Me.lblSelectCF)
        resources.ApplyResources(Me.TabCFields, "TabCFields")
        Me.TabCFields.Name = "TabCFields"
        Me.HelpProvider.SetShowHelp(Me.TabCFields, CType(resources.GetObject("TabCFields.ShowHelp"), Boolean))
        Me.TabCFields.UseVisualStyleBackColor = True
        '
        'btnContinueCF
        '
        resources.ApplyResources(Me.btnContinueCF, "btnContinueCF")
        Me.btnContinueCF.Image = My.Resources.Resources.arrow_right
        Me.btnContinueCF.Name = "btnContinueCF"
        Me.HelpProvider.SetShowHelp(Me.btnContinueCF, CType(resources.GetObject("btnContinueCF.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnContinueCF, resources.GetString("btnContinueCF.ToolTip"))
        Me.btnContinueCF.UseVisualStyleBackColor = True
        '
        'lstAvailableCF
        '
        Me.lstAvailableCF.FormattingEnabled = True
        resources.ApplyResources(Me.lstAvailableCF, "lstAvailableCF")
        Me.lstAvailableCF.Name = "lstAvailableCF"
        Me.lstAvailableCF.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.HelpProvider.SetShowHelp(Me.lstAvailableCF, CType(resources.GetObject("lstAvailableCF.ShowHelp"), Boolean))
        Me.lstAvailableCF.Sorted = True
        '
        'lblAvalCF
        '
        resources.ApplyResources(Me.lblAvalCF, "lblAvalCF")
        Me.lblAvalCF.Name = "lblAvalCF"
        Me.HelpProvider.SetShowHelp(Me.lblAvalCF, CType(resources.GetObject("lblAvalCF.ShowHelp"), Boolean))
        '
        'btnClearCF
        '
        resources.ApplyResources(Me.btnClearCF, "btnClearCF")
        Me.btnClearCF.Image = My.Resources.Resources.cross
        Me.btnClearCF.Name = "btnClearCF"
        Me.HelpProvider.SetShowHelp(Me.btnClearCF, CType(resources.GetObject("btnClearCF.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnClearCF, resources.GetString("btnClearCF.ToolTip"))
        Me.btnClearCF.UseVisualStyleBackColor = True
        '
        'btnLeftCF
        '
        resources.ApplyResources(Me.btnLeftCF, "btnLeftCF")
        Me.btnLeftCF.Image = My.Resources.Resources.arrow_left
        Me.btnLeftCF.Name = "btnLeftCF"
        Me.HelpProvider.SetShowHelp(Me.btnLeftCF, CType(resources.GetObject("btnLeftCF.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnLeftCF, resources.GetString("btnLeftCF.ToolTip"))
        Me.btnLeftCF.UseVisualStyleBackColor = True
        '
        'btnRightCF
        '
        resources.ApplyResources(Me.btnRightCF, "btnRightCF")
        Me.btnRightCF.Image = My.Resources.Resources.arrow_right
        Me.btnRightCF.Name = "btnRightCF"
        Me.HelpProvider.SetShowHelp(Me.btnRightCF, CType(resources.GetObject("btnRightCF.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnRightCF, resources.GetString("btnRightCF.ToolTip"))
        Me.btnRightCF.UseVisualStyleBackColor = True
        '
        'btnHelpCF
        '
        resources.ApplyResources(Me.btnHelpCF, "btnHelpCF")
        Me.btnHelpCF.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelpCF.Name = "btnHelpCF"
        Me.HelpProvider.SetShowHelp(Me.btnHelpCF, CType(resources.GetObject("btnHelpCF.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnHelpCF, resources.GetString("btnHelpCF.ToolTip"))
        Me.btnHelpCF.UseVisualStyleBackColor = True
        '
        'lstSelectedCF
        '
        Me.lstSelectedCF.FormattingEnabled = True
        resources.ApplyResources(Me.lstSelectedCF, "lstSelectedCF")
        Me.lstSelectedCF.Name = "lstSelectedCF"
        Me.lstSelectedCF.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.HelpProvider.SetShowHelp(Me.lstSelectedCF, CType(resources.GetObject("lstSelectedCF.ShowHelp"), Boolean))
        Me.lstSelectedCF.Sorted = True
        '
        'lblSelectCF
        '
        resources.ApplyResources(Me.lblSelectCF, "lblSelectCF")
        Me.lblSelectCF.Name = "lblSelectCF"
        Me.HelpProvider.SetShowHelp(Me.lblSelectCF, CType(resources.GetObject("lblSelectCF.ShowHelp"), Boolean))
        '
        'TabEOptions
        '
        Me.TabEOptions.Controls.Add(Me.btnHelpEO)
        Me.TabEOptions.Controls.Add(Me.btnContinueEO)
        Me.TabEOptions.Controls.Add(Me.cboEDITSet)
        Me.TabEOptions.Controls.Add(Me.lblActEditSet)
        Me.TabEOptions.Controls.Add(Me.grpExePoints)
        Me.TabEOptions.Controls.Add(Me.grpExeOpt)
        resources.ApplyResources(Me.TabEOptions, "TabEOptions")
        Me.TabEOptions.Name = "TabEOptions"
        Me.HelpProvider.SetShowHelp(Me.TabEOptions, CType(resources.GetObject("TabEOptions.ShowHelp"), Boolean))
        Me.TabEOptions.UseVisualStyleBackColor = True
        '
        'btnHelpEO
        '
        resources.ApplyResources(Me.btnHelpEO, "btnHelpEO")
        Me.btnHelpEO.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelpEO.Name = "btnHelpEO"
        Me.HelpProvider.SetShowHelp(Me.btnHelpEO, CType(resources.GetObject("btnHelpEO.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnHelpEO, resources.GetString("btnHelpEO.ToolTip"))
        Me.btnHelpEO.UseVisualStyleBackColor = True
        '
        'btnContinueEO
        '
        resources.ApplyResources(Me.btnContinueEO, "btnContinueEO")
        Me.btnContinueEO.Image = My.Resources.Resources.arrow_right
        Me.btnContinueEO.Name = "btnContinueEO"
        Me.HelpProvider.SetShowHelp(Me.btnContinueEO, CType(resources.GetObject("btnContinueEO.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnContinueEO, resources.GetString("btnContinueEO.ToolTip"))
        Me.btnContinueEO.UseVisualStyleBackColor = True
        '
        'cboEDITSet
        '
        Me.cboEDITSet.FormattingEnabled = True
        resources.ApplyResources(Me.cboEDITSet, "cboEDITSet")
        Me.cboEDITSet.Name = "cboEDITSet"
        Me.HelpProvider.SetShowHelp(Me.cboEDITSet, CType(resources.GetObject("cboEDITSet.ShowHelp"), Boolean))
        '
        'lblActEditSet
        '
        resources.ApplyResources(Me.lblActEditSet, "lblActEditSet")
        Me.lblActEditSet.Name = "lblActEditSet"
        Me.HelpProvider.SetShowHelp(Me.lblActEditSet, CType(resources.GetObject("lblActEditSet.ShowHelp"), Boolean))
        '
        'grpExePoints
        '
        Me.grpExePoints.Controls.Add(Me.chkRunEditsSave)
        Me.grpExePoints.Controls.Add(Me.chkRunEditsOpen)
        resources.ApplyResources(Me.grpExePoints, "grpExePoints")
        Me.grpExePoints.Name = "grpExePoints"
        Me.HelpProvider.SetShowHelp(Me.grpExePoints, CType(resources.GetObject("grpExePoints.ShowHelp"), Boolean))
        Me.grpExePoints.TabStop = False
        '
        'chkRunEditsSave
        '
        resources.ApplyResources(Me.chkRunEditsSave, "chkRunEditsSave")
        Me.chkRunEditsSave.Name = "chkRunEditsSave"
        Me.HelpProvider.SetShowHelp(Me.chkRunEditsSave, CType(resources.GetObject("chkRunEditsSave.ShowHelp"), Boolean))
        Me.chkRunEditsSave.UseVisualStyleBackColor = True
        '
        'chkRunEditsOpen
        '
        resources.ApplyResources(Me.chkRunEditsOpen, "chkRunEditsOpen")
        Me.chkRunEditsOpen.Name = "chkRunEditsOpen"
        Me.HelpProvider.SetShowHelp(Me.chkRunEditsOpen, CType(resources.GetObject("chkRunEditsOpen.ShowHelp"), Boolean))
        Me.chkRunEditsOpen.UseVisualStyleBackColor = True
        '
        'grpExeOpt
        '
        Me.grpExeOpt.Controls.Add(Me.chkSuppressInit)
        Me.grpExeOpt.Controls.Add(Me.chkWarnings)
        Me.grpExeOpt.Controls.Add(Me.chkFailed)
        Me.grpExeOpt.Controls.Add(Me.chkEmpty)
        resources.ApplyResources(Me.grpExeOpt, "grpExeOpt")
        Me.grpExeOpt.Name = "grpExeOpt"
        Me.HelpProvider.SetShowHelp(Me.grpExeOpt, CType(resources.GetObject("grpExeOpt.ShowHelp"), Boolean))
        Me.grpExeOpt.TabStop = False
        '
        'chkSuppressInit
        '
        resources.ApplyResources(Me.chkSuppressInit, "chkSuppressInit")
        Me.chkSuppressInit.Name = "chkSuppressInit"
        Me.HelpProvider.SetShowHelp(Me.chkSuppressInit, CType(resources.GetObject("chkSuppressInit.ShowHelp"), Boolean))
        Me.chkSuppressInit.UseVisualStyleBackColor = True
        '
        'chkWarnings
        '
        resources.ApplyResources(Me.chkWarnings, "chkWarnings")
        Me.chkWarnings.Name = "chkWarnings"
        Me.HelpProvider.SetShowHelp(Me.chkWarnings, CType(resources.GetObject("chkWarnings.ShowHelp"), Boolean))
        Me.chkWarnings.UseVisualStyleBackColor = True
        '
        'chkFailed
        '
        resources.ApplyResources(Me.chkFailed, "chkFailed")
        Me.chkFailed.Name = "chkFailed"
        Me.HelpProvider.SetShowHelp(Me.chkFailed, CType(resources.GetObject("chkFailed.ShowHelp"), Boolean))
        Me.chkFailed.UseVisualStyleBackColor = True
        '
        'chkEmpty
        '
        resources.ApplyResources(Me.chkEmpty, "chkEmpty")
        Me.chkEmpty.Name = "chkEmpty"
        Me.HelpProvider.SetShowHelp(Me.chkEmpty, CType(resources.GetObject("chkEmpty.ShowHelp"), Boolean))
        Me.chkEmpty.UseVisualStyleBackColor = True
        '
        'TabIndvEdits
        '
        Me.TabIndvEdits.Controls.Add(Me.Label3)
        Me.TabIndvEdits.Controls.Add(Me.lblInsIE2)
        Me.TabIndvEdits.Controls.Add(Me.GroupBox2)
        Me.TabIndvEdits.Controls.Add(Me.lblInsIE)
        Me.TabIndvEdits.Controls.Add(Me.lblEditSetIE)
        Me.TabIndvEdits.Controls.Add(Me.btnContinueIE)
        Me.TabIndvEdits.Controls.Add(Me.btnHelpIE)
        Me.TabIndvEdits.Controls.Add(Me.tblIndividualEDITS)
        resources.ApplyResources(Me.TabIndvEdits, "TabIndvEdits")
        Me.TabIndvEdits.Name = "TabIndvEdits"
        Me.HelpProvider.SetShowHelp(Me.TabIndvEdits, CType(resources.GetObject("TabIndvEdits.ShowHelp"), Boolean))
        Me.TabIndvEdits.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'lblInsIE2
        '
        resources.ApplyResources(Me.lblInsIE2, "lblInsIE2")
        Me.lblInsIE2.Name = "lblInsIE2"
        Me.HelpProvider.SetShowHelp(Me.lblInsIE2, CType(resources.GetObject("lblInsIE2.ShowHelp"), Boolean))
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkNoSkips)
        Me.GroupBox2.Controls.Add(Me.chkSupressWarning)
        Me.GroupBox2.Controls.Add(Me.chkSkipFail)
        Me.GroupBox2.Controls.Add(Me.chkSkipEmpty)
        Me.GroupBox2.Controls.Add(Me.chkSuppressEDIT)
        Me.GroupBox2.Controls.Add(Me.chkEDIT)
        Me.GroupBox2.Controls.Add(Me.btnApply)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'chkNoSkips
        '
        resources.ApplyResources(Me.chkNoSkips, "chkNoSkips")
        Me.chkNoSkips.Name = "chkNoSkips"
        Me.HelpProvider.SetShowHelp(Me.chkNoSkips, CType(resources.GetObject("chkNoSkips.ShowHelp"), Boolean))
        Me.chkNoSkips.UseVisualStyleBackColor = True
        '
        'chkSupressWarning
        '
        resources.ApplyResources(Me.chkSupressWarning, "chkSupressWarning")
        Me.chkSupressWarning.Name = "chkSupressWarning"
        Me.HelpProvider.SetShowHelp(Me.chkSupressWarning, CType(resources.GetObject("chkSupressWarning.ShowHelp"), Boolean))
        Me.chkSupressWarning.UseVisualStyleBackColor = True
        '
        'chkSkipFail
        '
        resources.ApplyResources(Me.chkSkipFail, "chkSkipFail")
        Me.chkSkipFail.Name = "chkSkipFail"
        Me.HelpProvider.SetShowHelp(Me.chkSkipFail, CType(resources.GetObject("chkSkipFail.ShowHelp"), Boolean))
        Me.chkSkipFail.UseVisualStyleBackColor = True
        '
        'chkSkipEmpty
        '
        resources.ApplyResources(Me.chkSkipEmpty, "chkSkipEmpty")
        Me.chkSkipEmpty.Name = "chkSkipEmpty"
        Me.HelpProvider.SetShowHelp(Me.chkSkipEmpty, CType(resources.GetObject("chkSkipEmpty.ShowHelp"), Boolean))
        Me.chkSkipEmpty.UseVisualStyleBackColor = True
        '
        'chkSuppressEDIT
        '
        resources.ApplyResources(Me.chkSuppressEDIT, "chkSuppressEDIT")
        Me.chkSuppressEDIT.Name = "chkSuppressEDIT"
        Me.HelpProvider.SetShowHelp(Me.chkSuppressEDIT, CType(resources.GetObject("chkSuppressEDIT.ShowHelp"), Boolean))
        Me.chkSuppressEDIT.UseVisualStyleBackColor = True
        '
        'chkEDIT
        '
        resources.ApplyResources(Me.chkEDIT, "chkEDIT")
        Me.chkEDIT.Name = "chkEDIT"
        Me.chkEDIT.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.Name = "btnApply"
        Me.HelpProvider.SetShowHelp(Me.btnApply, CType(resources.GetObject("btnApply.ShowHelp"), Boolean))
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'lblInsIE
        '
        resources.ApplyResources(Me.lblInsIE, "lblInsIE")
        Me.lblInsIE.Name = "lblInsIE"
        Me.HelpProvider.SetShowHelp(Me.lblInsIE, CType(resources.GetObject("lblInsIE.ShowHelp"), Boolean))
        '
        'lblEditSetIE
        '
        resources.ApplyResources(Me.lblEditSetIE, "lblEditSetIE")
        Me.lblEditSetIE.Name = "lblEditSetIE"
        Me.HelpProvider.SetShowHelp(Me.lblEditSetIE, CType(resources.GetObject("lblEditSetIE.ShowHelp"), Boolean))
        '
        'btnContinueIE
        '
        resources.ApplyResources(Me.btnContinueIE, "btnContinueIE")
        Me.btnContinueIE.Image = My.Resources.Resources.arrow_right
        Me.btnContinueIE.Name = "btnContinueIE"
        Me.HelpProvider.SetShowHelp(Me.btnContinueIE, CType(resources.GetObject("btnContinueIE.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnContinueIE, resources.GetString("btnContinueIE.ToolTip"))
        Me.btnContinueIE.UseVisualStyleBackColor = True
        '
        'btnHelpIE
        '
        resources.ApplyResources(Me.btnHelpIE, "btnHelpIE")
        Me.btnHelpIE.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelpIE.Name = "btnHelpIE"
        Me.HelpProvider.SetShowHelp(Me.btnHelpIE, CType(resources.GetObject("btnHelpIE.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnHelpIE, resources.GetString("btnHelpIE.ToolTip"))
        Me.btnHelpIE.UseVisualStyleBackColor = True
        '
        'tblIndividualEDITS
        '
        Me.tblIndividualEDITS.AllowUserToAddRows = False
        Me.tblIndividualEDITS.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.tblIndividualEDITS.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.tblIndividualEDITS, "tblIndividualEDITS")
        Me.tblIndividualEDITS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tblIndividualEDITS.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblIndividualEDITS.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.tblIndividualEDITS.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.fldEDITname, Me.fldOptions, Me.fldSuppress, Me.fldEmpty, Me.fldFailed, Me.fldWarning, Me.fldSkips})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.tblIndividualEDITS.DefaultCellStyle = DataGridViewCellStyle3
        Me.tblIndividualEDITS.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.tblIndividualEDITS.Name = "tblIndividualEDITS"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblIndividualEDITS.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.tblIndividualEDITS.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblIndividualEDITS.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.tblIndividualEDITS.ShowCellErrors = False
        Me.HelpProvider.SetShowHelp(Me.tblIndividualEDITS, CType(resources.GetObject("tblIndividualEDITS.ShowHelp"), Boolean))
        Me.tblIndividualEDITS.ShowRowErrors = False
        '
        'fldEDITname
        '
        Me.fldEDITname.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldEDITname.DefaultCellStyle = DataGridViewCellStyle4
        Me.fldEDITname.Frozen = True
        resources.ApplyResources(Me.fldEDITname, "fldEDITname")
        Me.fldEDITname.Name = "fldEDITname"
        Me.fldEDITname.ReadOnly = True
        '
        'fldOptions
        '
        Me.fldOptions.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.NullValue = "False"
        Me.fldOptions.DefaultCellStyle = DataGridViewCellStyle5
        Me.fldOptions.FalseValue = "False"
        resources.ApplyResources(Me.fldOptions, "fldOptions")
        Me.fldOptions.IndeterminateValue = ""
        Me.fldOptions.Name = "fldOptions"
        Me.fldOptions.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldOptions.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.fldOptions.TrueValue = "True"
        '
        'fldSuppress
        '
        Me.fldSuppress.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.fldSuppress.FalseValue = "False"
        resources.ApplyResources(Me.fldSuppress, "fldSuppress")
        Me.fldSuppress.IndeterminateValue = ""
        Me.fldSuppress.Name = "fldSuppress"
        Me.fldSuppress.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldSuppress.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.fldSuppress.TrueValue = "True"
        '
        'fldEmpty
        '
        Me.fldEmpty.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.fldEmpty.FalseValue = "False"
        resources.ApplyResources(Me.fldEmpty, "fldEmpty")
        Me.fldEmpty.IndeterminateValue = ""
        Me.fldEmpty.Name = "fldEmpty"
        Me.fldEmpty.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldEmpty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.fldEmpty.TrueValue = "True"
        '
        'fldFailed
        '
        Me.fldFailed.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.fldFailed.FalseValue = "False"
        resources.ApplyResources(Me.fldFailed, "fldFailed")
        Me.fldFailed.IndeterminateValue = ""
        Me.fldFailed.Name = "fldFailed"
        Me.fldFailed.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldFailed.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.fldFailed.TrueValue = "True"
        '
        'fldWarning
        '
        Me.fldWarning.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.fldWarning.FalseValue = "False"
        resources.ApplyResources(Me.fldWarning, "fldWarning")
        Me.fldWarning.IndeterminateValue = ""
        Me.fldWarning.Name = "fldWarning"
        Me.fldWarning.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldWarning.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.fldWarning.TrueValue = "True"
        '
        'fldSkips
        '
        Me.fldSkips.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.fldSkips.FalseValue = "False"
        resources.ApplyResources(Me.fldSkips, "fldSkips")
        Me.fldSkips.IndeterminateValue = ""
        Me.fldSkips.Name = "fldSkips"
        Me.fldSkips.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldSkips.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.fldSkips.TrueValue = "True"
        '
        'TabEConfig
        '
        Me.TabEConfig.Controls.Add(Me.GroupBox3)
        Me.TabEConfig.Controls.Add(Me.GroupBox1)
        Me.TabEConfig.Controls.Add(Me.btnHelpEC)
        resources.ApplyResources(Me.TabEConfig, "TabEConfig")
        Me.TabEConfig.Name = "TabEConfig"
        Me.HelpProvider.SetShowHelp(Me.TabEConfig, CType(resources.GetObject("TabEConfig.ShowHelp"), Boolean))
        Me.TabEConfig.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.chkAutoCalculateUponSave)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        Me.HelpProvider.SetShowHelp(Me.Label5, CType(resources.GetObject("Label5.ShowHelp"), Boolean))
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        Me.HelpProvider.SetShowHelp(Me.Label4, CType(resources.GetObject("Label4.ShowHelp"), Boolean))
        '
        'chkAutoCalculateUponSave
        '
        resources.ApplyResources(Me.chkAutoCalculateUponSave, "chkAutoCalculateUponSave")
        Me.chkAutoCalculateUponSave.Name = "chkAutoCalculateUponSave"
        Me.HelpProvider.SetShowHelp(Me.chkAutoCalculateUponSave, CType(resources.GetObject("chkAutoCalculateUponSave.ShowHelp"), Boolean))
        Me.chkAutoCalculateUponSave.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkAJCC)
        Me.GroupBox1.Controls.Add(Me.chkSEER2000)
        Me.GroupBox1.Controls.Add(Me.chkSEER77)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.HelpProvider.SetShowHelp(Me.GroupBox1, CType(resources.GetObject("GroupBox1.ShowHelp"), Boolean))
        Me.GroupBox1.TabStop = False
        '
        'chkAJCC
        '
        resources.ApplyResources(Me.chkAJCC, "chkAJCC")
        Me.chkAJCC.Name = "chkAJCC"
        Me.HelpProvider.SetShowHelp(Me.chkAJCC, CType(resources.GetObject("chkAJCC.ShowHelp"), Boolean))
        Me.chkAJCC.UseVisualStyleBackColor = True
        '
        'chkSEER2000
        '
        resources.ApplyResources(Me.chkSEER2000, "chkSEER2000")
        Me.chkSEER2000.Name = "chkSEER2000"
        Me.HelpProvider.SetShowHelp(Me.chkSEER2000, CType(resources.GetObject("chkSEER2000.ShowHelp"), Boolean))
        Me.chkSEER2000.UseVisualStyleBackColor = True
        '
        'chkSEER77
        '
        resources.ApplyResources(Me.chkSEER77, "chkSEER77")
        Me.chkSEER77.Name = "chkSEER77"
        Me.HelpProvider.SetShowHelp(Me.chkSEER77, CType(resources.GetObject("chkSEER77.ShowHelp"), Boolean))
        Me.chkSEER77.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.HelpProvider.SetShowHelp(Me.Label1, CType(resources.GetObject("Label1.ShowHelp"), Boolean))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.HelpProvider.SetShowHelp(Me.Label2, CType(resources.GetObject("Label2.ShowHelp"), Boolean))
        '
        'btnHelpEC
        '
        resources.ApplyResources(Me.btnHelpEC, "btnHelpEC")
        Me.btnHelpEC.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelpEC.Name = "btnHelpEC"
        Me.HelpProvider.SetShowHelp(Me.btnHelpEC, CType(resources.GetObject("btnHelpEC.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnHelpEC, resources.GetString("btnHelpEC.ToolTip"))
        Me.btnHelpEC.UseVisualStyleBackColor = True
        '
        'tslStatus
        '
        Me.tslStatus.BorderStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.tslStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tslStatus.Name = "tslStatus"
        Me.tslStatus.Overflow = System.Windows.Forms.ToolStripItemOverflow.Always
        resources.ApplyResources(Me.tslStatus, "tslStatus")
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.BorderStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.ToolStripStatusLabel1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Overflow = System.Windows.Forms.ToolStripItemOverflow.Always
        resources.ApplyResources(Me.ToolStripStatusLabel1, "ToolStripStatusLabel1")
        '
        'DTToolTips
        '
        Me.DTToolTips.AutomaticDelay = 100
        Me.DTToolTips.AutoPopDelay = 5000
        Me.DTToolTips.InitialDelay = 100
        Me.DTToolTips.ReshowDelay = 5
        Me.DTToolTips.ShowAlways = True
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Image = My.Resources.Resources.disk
        Me.btnSave.Name = "btnSave"
        Me.HelpProvider.SetShowHelp(Me.btnSave, CType(resources.GetObject("btnSave.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnSave, resources.GetString("btnSave.ToolTip"))
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = My.Resources.Resources.door
        Me.btnClose.Name = "btnClose"
        Me.HelpProvider.SetShowHelp(Me.btnClose, CType(resources.GetObject("btnClose.ShowHelp"), Boolean))
        Me.DTToolTips.SetToolTip(Me.btnClose, resources.GetString("btnClose.ToolTip"))
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblDefault
        '
        resources.ApplyResources(Me.lblDefault, "lblDefault")
        Me.lblDefault.Name = "lblDefault"
        Me.HelpProvider.SetShowHelp(Me.lblDefault, CType(resources.GetObject("lblDefault.ShowHelp"), Boolean))
        '
        'cboDisplay
        '
        Me.cboDisplay.FormattingEnabled = True
        resources.ApplyResources(Me.cboDisplay, "cboDisplay")
        Me.cboDisplay.Name = "cboDisplay"
        Me.HelpProvider.SetShowHelp(Me.cboDisplay, CType(resources.GetObject("cboDisplay.ShowHelp"), Boolean))
        '
        'lblDisplayDF
        '
        resources.ApplyResources(Me.lblDisplayDF, "lblDisplayDF")
        Me.lblDisplayDF.Name = "lblDisplayDF"
        Me.HelpProvider.SetShowHelp(Me.lblDisplayDF, CType(resources.GetObject("lblDisplayDF.ShowHelp"), Boolean))
        '
        'HelpProvider
        '
        resources.ApplyResources(Me.HelpProvider, "HelpProvider")
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'ManageDisplayTypes
        '
        Me.AcceptButton = Me.btnSave
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.lblDefault)
        Me.Controls.Add(Me.cboDisplay)
        Me.Controls.Add(Me.lblDisplayDF)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.tabManageDT)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ManageDisplayTypes"
        Me.HelpProvider.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.tabManageDT.ResumeLayout(False)
        Me.TabDType.ResumeLayout(False)
        Me.TabDType.PerformLayout()
        Me.grpDisplayName.ResumeLayout(False)
        Me.grpDisplayName.PerformLayout()
        Me.TabDFields.ResumeLayout(False)
        Me.TabDFields.PerformLayout()
        Me.grpSectionDF.ResumeLayout(False)
        Me.TabCFields.ResumeLayout(False)
        Me.TabEOptions.ResumeLayout(False)
        Me.grpExePoints.ResumeLayout(False)
        Me.grpExeOpt.ResumeLayout(False)
        Me.TabIndvEdits.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.tblIndividualEDITS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabEConfig.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
