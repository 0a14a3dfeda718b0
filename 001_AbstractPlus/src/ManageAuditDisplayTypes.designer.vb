Partial Class ManageAuditDisplayTypes
    Inherits System.Windows.Forms.Form

    Friend WithEvents tabManageDT As System.Windows.Forms.TabControl
    Friend WithEvents TabDType As System.Windows.Forms.TabPage
    Friend WithEvents TabDFields As System.Windows.Forms.TabPage
    Friend WithEvents TabCFields As System.Windows.Forms.TabPage
    Friend WithEvents TabEOptions As System.Windows.Forms.TabPage
    Friend WithEvents TabIndvEdits As System.Windows.Forms.TabPage
    Friend WithEvents lblCurrentDT As System.Windows.Forms.Label
    Friend WithEvents btnHelpDT As System.Windows.Forms.Button
    Friend WithEvents btnDeleteDT As System.Windows.Forms.Button
    Friend WithEvents btnCopyDT As System.Windows.Forms.Button
    Friend WithEvents btnAddDT As System.Windows.Forms.Button
    Friend WithEvents lstCurrentTypes As System.Windows.Forms.ListBox
    Friend WithEvents grpDisplayName As System.Windows.Forms.GroupBox
    Friend WithEvents txtDisplayTypeName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents btnPrintDF As System.Windows.Forms.Button
    Friend WithEvents lstAvailableDF As System.Windows.Forms.ListBox
    Friend WithEvents lblAvalDF As System.Windows.Forms.Label
    Friend WithEvents lblSeqDF As System.Windows.Forms.Label
    Friend WithEvents btnClearDF As System.Windows.Forms.Button
    Friend WithEvents btnProperties As System.Windows.Forms.Button
    Friend WithEvents btnLeftDF As System.Windows.Forms.Button
    Friend WithEvents btnRightDF As System.Windows.Forms.Button
    Friend WithEvents btnDownDF As System.Windows.Forms.Button
    Friend WithEvents btnUpDF As System.Windows.Forms.Button
    Friend WithEvents btnHelpDF As System.Windows.Forms.Button
    Friend WithEvents lblSelectDF As System.Windows.Forms.Label
    Friend WithEvents lstAvailableCF As System.Windows.Forms.ListBox
    Friend WithEvents lblAvalCF As System.Windows.Forms.Label
    Friend WithEvents btnClearCF As System.Windows.Forms.Button
    Friend WithEvents btnLeftCF As System.Windows.Forms.Button
    Friend WithEvents btnRightCF As System.Windows.Forms.Button
    Friend WithEvents btnHelpCF As System.Windows.Forms.Button
    Friend WithEvents lstSelectedCF As System.Windows.Forms.ListBox
    Friend WithEvents lblSelectCF As System.Windows.Forms.Label
    Friend WithEvents cboEDITSet As System.Windows.Forms.ComboBox
    Friend WithEvents lblActEditSet As System.Windows.Forms.Label
    Friend WithEvents grpExePoints As System.Windows.Forms.GroupBox
    Friend WithEvents chkRunEditsSave As System.Windows.Forms.CheckBox
    Friend WithEvents chkRunEditsOpen As System.Windows.Forms.CheckBox
    Friend WithEvents grpExeOpt As System.Windows.Forms.GroupBox
    Friend WithEvents chkWarnings As System.Windows.Forms.CheckBox
    Friend WithEvents chkFailed As System.Windows.Forms.CheckBox
    Friend WithEvents chkEmpty As System.Windows.Forms.CheckBox
    Friend WithEvents lstSelectedDF As System.Windows.Forms.ListBox
    Friend WithEvents lblInsIE As System.Windows.Forms.Label
    Friend WithEvents lblEditSetIE As System.Windows.Forms.Label
    Friend WithEvents btnContinueDF As System.Windows.Forms.Button
    Friend WithEvents btnContinueEO As System.Windows.Forms.Button
    Friend WithEvents btnContinueDT As System.Windows.Forms.Button
    Friend WithEvents btnContinueCF As System.Windows.Forms.Button
    Friend WithEvents grpSectionDF As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' The audit display-type screen: the display type chosen at the top and six tabs (display
    ''' types, their fields, critical fields, edit set options, individual edits, CS calculation),
    ''' each with its Help and Continue buttons.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MDTImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ManToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblDisplay = New System.Windows.Forms.Label()
        Me.cboDisplay = New System.Windows.Forms.ComboBox()
        Me.tabManageDT = New System.Windows.Forms.TabControl()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.TabDType = New System.Windows.Forms.TabPage()
        Me.TabDFields = New System.Windows.Forms.TabPage()
        Me.TabCFields = New System.Windows.Forms.TabPage()
        Me.TabEOptions = New System.Windows.Forms.TabPage()
        Me.TabIndvEdits = New System.Windows.Forms.TabPage()
        Me.TabEConfig = New System.Windows.Forms.TabPage()
        Me.lblCurrentDT = New System.Windows.Forms.Label()
        Me.lstCurrentTypes = New System.Windows.Forms.ListBox()
        Me.btnRightDT = New System.Windows.Forms.Button()
        Me.lblAvailableDT = New System.Windows.Forms.Label()
        Me.lstAvailable = New System.Windows.Forms.ListBox()
        Me.grpDisplayName = New System.Windows.Forms.GroupBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtDisplayTypeName = New System.Windows.Forms.TextBox()
        Me.btnAddDT = New System.Windows.Forms.Button()
        Me.btnCopyDT = New System.Windows.Forms.Button()
        Me.btnDeleteDT = New System.Windows.Forms.Button()
        Me.BtnProjects = New System.Windows.Forms.Button()
        Me.chkAudit = New System.Windows.Forms.CheckBox()
        Me.chkAuditText = New System.Windows.Forms.CheckBox()
        Me.btnHelpDT = New System.Windows.Forms.Button()
        Me.btnContinueDT = New System.Windows.Forms.Button()
        Me.lblAvalDF = New System.Windows.Forms.Label()
        Me.lstAvailableDF = New System.Windows.Forms.ListBox()
        Me.btnRightDF = New System.Windows.Forms.Button()
        Me.btnLeftDF = New System.Windows.Forms.Button()
        Me.btnClearDF = New System.Windows.Forms.Button()
        Me.lblSelectDF = New System.Windows.Forms.Label()
        Me.lstSelectedDF = New System.Windows.Forms.ListBox()
        Me.btnUpDF = New System.Windows.Forms.Button()
        Me.btnDownDF = New System.Windows.Forms.Button()
        Me.lblSeqDF = New System.Windows.Forms.Label()
        Me.grpSectionDF = New System.Windows.Forms.GroupBox()
        Me.lstSectionDF = New System.Windows.Forms.ListBox()
        Me.btnEditSec = New System.Windows.Forms.Button()
        Me.btnProperties = New System.Windows.Forms.Button()
        Me.btnComments = New System.Windows.Forms.Button()
        Me.btnRecode = New System.Windows.Forms.Button()
        Me.btnOther = New System.Windows.Forms.Button()
        Me.btnPrintDF = New System.Windows.Forms.Button()
        Me.btnHelpDF = New System.Windows.Forms.Button()
        Me.btnContinueDF = New System.Windows.Forms.Button()
        Me.lblAvalCF = New System.Windows.Forms.Label()
        Me.lstAvailableCF = New System.Windows.Forms.ListBox()
        Me.btnRightCF = New System.Windows.Forms.Button()
        Me.btnLeftCF = New System.Windows.Forms.Button()
        Me.btnClearCF = New System.Windows.Forms.Button()
        Me.lblSelectCF = New System.Windows.Forms.Label()
        Me.lstSelectedCF = New System.Windows.Forms.ListBox()
        Me.btnHelpCF = New System.Windows.Forms.Button()
        Me.btnContinueCF = New System.Windows.Forms.Button()
        Me.lblActEditSet = New System.Windows.Forms.Label()
        Me.cboEDITSet = New System.Windows.Forms.ComboBox()
        Me.grpExeOpt = New System.Windows.Forms.GroupBox()
        Me.chkEmpty = New System.Windows.Forms.CheckBox()
        Me.chkFailed = New System.Windows.Forms.CheckBox()
        Me.chkWarnings = New System.Windows.Forms.CheckBox()
        Me.chkSuppressInit = New System.Windows.Forms.CheckBox()
        Me.grpExePoints = New System.Windows.Forms.GroupBox()
        Me.chkRunEditsOpen = New System.Windows.Forms.CheckBox()
        Me.chkRunEditsSave = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnHelpEO = New System.Windows.Forms.Button()
        Me.btnContinueEO = New System.Windows.Forms.Button()
        Me.lblEditSetIE = New System.Windows.Forms.Label()
        Me.lblInsIE = New System.Windows.Forms.Label()
        Me.tblIndividualEDITS = New System.Windows.Forms.DataGridView()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkEDIT = New System.Windows.Forms.CheckBox()
        Me.chkSuppressEDIT = New System.Windows.Forms.CheckBox()
        Me.chkSkipEmpty = New System.Windows.Forms.CheckBox()
        Me.chkSkipFail = New System.Windows.Forms.CheckBox()
        Me.chkSupressWarning = New System.Windows.Forms.CheckBox()
        Me.chkNoSkips = New System.Windows.Forms.CheckBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.lblInsIE2 = New System.Windows.Forms.Label()
        Me.btnHelpIE = New System.Windows.Forms.Button()
        Me.btnContinueIE = New System.Windows.Forms.Button()
        Me.lblInstructionsCS = New System.Windows.Forms.Label()
        Me.grpCSCal = New System.Windows.Forms.GroupBox()
        Me.chkAJCC = New System.Windows.Forms.CheckBox()
        Me.chkSEER2000 = New System.Windows.Forms.CheckBox()
        Me.chkSEER77 = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnHelpEC = New System.Windows.Forms.Button()
        Me.fldEDITname = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldOptions = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.fldSuppress = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.fldEmpty = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.fldFailed = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.fldWarning = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.fldSkips = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.tblIndividualEDITS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblDisplay
        '
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.SetBounds(8, 12, 90, 20)
        Me.lblDisplay.Text = "Display type:"
        Me.Controls.Add(Me.lblDisplay)
        '
        'cboDisplay
        '
        Me.cboDisplay.Name = "cboDisplay"
        Me.cboDisplay.SetBounds(100, 8, 300, 21)
        Me.cboDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Controls.Add(Me.cboDisplay)
        '
        'tabManageDT
        '
        Me.tabManageDT.Name = "tabManageDT"
        Me.tabManageDT.SetBounds(8, 40, 744, 436)
        Me.Controls.Add(Me.tabManageDT)
        '
        'btnHelp
        '
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.SetBounds(8, 484, 75, 25)
        Me.btnHelp.Text = "Help"
        Me.Controls.Add(Me.btnHelp)
        '
        'btnSave
        '
        Me.btnSave.Name = "btnSave"
        Me.btnSave.SetBounds(596, 484, 75, 25)
        Me.btnSave.Text = "Save"
        Me.Controls.Add(Me.btnSave)
        '
        'btnClose
        '
        Me.btnClose.Name = "btnClose"
        Me.btnClose.SetBounds(677, 484, 75, 25)
        Me.btnClose.Text = "Close"
        Me.Controls.Add(Me.btnClose)
        '
        'TabDType
        '
        Me.TabDType.Name = "TabDType"
        Me.TabDType.Text = "Display Types"
        Me.TabDType.UseVisualStyleBackColor = True
        Me.tabManageDT.Controls.Add(Me.TabDType)
        '
        'TabDFields
        '
        Me.TabDFields.Name = "TabDFields"
        Me.TabDFields.Text = "Display Fields"
        Me.TabDFields.UseVisualStyleBackColor = True
        Me.tabManageDT.Controls.Add(Me.TabDFields)
        '
        'TabCFields
        '
        Me.TabCFields.Name = "TabCFields"
        Me.TabCFields.Text = "Critical Fields"
        Me.TabCFields.UseVisualStyleBackColor = True
        Me.tabManageDT.Controls.Add(Me.TabCFields)
        '
        'TabEOptions
        '
        Me.TabEOptions.Name = "TabEOptions"
        Me.TabEOptions.Text = "Edit Set Options"
        Me.TabEOptions.UseVisualStyleBackColor = True
        Me.tabManageDT.Controls.Add(Me.TabEOptions)
        '
        'TabIndvEdits
        '
        Me.TabIndvEdits.Name = "TabIndvEdits"
        Me.TabIndvEdits.Text = "Individual Edits"
        Me.TabIndvEdits.UseVisualStyleBackColor = True
        Me.tabManageDT.Controls.Add(Me.TabIndvEdits)
        '
        'TabEConfig
        '
        Me.TabEConfig.Name = "TabEConfig"
        Me.TabEConfig.Text = "CS Calculation"
        Me.TabEConfig.UseVisualStyleBackColor = True
        Me.tabManageDT.Controls.Add(Me.TabEConfig)
        '
        'lblCurrentDT
        '
        Me.lblCurrentDT.Name = "lblCurrentDT"
        Me.lblCurrentDT.SetBounds(8, 8, 260, 18)
        Me.lblCurrentDT.Text = "Current audit display types"
        Me.TabDType.Controls.Add(Me.lblCurrentDT)
        '
        'lstCurrentTypes
        '
        Me.lstCurrentTypes.Name = "lstCurrentTypes"
        Me.lstCurrentTypes.SetBounds(8, 28, 260, 240)
        Me.TabDType.Controls.Add(Me.lstCurrentTypes)
        '
        'btnRightDT
        '
        Me.btnRightDT.Name = "btnRightDT"
        Me.btnRightDT.SetBounds(280, 120, 40, 25)
        Me.btnRightDT.Text = "<<"
        Me.TabDType.Controls.Add(Me.btnRightDT)
        '
        'lblAvailableDT
        '
        Me.lblAvailableDT.Name = "lblAvailableDT"
        Me.lblAvailableDT.SetBounds(332, 8, 260, 18)
        Me.lblAvailableDT.Text = "Abstract display types"
        Me.TabDType.Controls.Add(Me.lblAvailableDT)
        '
        'lstAvailable
        '
        Me.lstAvailable.Name = "lstAvailable"
        Me.lstAvailable.SetBounds(332, 28, 260, 240)
        Me.TabDType.Controls.Add(Me.lstAvailable)
        '
        'grpDisplayName
        '
        Me.grpDisplayName.Name = "grpDisplayName"
        Me.grpDisplayName.SetBounds(8, 276, 584, 56)
        Me.grpDisplayName.Text = "Display type name"
        Me.TabDType.Controls.Add(Me.grpDisplayName)
        '
        'lblName
        '
        Me.lblName.Name = "lblName"
        Me.lblName.SetBounds(8, 24, 50, 18)
        Me.lblName.Text = "Name:"
        Me.grpDisplayName.Controls.Add(Me.lblName)
        '
        'txtDisplayTypeName
        '
        Me.txtDisplayTypeName.Name = "txtDisplayTypeName"
        Me.txtDisplayTypeName.SetBounds(60, 20, 510, 20)
        Me.grpDisplayName.Controls.Add(Me.txtDisplayTypeName)
        '
        'btnAddDT
        '
        Me.btnAddDT.Name = "btnAddDT"
        Me.btnAddDT.SetBounds(604, 36, 120, 25)
        Me.btnAddDT.Text = "Add"
        Me.TabDType.Controls.Add(Me.btnAddDT)
        '
        'btnCopyDT
        '
        Me.btnCopyDT.Name = "btnCopyDT"
        Me.btnCopyDT.SetBounds(604, 66, 120, 25)
        Me.btnCopyDT.Text = "Copy"
        Me.TabDType.Controls.Add(Me.btnCopyDT)
        '
        'btnDeleteDT
        '
        Me.btnDeleteDT.Name = "btnDeleteDT"
        Me.btnDeleteDT.SetBounds(604, 96, 120, 25)
        Me.btnDeleteDT.Text = "Delete"
        Me.TabDType.Controls.Add(Me.btnDeleteDT)
        '
        'BtnProjects
        '
        Me.BtnProjects.Name = "BtnProjects"
        Me.BtnProjects.SetBounds(604, 126, 120, 25)
        Me.BtnProjects.Text = "Projects..."
        Me.TabDType.Controls.Add(Me.BtnProjects)
        '
        'chkAudit
        '
        Me.chkAudit.Name = "chkAudit"
        Me.chkAudit.SetBounds(8, 340, 200, 20)
        Me.chkAudit.Text = "Blind audit"
        Me.TabDType.Controls.Add(Me.chkAudit)
        '
        'chkAuditText
        '
        Me.chkAuditText.Name = "chkAuditText"
        Me.chkAuditText.SetBounds(216, 340, 200, 20)
        Me.chkAuditText.Text = "Blind audit text"
        Me.TabDType.Controls.Add(Me.chkAuditText)
        '
        'btnHelpDT
        '
        Me.btnHelpDT.Name = "btnHelpDT"
        Me.btnHelpDT.SetBounds(8, 376, 75, 25)
        Me.btnHelpDT.Text = "Help"
        Me.TabDType.Controls.Add(Me.btnHelpDT)
        '
        'btnContinueDT
        '
        Me.btnContinueDT.Name = "btnContinueDT"
        Me.btnContinueDT.SetBounds(649, 376, 75, 25)
        Me.btnContinueDT.Text = "Continue"
        Me.TabDType.Controls.Add(Me.btnContinueDT)
        '
        'lblAvalDF
        '
        Me.lblAvalDF.Name = "lblAvalDF"
        Me.lblAvalDF.SetBounds(8, 8, 220, 18)
        Me.lblAvalDF.Text = "Available fields"
        Me.TabDFields.Controls.Add(Me.lblAvalDF)
        '
        'lstAvailableDF
        '
        Me.lstAvailableDF.Name = "lstAvailableDF"
        Me.lstAvailableDF.SetBounds(8, 28, 220, 300)
        Me.TabDFields.Controls.Add(Me.lstAvailableDF)
        '
        'btnRightDF
        '
        Me.btnRightDF.Name = "btnRightDF"
        Me.btnRightDF.SetBounds(236, 100, 40, 25)
        Me.btnRightDF.Text = ">"
        Me.TabDFields.Controls.Add(Me.btnRightDF)
        '
        'btnLeftDF
        '
        Me.btnLeftDF.Name = "btnLeftDF"
        Me.btnLeftDF.SetBounds(236, 130, 40, 25)
        Me.btnLeftDF.Text = "<"
        Me.TabDFields.Controls.Add(Me.btnLeftDF)
        '
        'btnClearDF
        '
        Me.btnClearDF.Name = "btnClearDF"
        Me.btnClearDF.SetBounds(236, 160, 40, 25)
        Me.btnClearDF.Text = "<<"
        Me.TabDFields.Controls.Add(Me.btnClearDF)
        '
        'lblSelectDF
        '
        Me.lblSelectDF.Name = "lblSelectDF"
        Me.lblSelectDF.SetBounds(284, 8, 220, 18)
        Me.lblSelectDF.Text = "Fields of the section"
        Me.TabDFields.Controls.Add(Me.lblSelectDF)
        '
        'lstSelectedDF
        '
        Me.lstSelectedDF.Name = "lstSelectedDF"
        Me.lstSelectedDF.SetBounds(284, 28, 220, 300)
        Me.TabDFields.Controls.Add(Me.lstSelectedDF)
        '
        'btnUpDF
        '
        Me.btnUpDF.Name = "btnUpDF"
        Me.btnUpDF.SetBounds(512, 100, 40, 25)
        Me.btnUpDF.Text = "Up"
        Me.TabDFields.Controls.Add(Me.btnUpDF)
        '
        'btnDownDF
        '
        Me.btnDownDF.Name = "btnDownDF"
        Me.btnDownDF.SetBounds(512, 130, 40, 25)
        Me.btnDownDF.Text = "Down"
        Me.TabDFields.Controls.Add(Me.btnDownDF)
        '
        'lblSeqDF
        '
        Me.lblSeqDF.Name = "lblSeqDF"
        Me.lblSeqDF.SetBounds(512, 60, 60, 36)
        Me.lblSeqDF.Text = "Order"
        Me.lblSeqDF.AutoSize = False
        Me.TabDFields.Controls.Add(Me.lblSeqDF)
        '
        'grpSectionDF
        '
        Me.grpSectionDF.Name = "grpSectionDF"
        Me.grpSectionDF.SetBounds(560, 8, 168, 320)
        Me.grpSectionDF.Text = "Sections"
        Me.TabDFields.Controls.Add(Me.grpSectionDF)
        '
        'lstSectionDF
        '
        Me.lstSectionDF.Name = "lstSectionDF"
        Me.lstSectionDF.SetBounds(8, 20, 152, 230)
        Me.grpSectionDF.Controls.Add(Me.lstSectionDF)
        '
        'btnEditSec
        '
        Me.btnEditSec.Name = "btnEditSec"
        Me.btnEditSec.SetBounds(8, 258, 152, 25)
        Me.btnEditSec.Text = "Edit sections..."
        Me.grpSectionDF.Controls.Add(Me.btnEditSec)
        '
        'btnProperties
        '
        Me.btnProperties.Name = "btnProperties"
        Me.btnProperties.SetBounds(8, 340, 110, 25)
        Me.btnProperties.Text = "Properties..."
        Me.TabDFields.Controls.Add(Me.btnProperties)
        '
        'btnComments
        '
        Me.btnComments.Name = "btnComments"
        Me.btnComments.SetBounds(124, 340, 110, 25)
        Me.btnComments.Text = "Comments..."
        Me.TabDFields.Controls.Add(Me.btnComments)
        '
        'btnRecode
        '
        Me.btnRecode.Name = "btnRecode"
        Me.btnRecode.SetBounds(240, 340, 110, 25)
        Me.btnRecode.Text = "Recode..."
        Me.TabDFields.Controls.Add(Me.btnRecode)
        '
        'btnOther
        '
        Me.btnOther.Name = "btnOther"
        Me.btnOther.SetBounds(356, 340, 110, 25)
        Me.btnOther.Text = "Other..."
        Me.TabDFields.Controls.Add(Me.btnOther)
        '
        'btnPrintDF
        '
        Me.btnPrintDF.Name = "btnPrintDF"
        Me.btnPrintDF.SetBounds(472, 340, 75, 25)
        Me.btnPrintDF.Text = "Print"
        Me.TabDFields.Controls.Add(Me.btnPrintDF)
        '
        'btnHelpDF
        '
        Me.btnHelpDF.Name = "btnHelpDF"
        Me.btnHelpDF.SetBounds(8, 376, 75, 25)
        Me.btnHelpDF.Text = "Help"
        Me.TabDFields.Controls.Add(Me.btnHelpDF)
        '
        'btnContinueDF
        '
        Me.btnContinueDF.Name = "btnContinueDF"
        Me.btnContinueDF.SetBounds(649, 376, 75, 25)
        Me.btnContinueDF.Text = "Continue"
        Me.TabDFields.Controls.Add(Me.btnContinueDF)
        '
        'lblAvalCF
        '
        Me.lblAvalCF.Name = "lblAvalCF"
        Me.lblAvalCF.SetBounds(8, 8, 300, 18)
        Me.lblAvalCF.Text = "Fields of the display type"
        Me.TabCFields.Controls.Add(Me.lblAvalCF)
        '
        'lstAvailableCF
        '
        Me.lstAvailableCF.Name = "lstAvailableCF"
        Me.lstAvailableCF.SetBounds(8, 28, 300, 320)
        Me.TabCFields.Controls.Add(Me.lstAvailableCF)
        '
        'btnRightCF
        '
        Me.btnRightCF.Name = "btnRightCF"
        Me.btnRightCF.SetBounds(318, 140, 40, 25)
        Me.btnRightCF.Text = ">"
        Me.TabCFields.Controls.Add(Me.btnRightCF)
        '
        'btnLeftCF
        '
        Me.btnLeftCF.Name = "btnLeftCF"
        Me.btnLeftCF.SetBounds(318, 170, 40, 25)
        Me.btnLeftCF.Text = "<"
        Me.TabCFields.Controls.Add(Me.btnLeftCF)
        '
        'btnClearCF
        '
        Me.btnClearCF.Name = "btnClearCF"
        Me.btnClearCF.SetBounds(318, 200, 40, 25)
        Me.btnClearCF.Text = "<<"
        Me.TabCFields.Controls.Add(Me.btnClearCF)
        '
        'lblSelectCF
        '
        Me.lblSelectCF.Name = "lblSelectCF"
        Me.lblSelectCF.SetBounds(368, 8, 300, 18)
        Me.lblSelectCF.Text = "Critical fields"
        Me.TabCFields.Controls.Add(Me.lblSelectCF)
        '
        'lstSelectedCF
        '
        Me.lstSelectedCF.Name = "lstSelectedCF"
        Me.lstSelectedCF.SetBounds(368, 28, 300, 320)
        Me.TabCFields.Controls.Add(Me.lstSelectedCF)
        '
        'btnHelpCF
        '
        Me.btnHelpCF.Name = "btnHelpCF"
        Me.btnHelpCF.SetBounds(8, 376, 75, 25)
        Me.btnHelpCF.Text = "Help"
        Me.TabCFields.Controls.Add(Me.btnHelpCF)
        '
        'btnContinueCF
        '
        Me.btnContinueCF.Name = "btnContinueCF"
        Me.btnContinueCF.SetBounds(649, 376, 75, 25)
        Me.btnContinueCF.Text = "Continue"
        Me.TabCFields.Controls.Add(Me.btnContinueCF)
        '
        'lblActEditSet
        '
        Me.lblActEditSet.Name = "lblActEditSet"
        Me.lblActEditSet.SetBounds(8, 12, 100, 18)
        Me.lblActEditSet.Text = "Edit set:"
        Me.TabEOptions.Controls.Add(Me.lblActEditSet)
        '
        'cboEDITSet
        '
        Me.cboEDITSet.Name = "cboEDITSet"
        Me.cboEDITSet.SetBounds(110, 8, 300, 21)
        Me.cboEDITSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TabEOptions.Controls.Add(Me.cboEDITSet)
        '
        'grpExeOpt
        '
        Me.grpExeOpt.Name = "grpExeOpt"
        Me.grpExeOpt.SetBounds(8, 40, 350, 150)
        Me.grpExeOpt.Text = "Execution options"
        Me.TabEOptions.Controls.Add(Me.grpExeOpt)
        '
        'chkEmpty
        '
        Me.chkEmpty.Name = "chkEmpty"
        Me.chkEmpty.SetBounds(12, 22, 320, 20)
        Me.chkEmpty.Text = "Skip edits when a field is empty"
        Me.grpExeOpt.Controls.Add(Me.chkEmpty)
        '
        'chkFailed
        '
        Me.chkFailed.Name = "chkFailed"
        Me.chkFailed.SetBounds(12, 46, 320, 20)
        Me.chkFailed.Text = "Skip edits when a field fails"
        Me.grpExeOpt.Controls.Add(Me.chkFailed)
        '
        'chkWarnings
        '
        Me.chkWarnings.Name = "chkWarnings"
        Me.chkWarnings.SetBounds(12, 70, 320, 20)
        Me.chkWarnings.Text = "Suppress warnings when an edit fails"
        Me.grpExeOpt.Controls.Add(Me.chkWarnings)
        '
        'chkSuppressInit
        '
        Me.chkSuppressInit.Name = "chkSuppressInit"
        Me.chkSuppressInit.SetBounds(12, 94, 320, 20)
        Me.chkSuppressInit.Text = "Suppress initial edits"
        Me.grpExeOpt.Controls.Add(Me.chkSuppressInit)
        '
        'grpExePoints
        '
        Me.grpExePoints.Name = "grpExePoints"
        Me.grpExePoints.SetBounds(370, 40, 350, 150)
        Me.grpExePoints.Text = "Run edits"
        Me.TabEOptions.Controls.Add(Me.grpExePoints)
        '
        'chkRunEditsOpen
        '
        Me.chkRunEditsOpen.Name = "chkRunEditsOpen"
        Me.chkRunEditsOpen.SetBounds(12, 22, 320, 20)
        Me.chkRunEditsOpen.Text = "When an abstract is opened"
        Me.grpExePoints.Controls.Add(Me.chkRunEditsOpen)
        '
        'chkRunEditsSave
        '
        Me.chkRunEditsSave.Name = "chkRunEditsSave"
        Me.chkRunEditsSave.SetBounds(12, 46, 320, 20)
        Me.chkRunEditsSave.Text = "When an abstract is saved"
        Me.grpExePoints.Controls.Add(Me.chkRunEditsSave)
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(8, 200, 712, 36)
        Me.Label1.Text = "These options apply to every edit of the edit set unless an edit has its own options (Individual Edits)."
        Me.Label1.AutoSize = False
        Me.TabEOptions.Controls.Add(Me.Label1)
        '
        'btnHelpEO
        '
        Me.btnHelpEO.Name = "btnHelpEO"
        Me.btnHelpEO.SetBounds(8, 376, 75, 25)
        Me.btnHelpEO.Text = "Help"
        Me.TabEOptions.Controls.Add(Me.btnHelpEO)
        '
        'btnContinueEO
        '
        Me.btnContinueEO.Name = "btnContinueEO"
        Me.btnContinueEO.SetBounds(649, 376, 75, 25)
        Me.btnContinueEO.Text = "Continue"
        Me.TabEOptions.Controls.Add(Me.btnContinueEO)
        '
        'lblEditSetIE
        '
        Me.lblEditSetIE.Name = "lblEditSetIE"
        Me.lblEditSetIE.SetBounds(8, 8, 712, 18)
        Me.TabIndvEdits.Controls.Add(Me.lblEditSetIE)
        '
        'lblInsIE
        '
        Me.lblInsIE.Name = "lblInsIE"
        Me.lblInsIE.SetBounds(8, 28, 712, 18)
        Me.lblInsIE.Text = "Check the options of individual edits, then Apply."
        Me.TabIndvEdits.Controls.Add(Me.lblInsIE)
        '
        'tblIndividualEDITS
        '
        Me.tblIndividualEDITS.Name = "tblIndividualEDITS"
        Me.tblIndividualEDITS.SetBounds(8, 50, 712, 220)
        Me.TabIndvEdits.Controls.Add(Me.tblIndividualEDITS)
        '
        'GroupBox2
        '
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.SetBounds(8, 276, 712, 72)
        Me.GroupBox2.Text = "Options of the selected edits"
        Me.TabIndvEdits.Controls.Add(Me.GroupBox2)
        '
        'chkEDIT
        '
        Me.chkEDIT.Name = "chkEDIT"
        Me.chkEDIT.SetBounds(12, 20, 160, 20)
        Me.chkEDIT.Text = "Edit set options"
        Me.GroupBox2.Controls.Add(Me.chkEDIT)
        '
        'chkSuppressEDIT
        '
        Me.chkSuppressEDIT.Name = "chkSuppressEDIT"
        Me.chkSuppressEDIT.SetBounds(180, 20, 160, 20)
        Me.chkSuppressEDIT.Text = "Suppress edit"
        Me.GroupBox2.Controls.Add(Me.chkSuppressEDIT)
        '
        'chkSkipEmpty
        '
        Me.chkSkipEmpty.Name = "chkSkipEmpty"
        Me.chkSkipEmpty.SetBounds(348, 20, 160, 20)
        Me.chkSkipEmpty.Text = "Skip if empty"
        Me.GroupBox2.Controls.Add(Me.chkSkipEmpty)
        '
        'chkSkipFail
        '
        Me.chkSkipFail.Name = "chkSkipFail"
        Me.chkSkipFail.SetBounds(516, 20, 160, 20)
        Me.chkSkipFail.Text = "Skip if fails"
        Me.GroupBox2.Controls.Add(Me.chkSkipFail)
        '
        'chkSupressWarning
        '
        Me.chkSupressWarning.Name = "chkSupressWarning"
        Me.chkSupressWarning.SetBounds(12, 44, 160, 20)
        Me.chkSupressWarning.Text = "Suppress warning"
        Me.GroupBox2.Controls.Add(Me.chkSupressWarning)
        '
        'chkNoSkips
        '
        Me.chkNoSkips.Name = "chkNoSkips"
        Me.chkNoSkips.SetBounds(180, 44, 160, 20)
        Me.chkNoSkips.Text = "No skips"
        Me.GroupBox2.Controls.Add(Me.chkNoSkips)
        '
        'btnApply
        '
        Me.btnApply.Name = "btnApply"
        Me.btnApply.SetBounds(645, 352, 75, 22)
        Me.btnApply.Text = "Apply"
        Me.TabIndvEdits.Controls.Add(Me.btnApply)
        '
        'lblInsIE2
        '
        Me.lblInsIE2.Name = "lblInsIE2"
        Me.lblInsIE2.SetBounds(8, 352, 600, 18)
        Me.lblInsIE2.Text = "Options checked here override the edit set options for that edit."
        Me.TabIndvEdits.Controls.Add(Me.lblInsIE2)
        '
        'btnHelpIE
        '
        Me.btnHelpIE.Name = "btnHelpIE"
        Me.btnHelpIE.SetBounds(8, 376, 75, 25)
        Me.btnHelpIE.Text = "Help"
        Me.TabIndvEdits.Controls.Add(Me.btnHelpIE)
        '
        'btnContinueIE
        '
        Me.btnContinueIE.Name = "btnContinueIE"
        Me.btnContinueIE.SetBounds(649, 376, 75, 25)
        Me.btnContinueIE.Text = "Continue"
        Me.TabIndvEdits.Controls.Add(Me.btnContinueIE)
        '
        'lblInstructionsCS
        '
        Me.lblInstructionsCS.Name = "lblInstructionsCS"
        Me.lblInstructionsCS.SetBounds(8, 8, 712, 36)
        Me.lblInstructionsCS.Text = "Choose the stages the Collaborative Stage calculation derives for this display type."
        Me.lblInstructionsCS.AutoSize = False
        Me.TabEConfig.Controls.Add(Me.lblInstructionsCS)
        '
        'grpCSCal
        '
        Me.grpCSCal.Name = "grpCSCal"
        Me.grpCSCal.SetBounds(8, 48, 350, 100)
        Me.grpCSCal.Text = "Collaborative Stage calculation"
        Me.TabEConfig.Controls.Add(Me.grpCSCal)
        '
        'chkAJCC
        '
        Me.chkAJCC.Name = "chkAJCC"
        Me.chkAJCC.SetBounds(12, 22, 320, 20)
        Me.chkAJCC.Text = "AJCC stage"
        Me.grpCSCal.Controls.Add(Me.chkAJCC)
        '
        'chkSEER2000
        '
        Me.chkSEER2000.Name = "chkSEER2000"
        Me.chkSEER2000.SetBounds(12, 46, 320, 20)
        Me.chkSEER2000.Text = "SEER Summary Stage 2000"
        Me.grpCSCal.Controls.Add(Me.chkSEER2000)
        '
        'chkSEER77
        '
        Me.chkSEER77.Name = "chkSEER77"
        Me.chkSEER77.SetBounds(12, 70, 320, 20)
        Me.chkSEER77.Text = "SEER Summary Stage 1977"
        Me.grpCSCal.Controls.Add(Me.chkSEER77)
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(8, 156, 712, 18)
        Me.TabEConfig.Controls.Add(Me.Label2)
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(8, 178, 712, 18)
        Me.TabEConfig.Controls.Add(Me.Label3)
        '
        'btnHelpEC
        '
        Me.btnHelpEC.Name = "btnHelpEC"
        Me.btnHelpEC.SetBounds(8, 376, 75, 25)
        Me.btnHelpEC.Text = "Help"
        Me.TabEConfig.Controls.Add(Me.btnHelpEC)
        Me.fldEDITname.HeaderText = "Edit"
        Me.fldEDITname.Name = "fldEDITname"
        Me.fldEDITname.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldEDITname.ReadOnly = True
        Me.fldOptions.HeaderText = "Edit set options"
        Me.fldOptions.Name = "fldOptions"
        Me.fldSuppress.HeaderText = "Suppress"
        Me.fldSuppress.Name = "fldSuppress"
        Me.fldEmpty.HeaderText = "Skip if empty"
        Me.fldEmpty.Name = "fldEmpty"
        Me.fldFailed.HeaderText = "Skip if fails"
        Me.fldFailed.Name = "fldFailed"
        Me.fldWarning.HeaderText = "Suppress warning"
        Me.fldWarning.Name = "fldWarning"
        Me.fldSkips.HeaderText = "No skips"
        Me.fldSkips.Name = "fldSkips"
        Me.tblIndividualEDITS.AllowUserToAddRows = False
        Me.tblIndividualEDITS.AllowUserToDeleteRows = False
        Me.tblIndividualEDITS.RowHeadersVisible = False
        Me.tblIndividualEDITS.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.fldEDITname, Me.fldOptions, Me.fldSuppress, Me.fldEmpty, Me.fldFailed, Me.fldWarning, Me.fldSkips})
        Me.MDTImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.MDTImageList.ImageSize = New System.Drawing.Size(16, 16)
        '
        'ManageAuditDisplayTypes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 517)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "ManageAuditDisplayTypes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Audit Display Types"
        CType(Me.tblIndividualEDITS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
