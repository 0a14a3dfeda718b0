<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportLog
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportLog))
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
    Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.dtTo = New System.Windows.Forms.DateTimePicker()
    Me.dtFrom = New System.Windows.Forms.DateTimePicker()
    Me.txtAbsRefID = New System.Windows.Forms.TextBox()
    Me.chkDate = New System.Windows.Forms.CheckBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.tblExportType = New System.Windows.Forms.DataGridView()
    Me.fldSelected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.fldDesc = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.tbLog = New System.Windows.Forms.DataGridView()
    Me.fldDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldUserID = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldExportType = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldExportCount = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldAbstractsMarked = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldFilename = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldRefIDs = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldSQL = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldExportFields = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldOffLoadID = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.lblExportDate = New System.Windows.Forms.Label()
    Me.Panel2 = New System.Windows.Forms.Panel()
    Me.tbRecords = New System.Windows.Forms.DataGridView()
    Me.fldAbsID = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldAbstractor = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldName = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldRepHosp = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldSeq = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldSeqNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldPriSite = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldDXDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldDate1Contacted = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldDateCreated = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldDateCompleted = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.fldDateOffloaded = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.txtAbsIDs = New System.Windows.Forms.TextBox()
    Me.btnShowAll = New System.Windows.Forms.Button()
    Me.BtnClose = New System.Windows.Forms.Button()
    Me.btnPrint = New System.Windows.Forms.Button()
    Me.btnHelp = New System.Windows.Forms.Button()
    Me.btnSelect = New System.Windows.Forms.Button()
    Me.GroupBox1.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    CType(Me.tblExportType, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Panel1.SuspendLayout()
    CType(Me.tbLog, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Panel2.SuspendLayout()
    CType(Me.tbRecords, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.dtTo)
    Me.GroupBox1.Controls.Add(Me.dtFrom)
    Me.GroupBox1.Controls.Add(Me.txtAbsRefID)
    Me.GroupBox1.Controls.Add(Me.chkDate)
    Me.GroupBox1.Controls.Add(Me.Label1)
    Me.GroupBox1.Controls.Add(Me.Label2)
    Me.GroupBox1.Controls.Add(Me.Label3)
    resources.ApplyResources(Me.GroupBox1, "GroupBox1")
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.TabStop = False
    '
    'dtTo
    '
    Me.dtTo.Checked = False
    resources.ApplyResources(Me.dtTo, "dtTo")
    Me.dtTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
    Me.dtTo.Name = "dtTo"
    '
    'dtFrom
    '
    Me.dtFrom.Checked = False
    resources.ApplyResources(Me.dtFrom, "dtFrom")
    Me.dtFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
    Me.dtFrom.Name = "dtFrom"
    '
    'txtAbsRefID
    '
    resources.ApplyResources(Me.txtAbsRefID, "txtAbsRefID")
    Me.txtAbsRefID.Name = "txtAbsRefID"
    '
    'chkDate
    '
    resources.ApplyResources(Me.chkDate, "chkDate")
    Me.chkDate.Name = "chkDate"
    Me.chkDate.UseVisualStyleBackColor = True
    '
    'Label1
    '
    resources.ApplyResources(Me.Label1, "Label1")
    Me.Label1.Name = "Label1"
    '
    'Label2
    '
    resources.ApplyResources(Me.Label2, "Label2")
    Me.Label2.Name = "Label2"
    '
    'Label3
    '
    resources.ApplyResources(Me.Label3, "Label3")
    Me.Label3.Name = "Label3"
    '
    'GroupBox2
    '
    resources.ApplyResources(Me.GroupBox2, "GroupBox2")
    Me.GroupBox2.Controls.Add(Me.tblExportType)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.TabStop = False
    '
    'tblExportType
    '
    Me.tblExportType.AllowUserToAddRows = False
    Me.tblExportType.AllowUserToDeleteRows = False
    DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    Me.tblExportType.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
    resources.ApplyResources(Me.tblExportType, "tblExportType")
    Me.tblExportType.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
    Me.tblExportType.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
    Me.tblExportType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.tblExportType.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
    DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
    DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.tblExportType.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
    Me.tblExportType.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.fldSelected, Me.fldDesc})
    DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
    DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.tblExportType.DefaultCellStyle = DataGridViewCellStyle3
    Me.tblExportType.MultiSelect = False
    Me.tblExportType.Name = "tblExportType"
    Me.tblExportType.ReadOnly = True
    Me.tblExportType.RowHeadersVisible = False
    Me.tblExportType.RowTemplate.ReadOnly = True
    Me.tblExportType.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    '
    'fldSelected
    '
    Me.fldSelected.FalseValue = "0"
    resources.ApplyResources(Me.fldSelected, "fldSelected")
    Me.fldSelected.Name = "fldSelected"
    Me.fldSelected.ReadOnly = True
    Me.fldSelected.TrueValue = "1"
    '
    'fldDesc
    '
    Me.fldDesc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.fldDesc.DefaultCellStyle = DataGridViewCellStyle4
    resources.ApplyResources(Me.fldDesc, "fldDesc")
    Me.fldDesc.Name = "fldDesc"
    Me.fldDesc.ReadOnly = True
    Me.fldDesc.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'Panel1
    '
    resources.ApplyResources(Me.Panel1, "Panel1")
    Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.Panel1.Controls.Add(Me.tbLog)
    Me.Panel1.Name = "Panel1"
    '
    'tbLog
    '
    Me.tbLog.AllowUserToAddRows = False
    Me.tbLog.AllowUserToDeleteRows = False
    Me.tbLog.AllowUserToOrderColumns = True
    DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    Me.tbLog.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
    resources.ApplyResources(Me.tbLog, "tbLog")
    Me.tbLog.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
    Me.tbLog.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
    Me.tbLog.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.tbLog.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
    DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
    DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.tbLog.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
    Me.tbLog.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.fldDate, Me.fldUserID, Me.fldExportType, Me.fldExportCount, Me.fldAbstractsMarked, Me.fldFilename, Me.fldRefIDs, Me.fldSQL, Me.fldExportFields, Me.fldOffLoadID})
    DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
    DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.tbLog.DefaultCellStyle = DataGridViewCellStyle7
    Me.tbLog.MultiSelect = False
    Me.tbLog.Name = "tbLog"
    Me.tbLog.ReadOnly = True
    DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
    DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.tbLog.RowHeadersDefaultCellStyle = DataGridViewCellStyle8
    Me.tbLog.RowHeadersVisible = False
    Me.tbLog.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    '
    'fldDate
    '
    Me.fldDate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldDate.DataPropertyName = "DateExported"
    DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.fldDate.DefaultCellStyle = DataGridViewCellStyle9
    resources.ApplyResources(Me.fldDate, "fldDate")
    Me.fldDate.MaxInputLength = 10
    Me.fldDate.Name = "fldDate"
    Me.fldDate.ReadOnly = True
    '
    'fldUserID
    '
    Me.fldUserID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldUserID.DataPropertyName = "AuthID"
    DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.fldUserID.DefaultCellStyle = DataGridViewCellStyle10
    resources.ApplyResources(Me.fldUserID, "fldUserID")
    Me.fldUserID.Name = "fldUserID"
    Me.fldUserID.ReadOnly = True
    '
    'fldExportType
    '
    Me.fldExportType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldExportType.DataPropertyName = "Type"
    DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.fldExportType.DefaultCellStyle = DataGridViewCellStyle11
    resources.ApplyResources(Me.fldExportType, "fldExportType")
    Me.fldExportType.Name = "fldExportType"
    Me.fldExportType.ReadOnly = True
    '
    'fldExportCount
    '
    Me.fldExportCount.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldExportCount.DataPropertyName = "AbsCount"
    DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.fldExportCount.DefaultCellStyle = DataGridViewCellStyle12
    resources.ApplyResources(Me.fldExportCount, "fldExportCount")
    Me.fldExportCount.Name = "fldExportCount"
    Me.fldExportCount.ReadOnly = True
    '
    'fldAbstractsMarked
    '
    Me.fldAbstractsMarked.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldAbstractsMarked.DataPropertyName = "Marked"
    DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.fldAbstractsMarked.DefaultCellStyle = DataGridViewCellStyle13
    resources.ApplyResources(Me.fldAbstractsMarked, "fldAbstractsMarked")
    Me.fldAbstractsMarked.Name = "fldAbstractsMarked"
    Me.fldAbstractsMarked.ReadOnly = True
    '
    'fldFilename
    '
    Me.fldFilename.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldFilename.DataPropertyName = "FileName"
    DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.fldFilename.DefaultCellStyle = DataGridViewCellStyle19
    resources.ApplyResources(Me.fldFilename, "fldFilename")
    Me.fldFilename.Name = "fldFilename"
    Me.fldFilename.ReadOnly = True
    '
    'fldRefIDs
    '
    Me.fldRefIDs.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldRefIDs.DataPropertyName = "RegIDs"
    DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.fldRefIDs.DefaultCellStyle = DataGridViewCellStyle20
    resources.ApplyResources(Me.fldRefIDs, "fldRefIDs")
    Me.fldRefIDs.Name = "fldRefIDs"
    Me.fldRefIDs.ReadOnly = True
    Me.fldRefIDs.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    '
    'fldSQL
    '
    Me.fldSQL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldSQL.DataPropertyName = "SQLtext"
    DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.fldSQL.DefaultCellStyle = DataGridViewCellStyle21
    resources.ApplyResources(Me.fldSQL, "fldSQL")
    Me.fldSQL.Name = "fldSQL"
    Me.fldSQL.ReadOnly = True
    '
    'fldExportFields
    '
    Me.fldExportFields.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldExportFields.DataPropertyName = "ExportFieldsID"
    DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle22.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.fldExportFields.DefaultCellStyle = DataGridViewCellStyle22
    resources.ApplyResources(Me.fldExportFields, "fldExportFields")
    Me.fldExportFields.Name = "fldExportFields"
    Me.fldExportFields.ReadOnly = True
    Me.fldExportFields.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    '
    'fldOffLoadID
    '
    Me.fldOffLoadID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldOffLoadID.DataPropertyName = "OffloadID"
    DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.fldOffLoadID.DefaultCellStyle = DataGridViewCellStyle23
    resources.ApplyResources(Me.fldOffLoadID, "fldOffLoadID")
    Me.fldOffLoadID.Name = "fldOffLoadID"
    Me.fldOffLoadID.ReadOnly = True
    Me.fldOffLoadID.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    '
    'Label4
    '
    resources.ApplyResources(Me.Label4, "Label4")
    Me.Label4.Name = "Label4"
    '
    'lblExportDate
    '
    Me.lblExportDate.BackColor = System.Drawing.Color.Transparent
    resources.ApplyResources(Me.lblExportDate, "lblExportDate")
    Me.lblExportDate.Name = "lblExportDate"
    '
    'Panel2
    '
    resources.ApplyResources(Me.Panel2, "Panel2")
    Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.Panel2.Controls.Add(Me.tbRecords)
    Me.Panel2.Name = "Panel2"
    '
    'tbRecords
    '
    Me.tbRecords.AllowUserToAddRows = False
    Me.tbRecords.AllowUserToDeleteRows = False
    Me.tbRecords.AllowUserToOrderColumns = True
    DataGridViewCellStyle24.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle24.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle24.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle24.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    Me.tbRecords.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle24
    resources.ApplyResources(Me.tbRecords, "tbRecords")
    Me.tbRecords.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
    Me.tbRecords.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
    Me.tbRecords.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.tbRecords.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
    DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle25.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
    DataGridViewCellStyle25.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle25.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle25.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle25.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.tbRecords.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle25
    Me.tbRecords.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.fldAbsID, Me.fldAbstractor, Me.fldName, Me.fldRepHosp, Me.fldSeq, Me.fldSeqNum, Me.fldPriSite, Me.fldDXDate, Me.fldDate1Contacted, Me.fldDateCreated, Me.fldDateCompleted, Me.fldDateOffloaded})
    DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle26.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle26.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
    DataGridViewCellStyle26.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle26.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle26.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle26.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.tbRecords.DefaultCellStyle = DataGridViewCellStyle26
    Me.tbRecords.MultiSelect = False
    Me.tbRecords.Name = "tbRecords"
    Me.tbRecords.ReadOnly = True
    DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle27.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
    DataGridViewCellStyle27.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle27.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle27.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.tbRecords.RowHeadersDefaultCellStyle = DataGridViewCellStyle27
    Me.tbRecords.RowHeadersVisible = False
    Me.tbRecords.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    '
    'fldAbsID
    '
    Me.fldAbsID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldAbsID.DataPropertyName = "AbsRefID"
    DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.fldAbsID.DefaultCellStyle = DataGridViewCellStyle28
    resources.ApplyResources(Me.fldAbsID, "fldAbsID")
    Me.fldAbsID.Name = "fldAbsID"
    Me.fldAbsID.ReadOnly = True
    '
    'fldAbstractor
    '
    Me.fldAbstractor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldAbstractor.DataPropertyName = "Abstractor"
    DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.fldAbstractor.DefaultCellStyle = DataGridViewCellStyle29
    resources.ApplyResources(Me.fldAbstractor, "fldAbstractor")
    Me.fldAbstractor.Name = "fldAbstractor"
    Me.fldAbstractor.ReadOnly = True
    '
    'fldName
    '
    Me.fldName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldName.DataPropertyName = "NameX"
    DataGridViewCellStyle30.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle30.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.fldName.DefaultCellStyle = DataGridViewCellStyle30
    resources.ApplyResources(Me.fldName, "fldName")
    Me.fldName.Name = "fldName"
    Me.fldName.ReadOnly = True
    '
    'fldRepHosp
    '
    Me.fldRepHosp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldRepHosp.DataPropertyName = "RepHosp"
    DataGridViewCellStyle31.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.fldRepHosp.DefaultCellStyle = DataGridViewCellStyle31
    resources.ApplyResources(Me.fldRepHosp, "fldRepHosp")
    Me.fldRepHosp.Name = "fldRepHosp"
    Me.fldRepHosp.ReadOnly = True
    '
    'fldSeq
    '
    Me.fldSeq.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldSeq.DataPropertyName = "AccNumHosp"
    DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.fldSeq.DefaultCellStyle = DataGridViewCellStyle32
    resources.ApplyResources(Me.fldSeq, "fldSeq")
    Me.fldSeq.Name = "fldSeq"
    Me.fldSeq.ReadOnly = True
    '
    'fldSeqNum
    '
    Me.fldSeqNum.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldSeqNum.DataPropertyName = "SeqNumHosp"
    DataGridViewCellStyle33.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.fldSeqNum.DefaultCellStyle = DataGridViewCellStyle33
    resources.ApplyResources(Me.fldSeqNum, "fldSeqNum")
    Me.fldSeqNum.Name = "fldSeqNum"
    Me.fldSeqNum.ReadOnly = True
    '
    'fldPriSite
    '
    Me.fldPriSite.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldPriSite.DataPropertyName = "PSite"
    DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.fldPriSite.DefaultCellStyle = DataGridViewCellStyle34
    resources.ApplyResources(Me.fldPriSite, "fldPriSite")
    Me.fldPriSite.Name = "fldPriSite"
    Me.fldPriSite.ReadOnly = True
    '
    'fldDXDate
    '
    Me.fldDXDate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldDXDate.DataPropertyName = "DXDate"
    DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.fldDXDate.DefaultCellStyle = DataGridViewCellStyle35
    resources.ApplyResources(Me.fldDXDate, "fldDXDate")
    Me.fldDXDate.Name = "fldDXDate"
    Me.fldDXDate.ReadOnly = True
    '
    'fldDate1Contacted
    '
    Me.fldDate1Contacted.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldDate1Contacted.DataPropertyName = "Date1stCont"
    DataGridViewCellStyle36.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.fldDate1Contacted.DefaultCellStyle = DataGridViewCellStyle36
    resources.ApplyResources(Me.fldDate1Contacted, "fldDate1Contacted")
    Me.fldDate1Contacted.Name = "fldDate1Contacted"
    Me.fldDate1Contacted.ReadOnly = True
    '
    'fldDateCreated
    '
    Me.fldDateCreated.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldDateCreated.DataPropertyName = "DateCreated"
    DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle14.NullValue = Nothing
    DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.fldDateCreated.DefaultCellStyle = DataGridViewCellStyle14
    resources.ApplyResources(Me.fldDateCreated, "fldDateCreated")
    Me.fldDateCreated.Name = "fldDateCreated"
    Me.fldDateCreated.ReadOnly = True
    '
    'fldDateCompleted
    '
    Me.fldDateCompleted.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldDateCompleted.DataPropertyName = "DtCaseComp"
    DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle15.NullValue = Nothing
    Me.fldDateCompleted.DefaultCellStyle = DataGridViewCellStyle15
    resources.ApplyResources(Me.fldDateCompleted, "fldDateCompleted")
    Me.fldDateCompleted.Name = "fldDateCompleted"
    Me.fldDateCompleted.ReadOnly = True
    '
    'fldDateOffloaded
    '
    Me.fldDateOffloaded.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.fldDateOffloaded.DataPropertyName = "DateOffLoaded"
    DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle16.NullValue = Nothing
    DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.fldDateOffloaded.DefaultCellStyle = DataGridViewCellStyle16
    resources.ApplyResources(Me.fldDateOffloaded, "fldDateOffloaded")
    Me.fldDateOffloaded.Name = "fldDateOffloaded"
    Me.fldDateOffloaded.ReadOnly = True
    '
    'txtAbsIDs
    '
    resources.ApplyResources(Me.txtAbsIDs, "txtAbsIDs")
    Me.txtAbsIDs.Name = "txtAbsIDs"
    Me.txtAbsIDs.ReadOnly = True
    '
    'btnShowAll
    '
    resources.ApplyResources(Me.btnShowAll, "btnShowAll")
    Me.btnShowAll.Name = "btnShowAll"
    Me.btnShowAll.UseVisualStyleBackColor = True
    '
    'BtnClose
    '
    resources.ApplyResources(Me.BtnClose, "BtnClose")
    Me.BtnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.BtnClose.Image = Global.AbstractPlus.My.Resources.Resources.door
    Me.BtnClose.Name = "BtnClose"
    Me.BtnClose.UseVisualStyleBackColor = True
    '
    'btnPrint
    '
    resources.ApplyResources(Me.btnPrint, "btnPrint")
    Me.btnPrint.Image = Global.AbstractPlus.My.Resources.Resources.printer
    Me.btnPrint.Name = "btnPrint"
    Me.btnPrint.UseVisualStyleBackColor = True
    '
    'btnHelp
    '
    resources.ApplyResources(Me.btnHelp, "btnHelp")
    Me.btnHelp.BackgroundImage = Global.AbstractPlus.My.Resources.Resources.Help32x32
    Me.btnHelp.Name = "btnHelp"
    Me.btnHelp.UseVisualStyleBackColor = True
    '
    'btnSelect
    '
    resources.ApplyResources(Me.btnSelect, "btnSelect")
    Me.btnSelect.Name = "btnSelect"
    Me.btnSelect.UseVisualStyleBackColor = True
    '
    'ExportLog
    '
    Me.AcceptButton = Me.btnShowAll
    resources.ApplyResources(Me, "$this")
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.BtnClose
    Me.Controls.Add(Me.txtAbsIDs)
    Me.Controls.Add(Me.btnPrint)
    Me.Controls.Add(Me.Panel2)
    Me.Controls.Add(Me.btnHelp)
    Me.Controls.Add(Me.BtnClose)
    Me.Controls.Add(Me.btnShowAll)
    Me.Controls.Add(Me.lblExportDate)
    Me.Controls.Add(Me.btnSelect)
    Me.Controls.Add(Me.Label4)
    Me.Controls.Add(Me.Panel1)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.GroupBox1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
    Me.MinimizeBox = False
    Me.Name = "ExportLog"
    Me.ShowInTaskbar = False
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.GroupBox2.ResumeLayout(False)
    CType(Me.tblExportType, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Panel1.ResumeLayout(False)
    CType(Me.tbLog, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Panel2.ResumeLayout(False)
    CType(Me.tbRecords, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents lblExportDate As System.Windows.Forms.Label
  Friend WithEvents btnSelect As System.Windows.Forms.Button
  Friend WithEvents btnShowAll As System.Windows.Forms.Button
  Friend WithEvents BtnClose As System.Windows.Forms.Button
  Friend WithEvents btnHelp As System.Windows.Forms.Button
  Friend WithEvents tbLog As System.Windows.Forms.DataGridView
  Friend WithEvents Panel2 As System.Windows.Forms.Panel
  Friend WithEvents tbRecords As System.Windows.Forms.DataGridView
  Friend WithEvents btnPrint As System.Windows.Forms.Button
  Friend WithEvents txtAbsIDs As System.Windows.Forms.TextBox
  Friend WithEvents tblExportType As System.Windows.Forms.DataGridView
  Friend WithEvents chkDate As System.Windows.Forms.CheckBox
  Friend WithEvents txtAbsRefID As System.Windows.Forms.TextBox
  Friend WithEvents dtTo As System.Windows.Forms.DateTimePicker
  Friend WithEvents dtFrom As System.Windows.Forms.DateTimePicker
  Friend WithEvents fldSelected As System.Windows.Forms.DataGridViewCheckBoxColumn
  Friend WithEvents fldDesc As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldDate As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldUserID As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldExportType As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldExportCount As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldAbstractsMarked As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldFilename As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldRefIDs As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldSQL As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldExportFields As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldOffLoadID As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldAbsID As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldAbstractor As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldName As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldRepHosp As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldSeq As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldSeqNum As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldPriSite As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldDXDate As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldDate1Contacted As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldDateCreated As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldDateCompleted As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents fldDateOffloaded As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
