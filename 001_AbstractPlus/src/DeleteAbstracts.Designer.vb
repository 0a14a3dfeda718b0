<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeleteAbstracts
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DeleteAbstracts))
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
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblResultCount = New System.Windows.Forms.Label()
        Me.lblResults = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.grpItem = New System.Windows.Forms.GroupBox()
        Me.txtDateOffLoaded = New System.Windows.Forms.MaskedTextBox()
        Me.lblDOBexample = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.lblNameExample = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtAbsIDTo = New System.Windows.Forms.MaskedTextBox()
        Me.txtAbsIDFrom = New System.Windows.Forms.MaskedTextBox()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.lblAbsExample = New System.Windows.Forms.Label()
        Me.lblAbstract = New System.Windows.Forms.Label()
        Me.txtRepHosp = New System.Windows.Forms.TextBox()
        Me.lblRptHospExample = New System.Windows.Forms.Label()
        Me.txtAbstractor = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rbIncomplete = New System.Windows.Forms.RadioButton()
        Me.grpQery = New System.Windows.Forms.GroupBox()
        Me.rbComplete = New System.Windows.Forms.RadioButton()
        Me.rbAll = New System.Windows.Forms.RadioButton()
        Me.tblResults = New System.Windows.Forms.DataGridView()
        Me.fldDelete = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.fldName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldAbstractID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldDOB = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldSSN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldSex = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldAccHosp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldSeqHosp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldDate1Contact = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldDateDX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldPSite = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldRepHosp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldLateral = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldICDO3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldMedRecNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldDatelast = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldVitalStat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldDateOffLoaded = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnQuery = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.chkSelectDeselect = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.grpItem.SuspendLayout()
        Me.grpQery.SuspendLayout()
        CType(Me.tblResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'lblResultCount
        '
        resources.ApplyResources(Me.lblResultCount, "lblResultCount")
        Me.lblResultCount.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lblResultCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblResultCount.Name = "lblResultCount"
        '
        'lblResults
        '
        resources.ApplyResources(Me.lblResults, "lblResults")
        Me.lblResults.Name = "lblResults"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'grpItem
        '
        Me.grpItem.Controls.Add(Me.txtDateOffLoaded)
        Me.grpItem.Controls.Add(Me.lblDOBexample)
        Me.grpItem.Controls.Add(Me.txtFirstName)
        Me.grpItem.Controls.Add(Me.Label3)
        Me.grpItem.Controls.Add(Me.txtLastName)
        Me.grpItem.Controls.Add(Me.lblNameExample)
        Me.grpItem.Controls.Add(Me.lblName)
        Me.grpItem.Controls.Add(Me.txtAbsIDTo)
        Me.grpItem.Controls.Add(Me.txtAbsIDFrom)
        Me.grpItem.Controls.Add(Me.lblTo)
        Me.grpItem.Controls.Add(Me.lblAbsExample)
        Me.grpItem.Controls.Add(Me.lblAbstract)
        Me.grpItem.Controls.Add(Me.txtRepHosp)
        Me.grpItem.Controls.Add(Me.lblRptHospExample)
        Me.grpItem.Controls.Add(Me.Label6)
        Me.grpItem.Controls.Add(Me.Label4)
        Me.grpItem.Controls.Add(Me.txtAbstractor)
        Me.grpItem.Controls.Add(Me.Label1)
        Me.grpItem.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.grpItem, "grpItem")
        Me.grpItem.Name = "grpItem"
        Me.grpItem.TabStop = False
        '
        'txtDateOffLoaded
        '
        Me.txtDateOffLoaded.CutCopyMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        resources.ApplyResources(Me.txtDateOffLoaded, "txtDateOffLoaded")
        Me.txtDateOffLoaded.Name = "txtDateOffLoaded"
        Me.txtDateOffLoaded.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'lblDOBexample
        '
        Me.lblDOBexample.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblDOBexample, "lblDOBexample")
        Me.lblDOBexample.Name = "lblDOBexample"
        '
        'txtFirstName
        '
        Me.txtFirstName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        resources.ApplyResources(Me.txtFirstName, "txtFirstName")
        Me.txtFirstName.Name = "txtFirstName"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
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
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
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
        'txtRepHosp
        '
        resources.ApplyResources(Me.txtRepHosp, "txtRepHosp")
        Me.txtRepHosp.Name = "txtRepHosp"
        '
        'lblRptHospExample
        '
        Me.lblRptHospExample.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblRptHospExample, "lblRptHospExample")
        Me.lblRptHospExample.Name = "lblRptHospExample"
        '
        'txtAbstractor
        '
        Me.txtAbstractor.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        resources.ApplyResources(Me.txtAbstractor, "txtAbstractor")
        Me.txtAbstractor.Name = "txtAbstractor"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'rbIncomplete
        '
        resources.ApplyResources(Me.rbIncomplete, "rbIncomplete")
        Me.rbIncomplete.Name = "rbIncomplete"
        Me.rbIncomplete.UseVisualStyleBackColor = True
        '
        'grpQery
        '
        Me.grpQery.Controls.Add(Me.rbIncomplete)
        Me.grpQery.Controls.Add(Me.rbComplete)
        Me.grpQery.Controls.Add(Me.rbAll)
        resources.ApplyResources(Me.grpQery, "grpQery")
        Me.grpQery.Name = "grpQery"
        Me.grpQery.TabStop = False
        '
        'rbComplete
        '
        resources.ApplyResources(Me.rbComplete, "rbComplete")
        Me.rbComplete.Name = "rbComplete"
        Me.rbComplete.UseVisualStyleBackColor = True
        '
        'rbAll
        '
        resources.ApplyResources(Me.rbAll, "rbAll")
        Me.rbAll.Checked = True
        Me.rbAll.Name = "rbAll"
        Me.rbAll.TabStop = True
        Me.rbAll.UseVisualStyleBackColor = True
        '
        'tblResults
        '
        Me.tblResults.AllowUserToAddRows = False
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
        Me.tblResults.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.tblResults.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.NullValue = Nothing
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblResults.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.tblResults.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.fldDelete, Me.fldName, Me.fldAbstractID, Me.fldDOB, Me.fldSSN, Me.fldSex, Me.fldAccHosp, Me.fldSeqHosp, Me.fldDate1Contact, Me.fldDateDX, Me.fldPSite, Me.fldRepHosp, Me.fldLateral, Me.fldICDO3, Me.fldMedRecNum, Me.fldDatelast, Me.fldVitalStat, Me.fldDateOffLoaded})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblResults.DefaultCellStyle = DataGridViewCellStyle3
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
        'fldDelete
        '
        Me.fldDelete.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.fldDelete.DataPropertyName = "DeleteRec"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.NullValue = "False"
        Me.fldDelete.DefaultCellStyle = DataGridViewCellStyle5
        Me.fldDelete.FalseValue = "0"
        Me.fldDelete.Frozen = True
        resources.ApplyResources(Me.fldDelete, "fldDelete")
        Me.fldDelete.Name = "fldDelete"
        Me.fldDelete.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.fldDelete.TrueValue = "1"
        '
        'fldName
        '
        Me.fldName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.fldName.DataPropertyName = "NameX"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.fldName.DefaultCellStyle = DataGridViewCellStyle6
        Me.fldName.Frozen = True
        resources.ApplyResources(Me.fldName, "fldName")
        Me.fldName.Name = "fldName"
        Me.fldName.ReadOnly = True
        '
        'fldAbstractID
        '
        Me.fldAbstractID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.fldAbstractID.DataPropertyName = "AbsRefID"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldAbstractID.DefaultCellStyle = DataGridViewCellStyle7
        Me.fldAbstractID.Frozen = True
        resources.ApplyResources(Me.fldAbstractID, "fldAbstractID")
        Me.fldAbstractID.Name = "fldAbstractID"
        Me.fldAbstractID.ReadOnly = True
        '
        'fldDOB
        '
        Me.fldDOB.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldDOB.DataPropertyName = "BirthDate"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldDOB.DefaultCellStyle = DataGridViewCellStyle8
        resources.ApplyResources(Me.fldDOB, "fldDOB")
        Me.fldDOB.Name = "fldDOB"
        Me.fldDOB.ReadOnly = True
        '
        'fldSSN
        '
        Me.fldSSN.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldSSN.DataPropertyName = "SocSec"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldSSN.DefaultCellStyle = DataGridViewCellStyle9
        resources.ApplyResources(Me.fldSSN, "fldSSN")
        Me.fldSSN.Name = "fldSSN"
        Me.fldSSN.ReadOnly = True
        '
        'fldSex
        '
        Me.fldSex.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldSex.DataPropertyName = "Sex"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldSex.DefaultCellStyle = DataGridViewCellStyle10
        resources.ApplyResources(Me.fldSex, "fldSex")
        Me.fldSex.Name = "fldSex"
        Me.fldSex.ReadOnly = True
        Me.fldSex.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'fldAccHosp
        '
        Me.fldAccHosp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldAccHosp.DataPropertyName = "AccNumHosp"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldAccHosp.DefaultCellStyle = DataGridViewCellStyle11
        resources.ApplyResources(Me.fldAccHosp, "fldAccHosp")
        Me.fldAccHosp.Name = "fldAccHosp"
        Me.fldAccHosp.ReadOnly = True
        '
        'fldSeqHosp
        '
        Me.fldSeqHosp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldSeqHosp.DataPropertyName = "SeqNumHosp"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.NullValue = Nothing
        Me.fldSeqHosp.DefaultCellStyle = DataGridViewCellStyle12
        resources.ApplyResources(Me.fldSeqHosp, "fldSeqHosp")
        Me.fldSeqHosp.Name = "fldSeqHosp"
        Me.fldSeqHosp.ReadOnly = True
        '
        'fldDate1Contact
        '
        Me.fldDate1Contact.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldDate1Contact.DataPropertyName = "Date1stCont"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldDate1Contact.DefaultCellStyle = DataGridViewCellStyle13
        resources.ApplyResources(Me.fldDate1Contact, "fldDate1Contact")
        Me.fldDate1Contact.Name = "fldDate1Contact"
        Me.fldDate1Contact.ReadOnly = True
        '
        'fldDateDX
        '
        Me.fldDateDX.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldDateDX.DataPropertyName = "DXDate"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldDateDX.DefaultCellStyle = DataGridViewCellStyle14
        resources.ApplyResources(Me.fldDateDX, "fldDateDX")
        Me.fldDateDX.Name = "fldDateDX"
        Me.fldDateDX.ReadOnly = True
        '
        'fldPSite
        '
        Me.fldPSite.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldPSite.DataPropertyName = "PSite"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldPSite.DefaultCellStyle = DataGridViewCellStyle15
        resources.ApplyResources(Me.fldPSite, "fldPSite")
        Me.fldPSite.Name = "fldPSite"
        Me.fldPSite.ReadOnly = True
        '
        'fldRepHosp
        '
        Me.fldRepHosp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldRepHosp.DataPropertyName = "RepHosp"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle16.NullValue = Nothing
        Me.fldRepHosp.DefaultCellStyle = DataGridViewCellStyle16
        resources.ApplyResources(Me.fldRepHosp, "fldRepHosp")
        Me.fldRepHosp.Name = "fldRepHosp"
        Me.fldRepHosp.ReadOnly = True
        '
        'fldLateral
        '
        Me.fldLateral.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldLateral.DataPropertyName = "Lateral"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldLateral.DefaultCellStyle = DataGridViewCellStyle17
        resources.ApplyResources(Me.fldLateral, "fldLateral")
        Me.fldLateral.Name = "fldLateral"
        Me.fldLateral.ReadOnly = True
        Me.fldLateral.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'fldICDO3
        '
        Me.fldICDO3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldICDO3.DataPropertyName = "HistTypeICDO3"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldICDO3.DefaultCellStyle = DataGridViewCellStyle18
        resources.ApplyResources(Me.fldICDO3, "fldICDO3")
        Me.fldICDO3.Name = "fldICDO3"
        Me.fldICDO3.ReadOnly = True
        '
        'fldMedRecNum
        '
        Me.fldMedRecNum.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldMedRecNum.DataPropertyName = "MedRecNum"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle19.NullValue = Nothing
        Me.fldMedRecNum.DefaultCellStyle = DataGridViewCellStyle19
        resources.ApplyResources(Me.fldMedRecNum, "fldMedRecNum")
        Me.fldMedRecNum.Name = "fldMedRecNum"
        Me.fldMedRecNum.ReadOnly = True
        '
        'fldDatelast
        '
        Me.fldDatelast.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldDatelast.DataPropertyName = "DateLastContact"
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldDatelast.DefaultCellStyle = DataGridViewCellStyle20
        resources.ApplyResources(Me.fldDatelast, "fldDatelast")
        Me.fldDatelast.Name = "fldDatelast"
        Me.fldDatelast.ReadOnly = True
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
        'fldDateOffLoaded
        '
        Me.fldDateOffLoaded.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldDateOffLoaded.DataPropertyName = "DateOffLoaded"
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldDateOffLoaded.DefaultCellStyle = DataGridViewCellStyle22
        resources.ApplyResources(Me.fldDateOffLoaded, "fldDateOffLoaded")
        Me.fldDateOffLoaded.Name = "fldDateOffLoaded"
        Me.fldDateOffLoaded.ReadOnly = True
        '
        'btnQuery
        '
        resources.ApplyResources(Me.btnQuery, "btnQuery")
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
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'chkSelectDeselect
        '
        resources.ApplyResources(Me.chkSelectDeselect, "chkSelectDeselect")
        Me.chkSelectDeselect.Name = "chkSelectDeselect"
        Me.chkSelectDeselect.UseVisualStyleBackColor = True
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
        'DeleteAbstracts
        '
        Me.AcceptButton = Me.btnQuery
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.chkSelectDeselect)
        Me.Controls.Add(Me.tblResults)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.lblResultCount)
        Me.Controls.Add(Me.lblResults)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpItem)
        Me.Controls.Add(Me.btnQuery)
        Me.Controls.Add(Me.grpQery)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MinimizeBox = False
        Me.Name = "DeleteAbstracts"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.grpItem.ResumeLayout(False)
        Me.grpItem.PerformLayout()
        Me.grpQery.ResumeLayout(False)
        Me.grpQery.PerformLayout()
        CType(Me.tblResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents lblResultCount As System.Windows.Forms.Label
    Friend WithEvents lblResults As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents grpItem As System.Windows.Forms.GroupBox
    Friend WithEvents txtAbstractor As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Friend WithEvents rbIncomplete As System.Windows.Forms.RadioButton
    Friend WithEvents grpQery As System.Windows.Forms.GroupBox
    Friend WithEvents rbComplete As System.Windows.Forms.RadioButton
    Friend WithEvents rbAll As System.Windows.Forms.RadioButton
    Friend WithEvents tblResults As System.Windows.Forms.DataGridView
    Friend WithEvents txtRepHosp As System.Windows.Forms.TextBox
    Friend WithEvents lblRptHospExample As System.Windows.Forms.Label
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents lblNameExample As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtAbsIDTo As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtAbsIDFrom As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblAbsExample As System.Windows.Forms.Label
    Friend WithEvents lblAbstract As System.Windows.Forms.Label
    Friend WithEvents fldDelete As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents fldName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldAbstractID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldDOB As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldSSN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldSex As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldAccHosp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldSeqHosp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldDate1Contact As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldDateDX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldPSite As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldRepHosp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldLateral As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldICDO3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldMedRecNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldDatelast As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldVitalStat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldDateOffLoaded As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkSelectDeselect As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtDateOffLoaded As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lblDOBexample As System.Windows.Forms.Label
End Class
