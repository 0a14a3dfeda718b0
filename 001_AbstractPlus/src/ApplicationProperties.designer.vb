<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApplicationProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ApplicationProperties))
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.Reports = New System.Windows.Forms.TabPage()
        Me.btnHelpRpt = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.cboDateFormat = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.gbState = New System.Windows.Forms.GroupBox()
        Me.txtReportTitle = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.gbReport = New System.Windows.Forms.GroupBox()
        Me.btnReportPath = New System.Windows.Forms.Button()
        Me.txtReportPath = New System.Windows.Forms.TextBox()
        Me.lblReportFolder = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.btnHelpDB = New System.Windows.Forms.Button()
        Me.gbAudtDB = New System.Windows.Forms.GroupBox()
        Me.btnAuditDB = New System.Windows.Forms.Button()
        Me.txtAuditDB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gbBackUp = New System.Windows.Forms.GroupBox()
        Me.btnbackup = New System.Windows.Forms.Button()
        Me.txtBackup = New System.Windows.Forms.TextBox()
        Me.lblBackup = New System.Windows.Forms.Label()
        Me.gbDB = New System.Windows.Forms.GroupBox()
        Me.btnDB = New System.Windows.Forms.Button()
        Me.txtDB = New System.Windows.Forms.TextBox()
        Me.lblDB = New System.Windows.Forms.Label()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.txtSQLConnection = New System.Windows.Forms.TextBox()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.rbSQLServer = New System.Windows.Forms.RadioButton()
        Me.rbAccess = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rbDatabaseFolderNo = New System.Windows.Forms.RadioButton()
        Me.rbDatabaseFolderYes = New System.Windows.Forms.RadioButton()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.btnHelpPE = New System.Windows.Forms.Button()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.txtTest = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.txtRegularExpression = New System.Windows.Forms.TextBox()
        Me.lblTest = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblReg = New System.Windows.Forms.Label()
        Me.chkDefault = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.btnHelpSQ = New System.Windows.Forms.Button()
        Me.txtChallengeQuestion = New System.Windows.Forms.TextBox()
        Me.lblChallengeQuestion = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lstChallengeQuestions = New System.Windows.Forms.ListBox()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnHelpSP = New System.Windows.Forms.Button()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtAnswerQuestions = New System.Windows.Forms.TextBox()
        Me.lblAnswerQuestions = New System.Windows.Forms.Label()
        Me.txtSetupQuestions = New System.Windows.Forms.TextBox()
        Me.lblSetupQuestions = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkStrongPasswords = New System.Windows.Forms.CheckBox()
        Me.txtHistory = New System.Windows.Forms.TextBox()
        Me.lblHistory = New System.Windows.Forms.Label()
        Me.lblDays = New System.Windows.Forms.Label()
        Me.txtPasswordExpires = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.rbEnableCS2016_No = New System.Windows.Forms.RadioButton()
        Me.rbEnableCS2016_Yes = New System.Windows.Forms.RadioButton()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.rbUAT = New System.Windows.Forms.RadioButton()
        Me.rbProduction = New System.Windows.Forms.RadioButton()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtAutoSaveInterval = New System.Windows.Forms.TextBox()
        Me.TimeInterval = New System.Windows.Forms.TrackBar()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtNumOfDays = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.rbApplicationUpdateNo = New System.Windows.Forms.RadioButton()
        Me.rbApplicationUpdateYes = New System.Windows.Forms.RadioButton()
        Me.btnHelpGen = New System.Windows.Forms.Button()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.cboExportFormat = New System.Windows.Forms.ComboBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.rbCopyDxNo = New System.Windows.Forms.RadioButton()
        Me.rbCopyDxYes = New System.Windows.Forms.RadioButton()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rbDateCompleteNo = New System.Windows.Forms.RadioButton()
        Me.rbDateCompleteYes = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rbVendorNo = New System.Windows.Forms.RadioButton()
        Me.rbVenderYes = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rbNoID = New System.Windows.Forms.RadioButton()
        Me.rbYesID = New System.Windows.Forms.RadioButton()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.rbAgeNo = New System.Windows.Forms.RadioButton()
        Me.rbAgeF5 = New System.Windows.Forms.RadioButton()
        Me.rbAgeAuto = New System.Windows.Forms.RadioButton()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.rbExportDisable = New System.Windows.Forms.RadioButton()
        Me.rbExportNo = New System.Windows.Forms.RadioButton()
        Me.rbExportYes = New System.Windows.Forms.RadioButton()
        Me.AppProperties = New System.Windows.Forms.TabControl()
        Me.Reports.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.gbState.SuspendLayout()
        Me.gbReport.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.gbAudtDB.SuspendLayout()
        Me.gbBackUp.SuspendLayout()
        Me.gbDB.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        CType(Me.TimeInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.AppProperties.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Image = My.Resources.Resources.accept
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = My.Resources.Resources.door
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.BackgroundImage = My.Resources.Resources.Help32x32
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'Reports
        '
        Me.Reports.Controls.Add(Me.btnHelpRpt)
        Me.Reports.Controls.Add(Me.GroupBox7)
        Me.Reports.Controls.Add(Me.gbState)
        Me.Reports.Controls.Add(Me.gbReport)
        resources.ApplyResources(Me.Reports, "Reports")
        Me.Reports.Name = "Reports"
        Me.Reports.UseVisualStyleBackColor = True
        '
        'btnHelpRpt
        '
        resources.ApplyResources(Me.btnHelpRpt, "btnHelpRpt")
        Me.btnHelpRpt.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelpRpt.Name = "btnHelpRpt"
        Me.btnHelpRpt.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.cboDateFormat)
        Me.GroupBox7.Controls.Add(Me.Label4)
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        '
        'cboDateFormat
        '
        Me.cboDateFormat.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cboDateFormat.DropDownWidth = 100
        Me.cboDateFormat.FormattingEnabled = True
        Me.cboDateFormat.Items.AddRange(New Object() {resources.GetString("cboDateFormat.Items"), resources.GetString("cboDateFormat.Items1"), resources.GetString("cboDateFormat.Items2"), resources.GetString("cboDateFormat.Items3"), resources.GetString("cboDateFormat.Items4"), resources.GetString("cboDateFormat.Items5"), resources.GetString("cboDateFormat.Items6"), resources.GetString("cboDateFormat.Items7"), resources.GetString("cboDateFormat.Items8")})
        resources.ApplyResources(Me.cboDateFormat, "cboDateFormat")
        Me.cboDateFormat.Name = "cboDateFormat"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'gbState
        '
        Me.gbState.Controls.Add(Me.txtReportTitle)
        Me.gbState.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.gbState, "gbState")
        Me.gbState.Name = "gbState"
        Me.gbState.TabStop = False
        '
        'txtReportTitle
        '
        resources.ApplyResources(Me.txtReportTitle, "txtReportTitle")
        Me.txtReportTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtReportTitle.Name = "txtReportTitle"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'gbReport
        '
        Me.gbReport.Controls.Add(Me.btnReportPath)
        Me.gbReport.Controls.Add(Me.txtReportPath)
        Me.gbReport.Controls.Add(Me.lblReportFolder)
        resources.ApplyResources(Me.gbReport, "gbReport")
        Me.gbReport.Name = "gbReport"
        Me.gbReport.TabStop = False
        '
        'btnReportPath
        '
        resources.ApplyResources(Me.btnReportPath, "btnReportPath")
        Me.btnReportPath.Image = My.Resources.Resources.folder_explore
        Me.btnReportPath.Name = "btnReportPath"
        Me.btnReportPath.UseVisualStyleBackColor = True
        '
        'txtReportPath
        '
        resources.ApplyResources(Me.txtReportPath, "txtReportPath")
        Me.txtReportPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtReportPath.Name = "txtReportPath"
        '
        'lblReportFolder
        '
        resources.ApplyResources(Me.lblReportFolder, "lblReportFolder")
        Me.lblReportFolder.Name = "lblReportFolder"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.btnHelpDB)
        Me.TabPage3.Controls.Add(Me.gbAudtDB)
        Me.TabPage3.Controls.Add(Me.gbBackUp)
        Me.TabPage3.Controls.Add(Me.gbDB)
        Me.TabPage3.Controls.Add(Me.GroupBox16)
        Me.TabPage3.Controls.Add(Me.GroupBox15)
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'btnHelpDB
        '
        resources.ApplyResources(Me.btnHelpDB, "btnHelpDB")
        Me.btnHelpDB.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelpDB.Name = "btnHelpDB"
        Me.btnHelpDB.UseVisualStyleBackColor = True
        '
        'gbAudtDB
        '
        Me.gbAudtDB.Controls.Add(Me.btnAuditDB)
        Me.gbAudtDB.Controls.Add(Me.txtAuditDB)
        Me.gbAudtDB.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.gbAudtDB, "gbAudtDB")
        Me.gbAudtDB.Name = "gbAudtDB"
        Me.gbAudtDB.TabStop = False
        '
        'btnAuditDB
        '
        resources.ApplyResources(Me.btnAuditDB, "btnAuditDB")
        Me.btnAuditDB.Image = My.Resources.Resources.folder_explore
        Me.btnAuditDB.Name = "btnAuditDB"
        Me.btnAuditDB.UseVisualStyleBackColor = True
        '
        'txtAuditDB
        '
        resources.ApplyResources(Me.txtAuditDB, "txtAuditDB")
        Me.txtAuditDB.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtAuditDB.Name = "txtAuditDB"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'gbBackUp
        '
        Me.gbBackUp.Controls.Add(Me.btnbackup)
        Me.gbBackUp.Controls.Add(Me.txtBackup)
        Me.gbBackUp.Controls.Add(Me.lblBackup)
        resources.ApplyResources(Me.gbBackUp, "gbBackUp")
        Me.gbBackUp.Name = "gbBackUp"
        Me.gbBackUp.TabStop = False
        '
        'btnbackup
        '
        resources.ApplyResources(Me.btnbackup, "btnbackup")
        Me.btnbackup.Image = My.Resources.Resources.folder_explore
        Me.btnbackup.Name = "btnbackup"
        Me.btnbackup.UseVisualStyleBackColor = True
        '
        'txtBackup
        '
        resources.ApplyResources(Me.txtBackup, "txtBackup")
        Me.txtBackup.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtBackup.Name = "txtBackup"
        '
        'lblBackup
        '
        resources.ApplyResources(Me.lblBackup, "lblBackup")
        Me.lblBackup.Name = "lblBackup"
        '
        'gbDB
        '
        Me.gbDB.Controls.Add(Me.btnDB)
        Me.gbDB.Controls.Add(Me.txtDB)
        Me.gbDB.Controls.Add(Me.lblDB)
        resources.ApplyResources(Me.gbDB, "gbDB")
        Me.gbDB.Name = "gbDB"
        Me.gbDB.TabStop = False
        '
        'btnDB
        '
        resources.ApplyResources(Me.btnDB, "btnDB")
        Me.btnDB.Image = My.Resources.Resources.folder_explore
        Me.btnDB.Name = "btnDB"
        Me.btnDB.UseVisualStyleBackColor = True
        '
        'txtDB
        '
        resources.ApplyResources(Me.txtDB, "txtDB")
        Me.txtDB.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDB.Name = "txtDB"
        '
        'lblDB
        '
        resources.ApplyResources(Me.lblDB, "lblDB")
        Me.lblDB.Name = "lblDB"
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.txtSQLConnection)
        resources.ApplyResources(Me.GroupBox16, "GroupBox16")
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.TabStop = False
        '
        'txtSQLConnection
        '
        resources.ApplyResources(Me.txtSQLConnection, "txtSQLConnection")
        Me.txtSQLConnection.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtSQLConnection.Name = "txtSQLConnection"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.rbSQLServer)
        Me.GroupBox15.Controls.Add(Me.rbAccess)
        resources.ApplyResources(Me.GroupBox15, "GroupBox15")
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.TabStop = False
        '
        'rbSQLServer
        '
        resources.ApplyResources(Me.rbSQLServer, "rbSQLServer")
        Me.rbSQLServer.Name = "rbSQLServer"
        Me.rbSQLServer.TabStop = True
        Me.rbSQLServer.UseVisualStyleBackColor = True
        '
        'rbAccess
        '
        resources.ApplyResources(Me.rbAccess, "rbAccess")
        Me.rbAccess.Name = "rbAccess"
        Me.rbAccess.TabStop = True
        Me.rbAccess.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rbDatabaseFolderNo)
        Me.GroupBox4.Controls.Add(Me.rbDatabaseFolderYes)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'rbDatabaseFolderNo
        '
        resources.ApplyResources(Me.rbDatabaseFolderNo, "rbDatabaseFolderNo")
        Me.rbDatabaseFolderNo.Name = "rbDatabaseFolderNo"
        Me.rbDatabaseFolderNo.TabStop = True
        Me.rbDatabaseFolderNo.UseVisualStyleBackColor = True
        '
        'rbDatabaseFolderYes
        '
        resources.ApplyResources(Me.rbDatabaseFolderYes, "rbDatabaseFolderYes")
        Me.rbDatabaseFolderYes.Name = "rbDatabaseFolderYes"
        Me.rbDatabaseFolderYes.TabStop = True
        Me.rbDatabaseFolderYes.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.btnHelpPE)
        Me.TabPage5.Controls.Add(Me.btnTest)
        Me.TabPage5.Controls.Add(Me.txtTest)
        Me.TabPage5.Controls.Add(Me.txtDescription)
        Me.TabPage5.Controls.Add(Me.txtRegularExpression)
        Me.TabPage5.Controls.Add(Me.lblTest)
        Me.TabPage5.Controls.Add(Me.lblDescription)
        Me.TabPage5.Controls.Add(Me.lblReg)
        Me.TabPage5.Controls.Add(Me.chkDefault)
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'btnHelpPE
        '
        resources.ApplyResources(Me.btnHelpPE, "btnHelpPE")
        Me.btnHelpPE.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelpPE.Name = "btnHelpPE"
        Me.btnHelpPE.UseVisualStyleBackColor = True
        '
        'btnTest
        '
        Me.btnTest.Image = My.Resources.Resources.wand1
        resources.ApplyResources(Me.btnTest, "btnTest")
        Me.btnTest.Name = "btnTest"
        Me.btnTest.UseVisualStyleBackColor = True
        '
        'txtTest
        '
        Me.txtTest.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.txtTest, "txtTest")
        Me.txtTest.Name = "txtTest"
        '
        'txtDescription
        '
        Me.txtDescription.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.txtDescription, "txtDescription")
        Me.txtDescription.Name = "txtDescription"
        '
        'txtRegularExpression
        '
        Me.txtRegularExpression.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.txtRegularExpression, "txtRegularExpression")
        Me.txtRegularExpression.Name = "txtRegularExpression"
        '
        'lblTest
        '
        resources.ApplyResources(Me.lblTest, "lblTest")
        Me.lblTest.Name = "lblTest"
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.Name = "lblDescription"
        '
        'lblReg
        '
        resources.ApplyResources(Me.lblReg, "lblReg")
        Me.lblReg.Name = "lblReg"
        '
        'chkDefault
        '
        resources.ApplyResources(Me.chkDefault, "chkDefault")
        Me.chkDefault.Name = "chkDefault"
        Me.chkDefault.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.btnHelpSQ)
        Me.TabPage4.Controls.Add(Me.txtChallengeQuestion)
        Me.TabPage4.Controls.Add(Me.lblChallengeQuestion)
        Me.TabPage4.Controls.Add(Me.GroupBox1)
        Me.TabPage4.Controls.Add(Me.btnRemove)
        Me.TabPage4.Controls.Add(Me.btnAdd)
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'btnHelpSQ
        '
        resources.ApplyResources(Me.btnHelpSQ, "btnHelpSQ")
        Me.btnHelpSQ.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelpSQ.Name = "btnHelpSQ"
        Me.btnHelpSQ.UseVisualStyleBackColor = True
        '
        'txtChallengeQuestion
        '
        Me.txtChallengeQuestion.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.txtChallengeQuestion, "txtChallengeQuestion")
        Me.txtChallengeQuestion.Name = "txtChallengeQuestion"
        '
        'lblChallengeQuestion
        '
        resources.ApplyResources(Me.lblChallengeQuestion, "lblChallengeQuestion")
        Me.lblChallengeQuestion.Name = "lblChallengeQuestion"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstChallengeQuestions)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lstChallengeQuestions
        '
        Me.lstChallengeQuestions.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lstChallengeQuestions.FormattingEnabled = True
        resources.ApplyResources(Me.lstChallengeQuestions, "lstChallengeQuestions")
        Me.lstChallengeQuestions.Name = "lstChallengeQuestions"
        Me.lstChallengeQuestions.Sorted = True
        '
        'btnRemove
        '
        resources.ApplyResources(Me.btnRemove, "btnRemove")
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        resources.ApplyResources(Me.btnAdd, "btnAdd")
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnHelpSP)
        Me.TabPage2.Controls.Add(Me.GroupBox12)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'btnHelpSP
        '
        resources.ApplyResources(Me.btnHelpSP, "btnHelpSP")
        Me.btnHelpSP.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelpSP.Name = "btnHelpSP"
        Me.btnHelpSP.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Label1)
        Me.GroupBox12.Controls.Add(Me.txtAnswerQuestions)
        Me.GroupBox12.Controls.Add(Me.lblAnswerQuestions)
        Me.GroupBox12.Controls.Add(Me.txtSetupQuestions)
        Me.GroupBox12.Controls.Add(Me.lblSetupQuestions)
        resources.ApplyResources(Me.GroupBox12, "GroupBox12")
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtAnswerQuestions
        '
        Me.txtAnswerQuestions.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.txtAnswerQuestions, "txtAnswerQuestions")
        Me.txtAnswerQuestions.Name = "txtAnswerQuestions"
        '
        'lblAnswerQuestions
        '
        resources.ApplyResources(Me.lblAnswerQuestions, "lblAnswerQuestions")
        Me.lblAnswerQuestions.Name = "lblAnswerQuestions"
        '
        'txtSetupQuestions
        '
        Me.txtSetupQuestions.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.txtSetupQuestions, "txtSetupQuestions")
        Me.txtSetupQuestions.Name = "txtSetupQuestions"
        '
        'lblSetupQuestions
        '
        resources.ApplyResources(Me.lblSetupQuestions, "lblSetupQuestions")
        Me.lblSetupQuestions.Name = "lblSetupQuestions"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkStrongPasswords)
        Me.GroupBox2.Controls.Add(Me.txtHistory)
        Me.GroupBox2.Controls.Add(Me.lblHistory)
        Me.GroupBox2.Controls.Add(Me.lblDays)
        Me.GroupBox2.Controls.Add(Me.txtPasswordExpires)
        Me.GroupBox2.Controls.Add(Me.lblPassword)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'chkStrongPasswords
        '
        resources.ApplyResources(Me.chkStrongPasswords, "chkStrongPasswords")
        Me.chkStrongPasswords.Name = "chkStrongPasswords"
        Me.chkStrongPasswords.UseVisualStyleBackColor = True
        '
        'txtHistory
        '
        Me.txtHistory.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.txtHistory, "txtHistory")
        Me.txtHistory.Name = "txtHistory"
        '
        'lblHistory
        '
        resources.ApplyResources(Me.lblHistory, "lblHistory")
        Me.lblHistory.Name = "lblHistory"
        '
        'lblDays
        '
        resources.ApplyResources(Me.lblDays, "lblDays")
        Me.lblDays.Name = "lblDays"
        '
        'txtPasswordExpires
        '
        Me.txtPasswordExpires.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.txtPasswordExpires, "txtPasswordExpires")
        Me.txtPasswordExpires.Name = "txtPasswordExpires"
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox18)
        Me.TabPage1.Controls.Add(Me.GroupBox17)
        Me.TabPage1.Controls.Add(Me.GroupBox9)
        Me.TabPage1.Controls.Add(Me.GroupBox10)
        Me.TabPage1.Controls.Add(Me.btnHelpGen)
        Me.TabPage1.Controls.Add(Me.GroupBox14)
        Me.TabPage1.Controls.Add(Me.GroupBox13)
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox11)
        Me.TabPage1.Controls.Add(Me.GroupBox8)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.rbEnableCS2016_No)
        Me.GroupBox18.Controls.Add(Me.rbEnableCS2016_Yes)
        resources.ApplyResources(Me.GroupBox18, "GroupBox18")
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.TabStop = False
        '
        'rbEnableCS2016_No
        '
        resources.ApplyResources(Me.rbEnableCS2016_No, "rbEnableCS2016_No")
        Me.rbEnableCS2016_No.Checked = True
        Me.rbEnableCS2016_No.Name = "rbEnableCS2016_No"
        Me.rbEnableCS2016_No.TabStop = True
        Me.rbEnableCS2016_No.UseVisualStyleBackColor = True
        '
        'rbEnableCS2016_Yes
        '
        resources.ApplyResources(Me.rbEnableCS2016_Yes, "rbEnableCS2016_Yes")
        Me.rbEnableCS2016_Yes.Name = "rbEnableCS2016_Yes"
        Me.rbEnableCS2016_Yes.UseVisualStyleBackColor = True
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.rbUAT)
        Me.GroupBox17.Controls.Add(Me.rbProduction)
        resources.ApplyResources(Me.GroupBox17, "GroupBox17")
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.TabStop = False
        '
        'rbUAT
        '
        resources.ApplyResources(Me.rbUAT, "rbUAT")
        Me.rbUAT.Name = "rbUAT"
        Me.rbUAT.TabStop = True
        Me.rbUAT.UseVisualStyleBackColor = True
        '
        'rbProduction
        '
        resources.ApplyResources(Me.rbProduction, "rbProduction")
        Me.rbProduction.Checked = True
        Me.rbProduction.Name = "rbProduction"
        Me.rbProduction.TabStop = True
        Me.rbProduction.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Label9)
        Me.GroupBox9.Controls.Add(Me.Label8)
        Me.GroupBox9.Controls.Add(Me.txtAutoSaveInterval)
        Me.GroupBox9.Controls.Add(Me.TimeInterval)
        resources.ApplyResources(Me.GroupBox9, "GroupBox9")
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.TabStop = False
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'txtAutoSaveInterval
        '
        Me.txtAutoSaveInterval.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.txtAutoSaveInterval, "txtAutoSaveInterval")
        Me.txtAutoSaveInterval.Name = "txtAutoSaveInterval"
        '
        'TimeInterval
        '
        Me.TimeInterval.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.TimeInterval, "TimeInterval")
        Me.TimeInterval.Maximum = 60
        Me.TimeInterval.Name = "TimeInterval"
        Me.TimeInterval.TickFrequency = 5
        Me.TimeInterval.Value = 5
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Label7)
        Me.GroupBox10.Controls.Add(Me.txtNumOfDays)
        Me.GroupBox10.Controls.Add(Me.Label5)
        Me.GroupBox10.Controls.Add(Me.Label6)
        Me.GroupBox10.Controls.Add(Me.rbApplicationUpdateNo)
        Me.GroupBox10.Controls.Add(Me.rbApplicationUpdateYes)
        resources.ApplyResources(Me.GroupBox10, "GroupBox10")
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.TabStop = False
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'txtNumOfDays
        '
        Me.txtNumOfDays.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtNumOfDays.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.txtNumOfDays, "txtNumOfDays")
        Me.txtNumOfDays.Name = "txtNumOfDays"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'rbApplicationUpdateNo
        '
        resources.ApplyResources(Me.rbApplicationUpdateNo, "rbApplicationUpdateNo")
        Me.rbApplicationUpdateNo.Name = "rbApplicationUpdateNo"
        Me.rbApplicationUpdateNo.TabStop = True
        Me.rbApplicationUpdateNo.UseVisualStyleBackColor = True
        '
        'rbApplicationUpdateYes
        '
        resources.ApplyResources(Me.rbApplicationUpdateYes, "rbApplicationUpdateYes")
        Me.rbApplicationUpdateYes.Name = "rbApplicationUpdateYes"
        Me.rbApplicationUpdateYes.UseVisualStyleBackColor = True
        '
        'btnHelpGen
        '
        resources.ApplyResources(Me.btnHelpGen, "btnHelpGen")
        Me.btnHelpGen.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelpGen.Name = "btnHelpGen"
        Me.btnHelpGen.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.cboExportFormat)
        resources.ApplyResources(Me.GroupBox14, "GroupBox14")
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.TabStop = False
        '
        'cboExportFormat
        '
        Me.cboExportFormat.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cboExportFormat.FormattingEnabled = True
        Me.cboExportFormat.Items.AddRange(New Object() {resources.GetString("cboExportFormat.Items"), resources.GetString("cboExportFormat.Items1"), resources.GetString("cboExportFormat.Items2")})
        resources.ApplyResources(Me.cboExportFormat, "cboExportFormat")
        Me.cboExportFormat.Name = "cboExportFormat"
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.rbCopyDxNo)
        Me.GroupBox13.Controls.Add(Me.rbCopyDxYes)
        resources.ApplyResources(Me.GroupBox13, "GroupBox13")
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.TabStop = False
        '
        'rbCopyDxNo
        '
        resources.ApplyResources(Me.rbCopyDxNo, "rbCopyDxNo")
        Me.rbCopyDxNo.Name = "rbCopyDxNo"
        Me.rbCopyDxNo.TabStop = True
        Me.rbCopyDxNo.UseVisualStyleBackColor = True
        '
        'rbCopyDxYes
        '
        resources.ApplyResources(Me.rbCopyDxYes, "rbCopyDxYes")
        Me.rbCopyDxYes.Name = "rbCopyDxYes"
        Me.rbCopyDxYes.TabStop = True
        Me.rbCopyDxYes.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbDateCompleteNo)
        Me.GroupBox6.Controls.Add(Me.rbDateCompleteYes)
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'rbDateCompleteNo
        '
        resources.ApplyResources(Me.rbDateCompleteNo, "rbDateCompleteNo")
        Me.rbDateCompleteNo.Name = "rbDateCompleteNo"
        Me.rbDateCompleteNo.TabStop = True
        Me.rbDateCompleteNo.UseVisualStyleBackColor = True
        '
        'rbDateCompleteYes
        '
        resources.ApplyResources(Me.rbDateCompleteYes, "rbDateCompleteYes")
        Me.rbDateCompleteYes.Name = "rbDateCompleteYes"
        Me.rbDateCompleteYes.TabStop = True
        Me.rbDateCompleteYes.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbVendorNo)
        Me.GroupBox5.Controls.Add(Me.rbVenderYes)
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'rbVendorNo
        '
        resources.ApplyResources(Me.rbVendorNo, "rbVendorNo")
        Me.rbVendorNo.Name = "rbVendorNo"
        Me.rbVendorNo.TabStop = True
        Me.rbVendorNo.UseVisualStyleBackColor = True
        '
        'rbVenderYes
        '
        resources.ApplyResources(Me.rbVenderYes, "rbVenderYes")
        Me.rbVenderYes.Name = "rbVenderYes"
        Me.rbVenderYes.TabStop = True
        Me.rbVenderYes.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbNoID)
        Me.GroupBox3.Controls.Add(Me.rbYesID)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'rbNoID
        '
        resources.ApplyResources(Me.rbNoID, "rbNoID")
        Me.rbNoID.Name = "rbNoID"
        Me.rbNoID.TabStop = True
        Me.rbNoID.UseVisualStyleBackColor = True
        '
        'rbYesID
        '
        resources.ApplyResources(Me.rbYesID, "rbYesID")
        Me.rbYesID.Name = "rbYesID"
        Me.rbYesID.TabStop = True
        Me.rbYesID.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.rbAgeNo)
        Me.GroupBox11.Controls.Add(Me.rbAgeF5)
        Me.GroupBox11.Controls.Add(Me.rbAgeAuto)
        resources.ApplyResources(Me.GroupBox11, "GroupBox11")
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.TabStop = False
        '
        'rbAgeNo
        '
        resources.ApplyResources(Me.rbAgeNo, "rbAgeNo")
        Me.rbAgeNo.Name = "rbAgeNo"
        Me.rbAgeNo.TabStop = True
        Me.rbAgeNo.UseVisualStyleBackColor = True
        '
        'rbAgeF5
        '
        resources.ApplyResources(Me.rbAgeF5, "rbAgeF5")
        Me.rbAgeF5.Name = "rbAgeF5"
        Me.rbAgeF5.TabStop = True
        Me.rbAgeF5.UseVisualStyleBackColor = True
        '
        'rbAgeAuto
        '
        resources.ApplyResources(Me.rbAgeAuto, "rbAgeAuto")
        Me.rbAgeAuto.Name = "rbAgeAuto"
        Me.rbAgeAuto.TabStop = True
        Me.rbAgeAuto.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.rbExportDisable)
        Me.GroupBox8.Controls.Add(Me.rbExportNo)
        Me.GroupBox8.Controls.Add(Me.rbExportYes)
        resources.ApplyResources(Me.GroupBox8, "GroupBox8")
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.TabStop = False
        '
        'rbExportDisable
        '
        resources.ApplyResources(Me.rbExportDisable, "rbExportDisable")
        Me.rbExportDisable.Name = "rbExportDisable"
        Me.rbExportDisable.TabStop = True
        Me.rbExportDisable.UseVisualStyleBackColor = True
        '
        'rbExportNo
        '
        resources.ApplyResources(Me.rbExportNo, "rbExportNo")
        Me.rbExportNo.Name = "rbExportNo"
        Me.rbExportNo.TabStop = True
        Me.rbExportNo.UseVisualStyleBackColor = True
        '
        'rbExportYes
        '
        resources.ApplyResources(Me.rbExportYes, "rbExportYes")
        Me.rbExportYes.Name = "rbExportYes"
        Me.rbExportYes.TabStop = True
        Me.rbExportYes.UseVisualStyleBackColor = True
        '
        'AppProperties
        '
        Me.AppProperties.Controls.Add(Me.TabPage1)
        Me.AppProperties.Controls.Add(Me.TabPage2)
        Me.AppProperties.Controls.Add(Me.TabPage4)
        Me.AppProperties.Controls.Add(Me.TabPage5)
        Me.AppProperties.Controls.Add(Me.TabPage3)
        Me.AppProperties.Controls.Add(Me.Reports)
        resources.ApplyResources(Me.AppProperties, "AppProperties")
        Me.AppProperties.Name = "AppProperties"
        Me.AppProperties.SelectedIndex = 0
        '
        'ApplicationProperties
        '
        Me.AcceptButton = Me.btnSave
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.AppProperties)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ApplicationProperties"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Reports.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.gbState.ResumeLayout(False)
        Me.gbState.PerformLayout()
        Me.gbReport.ResumeLayout(False)
        Me.gbReport.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.gbAudtDB.ResumeLayout(False)
        Me.gbAudtDB.PerformLayout()
        Me.gbBackUp.ResumeLayout(False)
        Me.gbBackUp.PerformLayout()
        Me.gbDB.ResumeLayout(False)
        Me.gbDB.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.TimeInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.AppProperties.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents Reports As System.Windows.Forms.TabPage
    Friend WithEvents btnHelpRpt As System.Windows.Forms.Button
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents cboDateFormat As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents gbState As System.Windows.Forms.GroupBox
    Friend WithEvents txtReportTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents gbReport As System.Windows.Forms.GroupBox
    Friend WithEvents btnReportPath As System.Windows.Forms.Button
    Friend WithEvents txtReportPath As System.Windows.Forms.TextBox
    Friend WithEvents lblReportFolder As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents btnHelpDB As System.Windows.Forms.Button
    Friend WithEvents gbAudtDB As System.Windows.Forms.GroupBox
    Friend WithEvents btnAuditDB As System.Windows.Forms.Button
    Friend WithEvents txtAuditDB As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gbBackUp As System.Windows.Forms.GroupBox
    Friend WithEvents btnbackup As System.Windows.Forms.Button
    Friend WithEvents txtBackup As System.Windows.Forms.TextBox
    Friend WithEvents lblBackup As System.Windows.Forms.Label
    Friend WithEvents gbDB As System.Windows.Forms.GroupBox
    Friend WithEvents btnDB As System.Windows.Forms.Button
    Friend WithEvents txtDB As System.Windows.Forms.TextBox
    Friend WithEvents lblDB As System.Windows.Forms.Label
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSQLConnection As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents rbSQLServer As System.Windows.Forms.RadioButton
    Friend WithEvents rbAccess As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rbDatabaseFolderNo As System.Windows.Forms.RadioButton
    Friend WithEvents rbDatabaseFolderYes As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents btnHelpPE As System.Windows.Forms.Button
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents txtTest As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtRegularExpression As System.Windows.Forms.TextBox
    Friend WithEvents lblTest As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblReg As System.Windows.Forms.Label
    Friend WithEvents chkDefault As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents btnHelpSQ As System.Windows.Forms.Button
    Friend WithEvents txtChallengeQuestion As System.Windows.Forms.TextBox
    Friend WithEvents lblChallengeQuestion As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lstChallengeQuestions As System.Windows.Forms.ListBox
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents btnHelpSP As System.Windows.Forms.Button
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAnswerQuestions As System.Windows.Forms.TextBox
    Friend WithEvents lblAnswerQuestions As System.Windows.Forms.Label
    Friend WithEvents txtSetupQuestions As System.Windows.Forms.TextBox
    Friend WithEvents lblSetupQuestions As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkStrongPasswords As System.Windows.Forms.CheckBox
    Friend WithEvents txtHistory As System.Windows.Forms.TextBox
    Friend WithEvents lblHistory As System.Windows.Forms.Label
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents txtPasswordExpires As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtNumOfDays As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents rbApplicationUpdateNo As System.Windows.Forms.RadioButton
    Friend WithEvents rbApplicationUpdateYes As System.Windows.Forms.RadioButton
    Friend WithEvents btnHelpGen As System.Windows.Forms.Button
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents cboExportFormat As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents rbCopyDxNo As System.Windows.Forms.RadioButton
    Friend WithEvents rbCopyDxYes As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents rbDateCompleteNo As System.Windows.Forms.RadioButton
    Friend WithEvents rbDateCompleteYes As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rbVendorNo As System.Windows.Forms.RadioButton
    Friend WithEvents rbVenderYes As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbNoID As System.Windows.Forms.RadioButton
    Friend WithEvents rbYesID As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents rbAgeNo As System.Windows.Forms.RadioButton
    Friend WithEvents rbAgeF5 As System.Windows.Forms.RadioButton
    Friend WithEvents rbAgeAuto As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents rbExportDisable As System.Windows.Forms.RadioButton
    Friend WithEvents rbExportNo As System.Windows.Forms.RadioButton
    Friend WithEvents rbExportYes As System.Windows.Forms.RadioButton
    Friend WithEvents AppProperties As System.Windows.Forms.TabControl
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtAutoSaveInterval As System.Windows.Forms.TextBox
    Friend WithEvents TimeInterval As System.Windows.Forms.TrackBar
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents rbUAT As System.Windows.Forms.RadioButton
    Friend WithEvents rbProduction As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents rbEnableCS2016_No As System.Windows.Forms.RadioButton
    Friend WithEvents rbEnableCS2016_Yes As System.Windows.Forms.RadioButton
End Class
