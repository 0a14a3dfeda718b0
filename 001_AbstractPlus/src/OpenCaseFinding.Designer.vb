<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class OpenCaseFinding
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OpenCaseFinding))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle31 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle39 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle40 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle41 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblResultsNew = New System.Windows.Forms.Label()
        Me.grpItem = New System.Windows.Forms.GroupBox()
        Me.txtDOB = New System.Windows.Forms.MaskedTextBox()
        Me.lblDOBexample = New System.Windows.Forms.Label()
        Me.txtAbsIDTo = New System.Windows.Forms.MaskedTextBox()
        Me.txtAbsIDFrom = New System.Windows.Forms.MaskedTextBox()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.lblAbsExample = New System.Windows.Forms.Label()
        Me.lblAbstract = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSSN = New System.Windows.Forms.MaskedTextBox()
        Me.txtRepHosp = New System.Windows.Forms.TextBox()
        Me.txtMedRec = New System.Windows.Forms.TextBox()
        Me.lblRptHospExample = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblDocIDExample = New System.Windows.Forms.Label()
        Me.lblDOB = New System.Windows.Forms.Label()
        Me.lblRptHosp = New System.Windows.Forms.Label()
        Me.lblSSN = New System.Windows.Forms.Label()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.lblNameExample = New System.Windows.Forms.Label()
        Me.lblDocID = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.tabResult = New System.Windows.Forms.TabControl()
        Me.tabExisting = New System.Windows.Forms.TabPage()
        Me.btnHelpML = New System.Windows.Forms.Button()
        Me.lblCaseCompletenessRate = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblResultCount = New System.Windows.Forms.Label()
        Me.lblResults = New System.Windows.Forms.Label()
        Me.tblResults = New System.Windows.Forms.DataGridView()
        Me.fldFound = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.fldName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldSelectCase = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.fldCaseSource = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldAuditComment = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldAbstractID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldSSN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldRace = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldSex = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldDOB = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldPSite = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldPSiteTitle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldLat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldICDO3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldDateDX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldTumor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldRepHosp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldMedRecNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldVitalStat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabNew = New System.Windows.Forms.TabPage()
        Me.btnHelpNL = New System.Windows.Forms.Button()
        Me.tblResultsNew = New System.Windows.Forms.DataGridView()
        Me.fldNameNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldSelectCaseNew = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.fldCaseSourceNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldAuditCommentNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldNotReportable = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.fldReconcileCommentNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldAbstractIDNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldSSNNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldRaceNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldSexNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldDOBNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldPSiteNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldPSiteTitleNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldLatNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldICDO3New = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldDateDxNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldRepHospNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldMedRecNumNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldVitalStatNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblResultNewCount = New System.Windows.Forms.Label()
        Me.btnQuery = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnNewAbs = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.grpItem.SuspendLayout()
        Me.tabResult.SuspendLayout()
        Me.tabExisting.SuspendLayout()
        CType(Me.tblResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabNew.SuspendLayout()
        CType(Me.tblResultsNew, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblResultsNew
        '
        resources.ApplyResources(Me.lblResultsNew, "lblResultsNew")
        Me.lblResultsNew.Name = "lblResultsNew"
        '
        'grpItem
        '
        Me.grpItem.Controls.Add(Me.txtDOB)
        Me.grpItem.Controls.Add(Me.lblDOBexample)
        Me.grpItem.Controls.Add(Me.txtAbsIDTo)
        Me.grpItem.Controls.Add(Me.txtAbsIDFrom)
        Me.grpItem.Controls.Add(Me.lblTo)
        Me.grpItem.Controls.Add(Me.lblAbsExample)
        Me.grpItem.Controls.Add(Me.lblAbstract)
        Me.grpItem.Controls.Add(Me.txtFirstName)
        Me.grpItem.Controls.Add(Me.Label2)
        Me.grpItem.Controls.Add(Me.txtSSN)
        Me.grpItem.Controls.Add(Me.txtRepHosp)
        Me.grpItem.Controls.Add(Me.txtMedRec)
        Me.grpItem.Controls.Add(Me.lblRptHospExample)
        Me.grpItem.Controls.Add(Me.Label1)
        Me.grpItem.Controls.Add(Me.lblDocIDExample)
        Me.grpItem.Controls.Add(Me.lblDOB)
        Me.grpItem.Controls.Add(Me.lblRptHosp)
        Me.grpItem.Controls.Add(Me.lblSSN)
        Me.grpItem.Controls.Add(Me.txtLastName)
        Me.grpItem.Controls.Add(Me.lblNameExample)
        Me.grpItem.Controls.Add(Me.lblDocID)
        Me.grpItem.Controls.Add(Me.lblName)
        resources.ApplyResources(Me.grpItem, "grpItem")
        Me.grpItem.Name = "grpItem"
        Me.grpItem.TabStop = False
        '
        'txtDOB
        '
        Me.txtDOB.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        resources.ApplyResources(Me.txtDOB, "txtDOB")
        Me.txtDOB.Name = "txtDOB"
        Me.txtDOB.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'lblDOBexample
        '
        Me.lblDOBexample.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblDOBexample, "lblDOBexample")
        Me.lblDOBexample.Name = "lblDOBexample"
        '
        'txtAbsIDTo
        '
        resources.ApplyResources(Me.txtAbsIDTo, "txtAbsIDTo")
        Me.txtAbsIDTo.Name = "txtAbsIDTo"
        Me.txtAbsIDTo.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'txtAbsIDFrom
        '
        resources.ApplyResources(Me.txtAbsIDFrom, "txtAbsIDFrom")
        Me.txtAbsIDFrom.Name = "txtAbsIDFrom"
        Me.txtAbsIDFrom.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'lblTo
        '
        resources.ApplyResources(Me.lblTo, "lblTo")
        Me.lblTo.Name = "lblTo"
        '
        'lblAbsExample
        '
        Me.lblAbsExample.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblAbsExample, "lblAbsExample")
        Me.lblAbsExample.Name = "lblAbsExample"
        '
        'lblAbstract
        '
        resources.ApplyResources(Me.lblAbstract, "lblAbstract")
        Me.lblAbstract.Name = "lblAbstract"
        '
        'txtFirstName
        '
        Me.txtFirstName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        resources.ApplyResources(Me.txtFirstName, "txtFirstName")
        Me.txtFirstName.Name = "txtFirstName"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtSSN
        '
        resources.ApplyResources(Me.txtSSN, "txtSSN")
        Me.txtSSN.Name = "txtSSN"
        Me.txtSSN.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'txtRepHosp
        '
        resources.ApplyResources(Me.txtRepHosp, "txtRepHosp")
        Me.txtRepHosp.Name = "txtRepHosp"
        '
        'txtMedRec
        '
        resources.ApplyResources(Me.txtMedRec, "txtMedRec")
        Me.txtMedRec.Name = "txtMedRec"
        '
        'lblRptHospExample
        '
        Me.lblRptHospExample.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblRptHospExample, "lblRptHospExample")
        Me.lblRptHospExample.Name = "lblRptHospExample"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lblDocIDExample
        '
        Me.lblDocIDExample.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblDocIDExample, "lblDocIDExample")
        Me.lblDocIDExample.Name = "lblDocIDExample"
        '
        'lblDOB
        '
        resources.ApplyResources(Me.lblDOB, "lblDOB")
        Me.lblDOB.Name = "lblDOB"
        '
        'lblRptHosp
        '
        resources.ApplyResources(Me.lblRptHosp, "lblRptHosp")
        Me.lblRptHosp.Name = "lblRptHosp"
        '
        'lblSSN
        '
        resources.ApplyResources(Me.lblSSN, "lblSSN")
        Me.lblSSN.Name = "lblSSN"
        '
        'txtLastName
        '
        Me.txtLastName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        resources.ApplyResources(Me.txtLastName, "txtLastName")
        Me.txtLastName.Name = "txtLastName"
        '
        'lblNameExample
        '
        Me.lblNameExample.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblNameExample, "lblNameExample")
        Me.lblNameExample.Name = "lblNameExample"
        '
        'lblDocID
        '
        resources.ApplyResources(Me.lblDocID, "lblDocID")
        Me.lblDocID.Name = "lblDocID"
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'tabResult
        '
        resources.ApplyResources(Me.tabResult, "tabResult")
        Me.tabResult.Controls.Add(Me.tabExisting)
        Me.tabResult.Controls.Add(Me.tabNew)
        Me.tabResult.Multiline = True
        Me.tabResult.Name = "tabResult"
        Me.tabResult.SelectedIndex = 0
        '
        'tabExisting
        '
        Me.tabExisting.Controls.Add(Me.btnHelpML)
        Me.tabExisting.Controls.Add(Me.lblCaseCompletenessRate)
        Me.tabExisting.Controls.Add(Me.Label3)
        Me.tabExisting.Controls.Add(Me.lblResultCount)
        Me.tabExisting.Controls.Add(Me.lblResults)
        Me.tabExisting.Controls.Add(Me.tblResults)
        resources.ApplyResources(Me.tabExisting, "tabExisting")
        Me.tabExisting.Name = "tabExisting"
        Me.tabExisting.UseVisualStyleBackColor = True
        '
        'btnHelpML
        '
        Me.btnHelpML.BackgroundImage = My.Resources.Resources.Help32x32
        resources.ApplyResources(Me.btnHelpML, "btnHelpML")
        Me.btnHelpML.Name = "btnHelpML"
        Me.btnHelpML.UseVisualStyleBackColor = True
        '
        'lblCaseCompletenessRate
        '
        Me.lblCaseCompletenessRate.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lblCaseCompletenessRate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblCaseCompletenessRate, "lblCaseCompletenessRate")
        Me.lblCaseCompletenessRate.Name = "lblCaseCompletenessRate"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'lblResultCount
        '
        Me.lblResultCount.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lblResultCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblResultCount, "lblResultCount")
        Me.lblResultCount.Name = "lblResultCount"
        '
        'lblResults
        '
        resources.ApplyResources(Me.lblResults, "lblResults")
        Me.lblResults.Name = "lblResults"
        '
        'tblResults
        '
        Me.tblResults.AllowUserToAddRows = False
        Me.tblResults.AllowUserToDeleteRows = False
        Me.tblResults.AllowUserToOrderColumns = True
        Me.tblResults.AllowUserToResizeColumns = False
        Me.tblResults.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.NullValue = Nothing
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.tblResults.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.tblResults, "tblResults")
        Me.tblResults.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.tblResults.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.tblResults.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tblResults.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.NullValue = Nothing
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblResults.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.tblResults.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.fldFound, Me.fldName, Me.fldSelectCase, Me.fldCaseSource, Me.fldAuditComment, Me.fldAbstractID, Me.fldSSN, Me.fldRace, Me.fldSex, Me.fldDOB, Me.fldPSite, Me.fldPSiteTitle, Me.fldLat, Me.fldICDO3, Me.fldDateDX, Me.fldTumor, Me.fldRepHosp, Me.fldMedRecNum, Me.fldVitalStat})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblResults.DefaultCellStyle = DataGridViewCellStyle3
        Me.tblResults.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.tblResults.MultiSelect = False
        Me.tblResults.Name = "tblResults"
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblResults.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.tblResults.RowHeadersVisible = False
        Me.tblResults.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblResults.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'fldFound
        '
        Me.fldFound.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.fldFound.DataPropertyName = "CaseFound"
        Me.fldFound.FalseValue = "0"
        Me.fldFound.Frozen = True
        resources.ApplyResources(Me.fldFound, "fldFound")
        Me.fldFound.Name = "fldFound"
        Me.fldFound.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldFound.TrueValue = "1"
        '
        'fldName
        '
        Me.fldName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.fldName.DataPropertyName = "NameX"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldName.DefaultCellStyle = DataGridViewCellStyle5
        Me.fldName.Frozen = True
        resources.ApplyResources(Me.fldName, "fldName")
        Me.fldName.Name = "fldName"
        Me.fldName.ReadOnly = True
        '
        'fldSelectCase
        '
        Me.fldSelectCase.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.fldSelectCase.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.fldSelectCase, "fldSelectCase")
        Me.fldSelectCase.Name = "fldSelectCase"
        Me.fldSelectCase.Text = "Select "
        Me.fldSelectCase.UseColumnTextForButtonValue = True
        '
        'fldCaseSource
        '
        Me.fldCaseSource.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldCaseSource.DataPropertyName = "CaseSource"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldCaseSource.DefaultCellStyle = DataGridViewCellStyle6
        resources.ApplyResources(Me.fldCaseSource, "fldCaseSource")
        Me.fldCaseSource.Name = "fldCaseSource"
        Me.fldCaseSource.ReadOnly = True
        Me.fldCaseSource.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldCaseSource.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'fldAuditComment
        '
        Me.fldAuditComment.DataPropertyName = "AuditorComment"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldAuditComment.DefaultCellStyle = DataGridViewCellStyle7
        resources.ApplyResources(Me.fldAuditComment, "fldAuditComment")
        Me.fldAuditComment.MaxInputLength = 255
        Me.fldAuditComment.Name = "fldAuditComment"
        '
        'fldAbstractID
        '
        Me.fldAbstractID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
        Me.fldAbstractID.DataPropertyName = "AbsRefID"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldAbstractID.DefaultCellStyle = DataGridViewCellStyle8
        resources.ApplyResources(Me.fldAbstractID, "fldAbstractID")
        Me.fldAbstractID.Name = "fldAbstractID"
        Me.fldAbstractID.ReadOnly = True
        '
        'fldSSN
        '
        Me.fldSSN.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.fldSSN.DataPropertyName = "SocSec"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldSSN.DefaultCellStyle = DataGridViewCellStyle9
        resources.ApplyResources(Me.fldSSN, "fldSSN")
        Me.fldSSN.Name = "fldSSN"
        Me.fldSSN.ReadOnly = True
        '
        'fldRace
        '
        Me.fldRace.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldRace.DataPropertyName = "Race1"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldRace.DefaultCellStyle = DataGridViewCellStyle10
        resources.ApplyResources(Me.fldRace, "fldRace")
        Me.fldRace.Name = "fldRace"
        Me.fldRace.ReadOnly = True
        Me.fldRace.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'fldSex
        '
        Me.fldSex.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldSex.DataPropertyName = "Sex"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldSex.DefaultCellStyle = DataGridViewCellStyle11
        resources.ApplyResources(Me.fldSex, "fldSex")
        Me.fldSex.Name = "fldSex"
        Me.fldSex.ReadOnly = True
        Me.fldSex.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'fldDOB
        '
        Me.fldDOB.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldDOB.DataPropertyName = "BirthDate"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle12.NullValue = Nothing
        Me.fldDOB.DefaultCellStyle = DataGridViewCellStyle12
        resources.ApplyResources(Me.fldDOB, "fldDOB")
        Me.fldDOB.Name = "fldDOB"
        Me.fldDOB.ReadOnly = True
        '
        'fldPSite
        '
        Me.fldPSite.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldPSite.DataPropertyName = "PSite"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldPSite.DefaultCellStyle = DataGridViewCellStyle13
        resources.ApplyResources(Me.fldPSite, "fldPSite")
        Me.fldPSite.Name = "fldPSite"
        Me.fldPSite.ReadOnly = True
        Me.fldPSite.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'fldPSiteTitle
        '
        Me.fldPSiteTitle.DataPropertyName = "TxPSite"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldPSiteTitle.DefaultCellStyle = DataGridViewCellStyle14
        resources.ApplyResources(Me.fldPSiteTitle, "fldPSiteTitle")
        Me.fldPSiteTitle.Name = "fldPSiteTitle"
        Me.fldPSiteTitle.ReadOnly = True
        '
        'fldLat
        '
        Me.fldLat.DataPropertyName = "Lateral"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldLat.DefaultCellStyle = DataGridViewCellStyle15
        resources.ApplyResources(Me.fldLat, "fldLat")
        Me.fldLat.Name = "fldLat"
        Me.fldLat.ReadOnly = True
        '
        'fldICDO3
        '
        Me.fldICDO3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldICDO3.DataPropertyName = "HistTypeICDO3"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldICDO3.DefaultCellStyle = DataGridViewCellStyle16
        resources.ApplyResources(Me.fldICDO3, "fldICDO3")
        Me.fldICDO3.Name = "fldICDO3"
        Me.fldICDO3.ReadOnly = True
        '
        'fldDateDX
        '
        Me.fldDateDX.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldDateDX.DataPropertyName = "DxDate"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldDateDX.DefaultCellStyle = DataGridViewCellStyle17
        resources.ApplyResources(Me.fldDateDX, "fldDateDX")
        Me.fldDateDX.Name = "fldDateDX"
        Me.fldDateDX.ReadOnly = True
        '
        'fldTumor
        '
        Me.fldTumor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldTumor.DataPropertyName = "SeqNumHosp"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldTumor.DefaultCellStyle = DataGridViewCellStyle18
        resources.ApplyResources(Me.fldTumor, "fldTumor")
        Me.fldTumor.Name = "fldTumor"
        Me.fldTumor.ReadOnly = True
        '
        'fldRepHosp
        '
        Me.fldRepHosp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldRepHosp.DataPropertyName = "RepHosp"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle19.NullValue = Nothing
        Me.fldRepHosp.DefaultCellStyle = DataGridViewCellStyle19
        resources.ApplyResources(Me.fldRepHosp, "fldRepHosp")
        Me.fldRepHosp.Name = "fldRepHosp"
        Me.fldRepHosp.ReadOnly = True
        '
        'fldMedRecNum
        '
        Me.fldMedRecNum.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldMedRecNum.DataPropertyName = "MedRecNum"
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle20.NullValue = Nothing
        Me.fldMedRecNum.DefaultCellStyle = DataGridViewCellStyle20
        resources.ApplyResources(Me.fldMedRecNum, "fldMedRecNum")
        Me.fldMedRecNum.Name = "fldMedRecNum"
        Me.fldMedRecNum.ReadOnly = True
        '
        'fldVitalStat
        '
        Me.fldVitalStat.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldVitalStat.DataPropertyName = "VitalStatus"
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldVitalStat.DefaultCellStyle = DataGridViewCellStyle21
        resources.ApplyResources(Me.fldVitalStat, "fldVitalStat")
        Me.fldVitalStat.Name = "fldVitalStat"
        Me.fldVitalStat.ReadOnly = True
        Me.fldVitalStat.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'tabNew
        '
        Me.tabNew.Controls.Add(Me.btnHelpNL)
        Me.tabNew.Controls.Add(Me.tblResultsNew)
        Me.tabNew.Controls.Add(Me.lblResultNewCount)
        Me.tabNew.Controls.Add(Me.lblResultsNew)
        resources.ApplyResources(Me.tabNew, "tabNew")
        Me.tabNew.Name = "tabNew"
        Me.tabNew.UseVisualStyleBackColor = True
        '
        'btnHelpNL
        '
        Me.btnHelpNL.BackgroundImage = My.Resources.Resources.Help32x32
        resources.ApplyResources(Me.btnHelpNL, "btnHelpNL")
        Me.btnHelpNL.Name = "btnHelpNL"
        Me.btnHelpNL.UseVisualStyleBackColor = True
        '
        'tblResultsNew
        '
        Me.tblResultsNew.AllowUserToAddRows = False
        Me.tblResultsNew.AllowUserToDeleteRows = False
        Me.tblResultsNew.AllowUserToOrderColumns = True
        Me.tblResultsNew.AllowUserToResizeColumns = False
        Me.tblResultsNew.AllowUserToResizeRows = False
        DataGridViewCellStyle22.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle22.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle22.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle22.NullValue = Nothing
        DataGridViewCellStyle22.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle22.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.tblResultsNew.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle22
        resources.ApplyResources(Me.tblResultsNew, "tblResultsNew")
        Me.tblResultsNew.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.tblResultsNew.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.tblResultsNew.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tblResultsNew.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle23.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle23.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle23.NullValue = Nothing
        DataGridViewCellStyle23.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle23.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle23.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblResultsNew.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle23
        Me.tblResultsNew.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tblResultsNew.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.fldNameNew, Me.fldSelectCaseNew, Me.fldCaseSourceNew, Me.fldAuditCommentNew, Me.fldNotReportable, Me.fldReconcileCommentNew, Me.fldAbstractIDNew, Me.fldSSNNew, Me.fldRaceNew, Me.fldSexNew, Me.fldDOBNew, Me.fldPSiteNew, Me.fldPSiteTitleNew, Me.fldLatNew, Me.fldICDO3New, Me.fldDateDxNew, Me.fldRepHospNew, Me.fldMedRecNumNew, Me.fldVitalStatNew})
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle24.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle24.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle24.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle24.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle24.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblResultsNew.DefaultCellStyle = DataGridViewCellStyle24
        Me.tblResultsNew.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.tblResultsNew.MultiSelect = False
        Me.tblResultsNew.Name = "tblResultsNew"
        DataGridViewCellStyle25.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle25.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle25.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle25.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle25.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblResultsNew.RowHeadersDefaultCellStyle = DataGridViewCellStyle25
        Me.tblResultsNew.RowHeadersVisible = False
        Me.tblResultsNew.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.tblResultsNew.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblResultsNew.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'fldNameNew
        '
        Me.fldNameNew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.fldNameNew.DataPropertyName = "NameX"
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle26.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldNameNew.DefaultCellStyle = DataGridViewCellStyle26
        Me.fldNameNew.Frozen = True
        resources.ApplyResources(Me.fldNameNew, "fldNameNew")
        Me.fldNameNew.Name = "fldNameNew"
        Me.fldNameNew.ReadOnly = True
        '
        'fldSelectCaseNew
        '
        Me.fldSelectCaseNew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.fldSelectCaseNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.fldSelectCaseNew, "fldSelectCaseNew")
        Me.fldSelectCaseNew.Name = "fldSelectCaseNew"
        Me.fldSelectCaseNew.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldSelectCaseNew.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.fldSelectCaseNew.Text = "Select "
        Me.fldSelectCaseNew.UseColumnTextForButtonValue = True
        '
        'fldCaseSourceNew
        '
        Me.fldCaseSourceNew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.fldCaseSourceNew.DataPropertyName = "CaseSource"
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldCaseSourceNew.DefaultCellStyle = DataGridViewCellStyle27
        resources.ApplyResources(Me.fldCaseSourceNew, "fldCaseSourceNew")
        Me.fldCaseSourceNew.Name = "fldCaseSourceNew"
        Me.fldCaseSourceNew.ReadOnly = True
        Me.fldCaseSourceNew.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldCaseSourceNew.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'fldAuditCommentNew
        '
        Me.fldAuditCommentNew.DataPropertyName = "AuditorComment"
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle28.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldAuditCommentNew.DefaultCellStyle = DataGridViewCellStyle28
        resources.ApplyResources(Me.fldAuditCommentNew, "fldAuditCommentNew")
        Me.fldAuditCommentNew.MaxInputLength = 255
        Me.fldAuditCommentNew.Name = "fldAuditCommentNew"
        '
        'fldNotReportable
        '
        Me.fldNotReportable.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.fldNotReportable.DataPropertyName = "CountAsNotReported"
        Me.fldNotReportable.FalseValue = "0"
        resources.ApplyResources(Me.fldNotReportable, "fldNotReportable")
        Me.fldNotReportable.Name = "fldNotReportable"
        Me.fldNotReportable.TrueValue = "1"
        '
        'fldReconcileCommentNew
        '
        Me.fldReconcileCommentNew.DataPropertyName = "ReconcileComment"
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle29.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldReconcileCommentNew.DefaultCellStyle = DataGridViewCellStyle29
        resources.ApplyResources(Me.fldReconcileCommentNew, "fldReconcileCommentNew")
        Me.fldReconcileCommentNew.MaxInputLength = 255
        Me.fldReconcileCommentNew.Name = "fldReconcileCommentNew"
        '
        'fldAbstractIDNew
        '
        Me.fldAbstractIDNew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
        Me.fldAbstractIDNew.DataPropertyName = "AbsRefID"
        DataGridViewCellStyle30.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldAbstractIDNew.DefaultCellStyle = DataGridViewCellStyle30
        resources.ApplyResources(Me.fldAbstractIDNew, "fldAbstractIDNew")
        Me.fldAbstractIDNew.Name = "fldAbstractIDNew"
        Me.fldAbstractIDNew.ReadOnly = True
        '
        'fldSSNNew
        '
        Me.fldSSNNew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldSSNNew.DataPropertyName = "SocSec"
        DataGridViewCellStyle31.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldSSNNew.DefaultCellStyle = DataGridViewCellStyle31
        resources.ApplyResources(Me.fldSSNNew, "fldSSNNew")
        Me.fldSSNNew.Name = "fldSSNNew"
        Me.fldSSNNew.ReadOnly = True
        '
        'fldRaceNew
        '
        Me.fldRaceNew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldRaceNew.DataPropertyName = "Race1"
        DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldRaceNew.DefaultCellStyle = DataGridViewCellStyle32
        resources.ApplyResources(Me.fldRaceNew, "fldRaceNew")
        Me.fldRaceNew.Name = "fldRaceNew"
        Me.fldRaceNew.ReadOnly = True
        Me.fldRaceNew.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'fldSexNew
        '
        Me.fldSexNew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldSexNew.DataPropertyName = "Sex"
        DataGridViewCellStyle33.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle33.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldSexNew.DefaultCellStyle = DataGridViewCellStyle33
        resources.ApplyResources(Me.fldSexNew, "fldSexNew")
        Me.fldSexNew.Name = "fldSexNew"
        Me.fldSexNew.ReadOnly = True
        Me.fldSexNew.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'fldDOBNew
        '
        Me.fldDOBNew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldDOBNew.DataPropertyName = "BirthDate"
        DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle34.NullValue = Nothing
        Me.fldDOBNew.DefaultCellStyle = DataGridViewCellStyle34
        resources.ApplyResources(Me.fldDOBNew, "fldDOBNew")
        Me.fldDOBNew.Name = "fldDOBNew"
        Me.fldDOBNew.ReadOnly = True
        '
        'fldPSiteNew
        '
        Me.fldPSiteNew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldPSiteNew.DataPropertyName = "PSite"
        DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldPSiteNew.DefaultCellStyle = DataGridViewCellStyle35
        resources.ApplyResources(Me.fldPSiteNew, "fldPSiteNew")
        Me.fldPSiteNew.Name = "fldPSiteNew"
        Me.fldPSiteNew.ReadOnly = True
        '
        'fldPSiteTitleNew
        '
        Me.fldPSiteTitleNew.DataPropertyName = "TxPSite"
        DataGridViewCellStyle36.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle36.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldPSiteTitleNew.DefaultCellStyle = DataGridViewCellStyle36
        resources.ApplyResources(Me.fldPSiteTitleNew, "fldPSiteTitleNew")
        Me.fldPSiteTitleNew.Name = "fldPSiteTitleNew"
        Me.fldPSiteTitleNew.ReadOnly = True
        '
        'fldLatNew
        '
        Me.fldLatNew.DataPropertyName = "Lateral"
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle37.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldLatNew.DefaultCellStyle = DataGridViewCellStyle37
        resources.ApplyResources(Me.fldLatNew, "fldLatNew")
        Me.fldLatNew.Name = "fldLatNew"
        Me.fldLatNew.ReadOnly = True
        '
        'fldICDO3New
        '
        Me.fldICDO3New.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldICDO3New.DataPropertyName = "HistTypeICDO3"
        DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldICDO3New.DefaultCellStyle = DataGridViewCellStyle38
        resources.ApplyResources(Me.fldICDO3New, "fldICDO3New")
        Me.fldICDO3New.Name = "fldICDO3New"
        Me.fldICDO3New.ReadOnly = True
        '
        'fldDateDxNew
        '
        Me.fldDateDxNew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldDateDxNew.DataPropertyName = "DxDate"
        DataGridViewCellStyle39.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldDateDxNew.DefaultCellStyle = DataGridViewCellStyle39
        resources.ApplyResources(Me.fldDateDxNew, "fldDateDxNew")
        Me.fldDateDxNew.Name = "fldDateDxNew"
        Me.fldDateDxNew.ReadOnly = True
        '
        'fldRepHospNew
        '
        Me.fldRepHospNew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldRepHospNew.DataPropertyName = "RepHosp"
        DataGridViewCellStyle40.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle40.NullValue = Nothing
        Me.fldRepHospNew.DefaultCellStyle = DataGridViewCellStyle40
        resources.ApplyResources(Me.fldRepHospNew, "fldRepHospNew")
        Me.fldRepHospNew.Name = "fldRepHospNew"
        Me.fldRepHospNew.ReadOnly = True
        '
        'fldMedRecNumNew
        '
        Me.fldMedRecNumNew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldMedRecNumNew.DataPropertyName = "MedRecNum"
        DataGridViewCellStyle41.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle41.NullValue = Nothing
        Me.fldMedRecNumNew.DefaultCellStyle = DataGridViewCellStyle41
        resources.ApplyResources(Me.fldMedRecNumNew, "fldMedRecNumNew")
        Me.fldMedRecNumNew.Name = "fldMedRecNumNew"
        Me.fldMedRecNumNew.ReadOnly = True
        '
        'fldVitalStatNew
        '
        Me.fldVitalStatNew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldVitalStatNew.DataPropertyName = "VitalStatus"
        DataGridViewCellStyle42.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle42.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldVitalStatNew.DefaultCellStyle = DataGridViewCellStyle42
        resources.ApplyResources(Me.fldVitalStatNew, "fldVitalStatNew")
        Me.fldVitalStatNew.Name = "fldVitalStatNew"
        Me.fldVitalStatNew.ReadOnly = True
        Me.fldVitalStatNew.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'lblResultNewCount
        '
        Me.lblResultNewCount.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lblResultNewCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblResultNewCount, "lblResultNewCount")
        Me.lblResultNewCount.Name = "lblResultNewCount"
        '
        'btnQuery
        '
        resources.ApplyResources(Me.btnQuery, "btnQuery")
        Me.btnQuery.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = My.Resources.Resources.door
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        resources.ApplyResources(Me.btnEdit, "btnEdit")
        Me.btnEdit.Image = My.Resources.Resources.accept
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnNewAbs
        '
        resources.ApplyResources(Me.btnNewAbs, "btnNewAbs")
        Me.btnNewAbs.Name = "btnNewAbs"
        Me.btnNewAbs.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 10
        Me.ToolTip1.AutoPopDelay = 100
        Me.ToolTip1.InitialDelay = 1
        Me.ToolTip1.ReshowDelay = 0
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Enter Date of Birth"
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'OpenCaseFinding
        '
        Me.AcceptButton = Me.btnQuery
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.tabResult)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.grpItem)
        Me.Controls.Add(Me.btnNewAbs)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnQuery)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MinimizeBox = False
        Me.Name = "OpenCaseFinding"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.grpItem.ResumeLayout(False)
        Me.grpItem.PerformLayout()
        Me.tabResult.ResumeLayout(False)
        Me.tabExisting.ResumeLayout(False)
        CType(Me.tblResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabNew.ResumeLayout(False)
        CType(Me.tblResultsNew, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnNewAbs As System.Windows.Forms.Button
    Friend WithEvents lblResultsNew As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Friend WithEvents grpItem As System.Windows.Forms.GroupBox
    Friend WithEvents lblDOB As System.Windows.Forms.Label
    Friend WithEvents lblRptHosp As System.Windows.Forms.Label
    Friend WithEvents lblSSN As System.Windows.Forms.Label
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents lblNameExample As System.Windows.Forms.Label
    Friend WithEvents lblDocID As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtRepHosp As System.Windows.Forms.TextBox
    Friend WithEvents txtMedRec As System.Windows.Forms.TextBox
    Friend WithEvents lblRptHospExample As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblDocIDExample As System.Windows.Forms.Label
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents tabResult As System.Windows.Forms.TabControl
    Friend WithEvents tabExisting As System.Windows.Forms.TabPage
    Friend WithEvents tblResults As System.Windows.Forms.DataGridView
    Friend WithEvents tabNew As System.Windows.Forms.TabPage
    Friend WithEvents lblResultNewCount As System.Windows.Forms.Label
    Friend WithEvents lblResultCount As System.Windows.Forms.Label
    Friend WithEvents lblResults As System.Windows.Forms.Label
    Friend WithEvents tblResultsNew As System.Windows.Forms.DataGridView
    Friend WithEvents lblCaseCompletenessRate As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSSN As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtAbsIDTo As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtAbsIDFrom As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblAbsExample As System.Windows.Forms.Label
    Friend WithEvents lblAbstract As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtDOB As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lblDOBexample As System.Windows.Forms.Label
    Friend WithEvents fldNameNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldSelectCaseNew As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents fldCaseSourceNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldAuditCommentNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldNotReportable As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents fldReconcileCommentNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldAbstractIDNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldSSNNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldRaceNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldSexNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldDOBNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldPSiteNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldPSiteTitleNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldLatNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldICDO3New As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldDateDxNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldRepHospNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldMedRecNumNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldVitalStatNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldFound As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents fldName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldSelectCase As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents fldCaseSource As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldAuditComment As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldAbstractID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldSSN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldRace As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldSex As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldDOB As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldPSite As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldPSiteTitle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldLat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldICDO3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldDateDX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldTumor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldRepHosp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldMedRecNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldVitalStat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnHelpML As System.Windows.Forms.Button
    Friend WithEvents btnHelpNL As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
End Class
