<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GridLookup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GridLookup))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grpMain = New System.Windows.Forms.GroupBox()
        Me.txtSizer = New System.Windows.Forms.TextBox()
        Me.tblItems = New System.Windows.Forms.DataGridView()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.lblHemeDB = New System.Windows.Forms.Label()
        Me.btnHemeDB = New System.Windows.Forms.Button()
        Me.lblHemeDB2 = New System.Windows.Forms.Label()
        Me.lblHemebtn = New System.Windows.Forms.Label()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.grpMain.SuspendLayout()
        CType(Me.tblItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpMain
        '
        resources.ApplyResources(Me.grpMain, "grpMain")
        Me.grpMain.BackColor = System.Drawing.Color.Transparent
        Me.grpMain.Controls.Add(Me.txtSizer)
        Me.grpMain.Controls.Add(Me.tblItems)
        Me.grpMain.Controls.Add(Me.txtSearch)
        Me.grpMain.Controls.Add(Me.btnSearch)
        Me.grpMain.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grpMain.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpMain.Name = "grpMain"
        Me.grpMain.TabStop = False
        '
        'txtSizer
        '
        resources.ApplyResources(Me.txtSizer, "txtSizer")
        Me.txtSizer.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.txtSizer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSizer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtSizer.Name = "txtSizer"
        Me.txtSizer.TabStop = False
        '
        'tblItems
        '
        Me.tblItems.AllowUserToAddRows = False
        Me.tblItems.AllowUserToDeleteRows = False
        Me.tblItems.AllowUserToOrderColumns = True
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.tblItems.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        resources.ApplyResources(Me.tblItems, "tblItems")
        Me.tblItems.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tblItems.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        Me.tblItems.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblItems.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblItems.DefaultCellStyle = DataGridViewCellStyle2
        Me.tblItems.MultiSelect = False
        Me.tblItems.Name = "tblItems"
        Me.tblItems.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblItems.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.tblItems.RowHeadersVisible = False
        Me.tblItems.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tblItems.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.tblItems.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'txtSearch
        '
        resources.ApplyResources(Me.txtSearch, "txtSearch")
        Me.txtSearch.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtSearch.Name = "txtSearch"
        '
        'btnSearch
        '
        resources.ApplyResources(Me.btnSearch, "btnSearch")
        Me.btnSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSearch.Image = Global.AbstractPlus.My.Resources.Resources.magnifier
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'lblHemeDB
        '
        resources.ApplyResources(Me.lblHemeDB, "lblHemeDB")
        Me.lblHemeDB.Name = "lblHemeDB"
        '
        'btnHemeDB
        '
        Me.btnHemeDB.BackgroundImage = Global.AbstractPlus.My.Resources.Resources.SEERHistDB
        resources.ApplyResources(Me.btnHemeDB, "btnHemeDB")
        Me.btnHemeDB.Name = "btnHemeDB"
        Me.btnHemeDB.UseVisualStyleBackColor = True
        '
        'lblHemeDB2
        '
        resources.ApplyResources(Me.lblHemeDB2, "lblHemeDB2")
        Me.lblHemeDB2.Name = "lblHemeDB2"
        '
        'lblHemebtn
        '
        resources.ApplyResources(Me.lblHemebtn, "lblHemebtn")
        Me.lblHemebtn.Name = "lblHemebtn"
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.BackgroundImage = Global.AbstractPlus.My.Resources.Resources.Help32x32
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'GridLookup
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.lblHemebtn)
        Me.Controls.Add(Me.lblHemeDB2)
        Me.Controls.Add(Me.btnHemeDB)
        Me.Controls.Add(Me.lblHemeDB)
        Me.Controls.Add(Me.grpMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GridLookup"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.grpMain.ResumeLayout(False)
        Me.grpMain.PerformLayout()
        CType(Me.tblItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpMain As System.Windows.Forms.GroupBox
    Friend WithEvents txtSizer As System.Windows.Forms.TextBox
    Friend WithEvents tblItems As System.Windows.Forms.DataGridView
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents lblHemeDB As System.Windows.Forms.Label
    Friend WithEvents btnHemeDB As System.Windows.Forms.Button
    Friend WithEvents lblHemeDB2 As System.Windows.Forms.Label
    Friend WithEvents lblHemebtn As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Button
End Class
