<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NeoAdjuvantLookupForm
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CSPanel = New System.Windows.Forms.Panel()
        Me.txtNotes = New System.Windows.Forms.RichTextBox()
        Me.txtFootNotes = New System.Windows.Forms.RichTextBox()
        Me.txtMessage = New System.Windows.Forms.TextBox()
        Me.txtSchema = New System.Windows.Forms.TextBox()
        Me.lblText = New System.Windows.Forms.TextBox()
        Me.tblNeoAdjLookup = New System.Windows.Forms.DataGridView()
        Me.CSPanel.SuspendLayout()
        CType(Me.tblNeoAdjLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CSPanel
        '
        Me.CSPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CSPanel.AutoScroll = True
        Me.CSPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CSPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CSPanel.Controls.Add(Me.txtNotes)
        Me.CSPanel.Controls.Add(Me.txtFootNotes)
        Me.CSPanel.Controls.Add(Me.txtMessage)
        Me.CSPanel.Controls.Add(Me.txtSchema)
        Me.CSPanel.Controls.Add(Me.lblText)
        Me.CSPanel.Controls.Add(Me.tblNeoAdjLookup)
        Me.CSPanel.Location = New System.Drawing.Point(11, 12)
        Me.CSPanel.Name = "CSPanel"
        Me.CSPanel.Size = New System.Drawing.Size(813, 591)
        Me.CSPanel.TabIndex = 9
        '
        'txtNotes
        '
        Me.txtNotes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNotes.BackColor = System.Drawing.SystemColors.Control
        Me.txtNotes.Location = New System.Drawing.Point(17, 156)
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ReadOnly = True
        Me.txtNotes.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(745, 32)
        Me.txtNotes.TabIndex = 2
        Me.txtNotes.Text = ""
        Me.txtNotes.Visible = False
        '
        'txtFootNotes
        '
        Me.txtFootNotes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFootNotes.BackColor = System.Drawing.SystemColors.Control
        Me.txtFootNotes.Location = New System.Drawing.Point(17, 489)
        Me.txtFootNotes.Name = "txtFootNotes"
        Me.txtFootNotes.ReadOnly = True
        Me.txtFootNotes.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.txtFootNotes.Size = New System.Drawing.Size(745, 32)
        Me.txtFootNotes.TabIndex = 3
        Me.txtFootNotes.Text = ""
        Me.txtFootNotes.Visible = False
        '
        'txtMessage
        '
        Me.txtMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMessage.BackColor = System.Drawing.SystemColors.Control
        Me.txtMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.txtMessage.Location = New System.Drawing.Point(17, 70)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ReadOnly = True
        Me.txtMessage.Size = New System.Drawing.Size(745, 70)
        Me.txtMessage.TabIndex = 4
        Me.txtMessage.TabStop = False
        Me.txtMessage.Visible = False
        '
        'txtSchema
        '
        Me.txtSchema.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSchema.BackColor = System.Drawing.SystemColors.Control
        Me.txtSchema.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSchema.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.txtSchema.Location = New System.Drawing.Point(17, 16)
        Me.txtSchema.Multiline = True
        Me.txtSchema.Name = "txtSchema"
        Me.txtSchema.ReadOnly = True
        Me.txtSchema.Size = New System.Drawing.Size(745, 48)
        Me.txtSchema.TabIndex = 1
        '
        'lblText
        '
        Me.lblText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblText.BackColor = System.Drawing.SystemColors.Control
        Me.lblText.Location = New System.Drawing.Point(17, 542)
        Me.lblText.Multiline = True
        Me.lblText.Name = "lblText"
        Me.lblText.ReadOnly = True
        Me.lblText.Size = New System.Drawing.Size(745, 32)
        Me.lblText.TabIndex = 5
        Me.lblText.Visible = False
        '
        'tblNeoAdjLookup
        '
        Me.tblNeoAdjLookup.AllowUserToAddRows = False
        Me.tblNeoAdjLookup.AllowUserToDeleteRows = False
        Me.tblNeoAdjLookup.AllowUserToOrderColumns = True
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.NullValue = Nothing
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblNeoAdjLookup.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.tblNeoAdjLookup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tblNeoAdjLookup.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.tblNeoAdjLookup.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tblNeoAdjLookup.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblNeoAdjLookup.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.tblNeoAdjLookup.ColumnHeadersHeight = 45
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblNeoAdjLookup.DefaultCellStyle = DataGridViewCellStyle3
        Me.tblNeoAdjLookup.Location = New System.Drawing.Point(17, 204)
        Me.tblNeoAdjLookup.MultiSelect = False
        Me.tblNeoAdjLookup.Name = "tblNeoAdjLookup"
        Me.tblNeoAdjLookup.ReadOnly = True
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblNeoAdjLookup.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.tblNeoAdjLookup.RowHeadersVisible = False
        Me.tblNeoAdjLookup.RowHeadersWidth = 4
        Me.tblNeoAdjLookup.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblNeoAdjLookup.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.tblNeoAdjLookup.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.tblNeoAdjLookup.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblNeoAdjLookup.RowTemplate.ReadOnly = True
        Me.tblNeoAdjLookup.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblNeoAdjLookup.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.tblNeoAdjLookup.Size = New System.Drawing.Size(745, 279)
        Me.tblNeoAdjLookup.StandardTab = True
        Me.tblNeoAdjLookup.TabIndex = 0
        '
        'NeoAdjuvantLookupForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(849, 614)
        Me.Controls.Add(Me.CSPanel)
        Me.Name = "NeoAdjuvantLookupForm"
        Me.Text = "NeoAdjuvant Lookup"
        Me.CSPanel.ResumeLayout(False)
        Me.CSPanel.PerformLayout()
        CType(Me.tblNeoAdjLookup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CSPanel As System.Windows.Forms.Panel
    Friend WithEvents txtNotes As System.Windows.Forms.RichTextBox
    Friend WithEvents txtFootNotes As System.Windows.Forms.RichTextBox
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents txtSchema As System.Windows.Forms.TextBox
    Friend WithEvents lblText As System.Windows.Forms.TextBox
    Friend WithEvents tblNeoAdjLookup As System.Windows.Forms.DataGridView
End Class
