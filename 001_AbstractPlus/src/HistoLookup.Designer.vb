<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HistoLookup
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
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HistoLookup))
        Me.dgLookup = New System.Windows.Forms.DataGridView()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.lblHemebtn = New System.Windows.Forms.Label()
        Me.lblHemeDB2 = New System.Windows.Forms.Label()
        Me.btnHemeDB = New System.Windows.Forms.Button()
        Me.lblHemeDB = New System.Windows.Forms.Label()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        CType(Me.dgLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgLookup
        '
        DataGridViewCellStyle15.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgLookup.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle15
        Me.dgLookup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgLookup.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.dgLookup.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgLookup.Location = New System.Drawing.Point(7, 286)
        Me.dgLookup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dgLookup.MultiSelect = False
        Me.dgLookup.Name = "dgLookup"
        Me.dgLookup.ReadOnly = True
        Me.dgLookup.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgLookup.Size = New System.Drawing.Size(451, 304)
        Me.dgLookup.TabIndex = 12
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnHelp.Location = New System.Drawing.Point(388, 132)
        Me.btnHelp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(40, 37)
        Me.btnHelp.TabIndex = 16
        Me.btnHelp.UseVisualStyleBackColor = True
        Me.btnHelp.Visible = False
        '
        'lblHemebtn
        '
        Me.lblHemebtn.AutoSize = True
        Me.lblHemebtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHemebtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblHemebtn.Location = New System.Drawing.Point(125, 144)
        Me.lblHemebtn.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHemebtn.Name = "lblHemebtn"
        Me.lblHemebtn.Size = New System.Drawing.Size(202, 18)
        Me.lblHemebtn.TabIndex = 17
        Me.lblHemebtn.Text = "Run Hematopoietic Database"
        '
        'lblHemeDB2
        '
        Me.lblHemeDB2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHemeDB2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHemeDB2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblHemeDB2.Location = New System.Drawing.Point(7, 194)
        Me.lblHemeDB2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHemeDB2.Name = "lblHemeDB2"
        Me.lblHemeDB2.Size = New System.Drawing.Size(439, 43)
        Me.lblHemeDB2.TabIndex = 15
        Me.lblHemeDB2.Text = "For all other neoplasms, please enter a value to search on in the below box."
        '
        'btnHemeDB
        '
        Me.btnHemeDB.BackgroundImage = My.Resources.Resources.SEERHistDB
        Me.btnHemeDB.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnHemeDB.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnHemeDB.Location = New System.Drawing.Point(77, 134)
        Me.btnHemeDB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnHemeDB.Name = "btnHemeDB"
        Me.btnHemeDB.Size = New System.Drawing.Size(40, 37)
        Me.btnHemeDB.TabIndex = 14
        Me.btnHemeDB.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnHemeDB.UseVisualStyleBackColor = True
        '
        'lblHemeDB
        '
        Me.lblHemeDB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHemeDB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHemeDB.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblHemeDB.Location = New System.Drawing.Point(7, 11)
        Me.lblHemeDB.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHemeDB.Name = "lblHemeDB"
        Me.lblHemeDB.Size = New System.Drawing.Size(439, 117)
        Me.lblHemeDB.TabIndex = 13
        Me.lblHemeDB.Text = resources.GetString("lblHemeDB.Text")
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.txtSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtSearch.Location = New System.Drawing.Point(129, 247)
        Me.txtSearch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtSearch.MaxLength = 255
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(327, 24)
        Me.txtSearch.TabIndex = 18
        Me.txtSearch.Text = " "
        '
        'btnSearch
        '
        Me.btnSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.btnSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSearch.Image = My.Resources.Resources.magnifier
        Me.btnSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSearch.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSearch.Location = New System.Drawing.Point(7, 241)
        Me.btnSearch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(120, 37)
        Me.btnSearch.TabIndex = 19
        Me.btnSearch.Text = "&Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'HistoLookup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(461, 604)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.lblHemebtn)
        Me.Controls.Add(Me.lblHemeDB2)
        Me.Controls.Add(Me.btnHemeDB)
        Me.Controls.Add(Me.lblHemeDB)
        Me.Controls.Add(Me.dgLookup)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "HistoLookup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Histologic Type ICDO-3"
        CType(Me.dgLookup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgLookup As System.Windows.Forms.DataGridView
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents lblHemebtn As System.Windows.Forms.Label
    Friend WithEvents lblHemeDB2 As System.Windows.Forms.Label
    Friend WithEvents btnHemeDB As System.Windows.Forms.Button
    Friend WithEvents lblHemeDB As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
End Class
