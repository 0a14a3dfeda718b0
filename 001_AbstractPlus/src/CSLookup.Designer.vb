<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CSLookup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CSLookup))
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
        Me.tblCSLookup = New System.Windows.Forms.DataGridView()
        Me.CSPanel.SuspendLayout()
        CType(Me.tblCSLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CSPanel
        '
        resources.ApplyResources(Me.CSPanel, "CSPanel")
        Me.CSPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CSPanel.Controls.Add(Me.txtNotes)
        Me.CSPanel.Controls.Add(Me.txtFootNotes)
        Me.CSPanel.Controls.Add(Me.txtMessage)
        Me.CSPanel.Controls.Add(Me.txtSchema)
        Me.CSPanel.Controls.Add(Me.lblText)
        Me.CSPanel.Controls.Add(Me.tblCSLookup)
        Me.CSPanel.Name = "CSPanel"
        '
        'txtNotes
        '
        resources.ApplyResources(Me.txtNotes, "txtNotes")
        Me.txtNotes.BackColor = System.Drawing.SystemColors.Control
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ReadOnly = True
        '
        'txtFootNotes
        '
        resources.ApplyResources(Me.txtFootNotes, "txtFootNotes")
        Me.txtFootNotes.BackColor = System.Drawing.SystemColors.Control
        Me.txtFootNotes.Name = "txtFootNotes"
        Me.txtFootNotes.ReadOnly = True
        '
        'txtMessage
        '
        resources.ApplyResources(Me.txtMessage, "txtMessage")
        Me.txtMessage.BackColor = System.Drawing.SystemColors.Control
        Me.txtMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ReadOnly = True
        Me.txtMessage.TabStop = False
        '
        'txtSchema
        '
        resources.ApplyResources(Me.txtSchema, "txtSchema")
        Me.txtSchema.BackColor = System.Drawing.SystemColors.Control
        Me.txtSchema.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSchema.Name = "txtSchema"
        Me.txtSchema.ReadOnly = True
        '
        'lblText
        '
        resources.ApplyResources(Me.lblText, "lblText")
        Me.lblText.BackColor = System.Drawing.SystemColors.Control
        Me.lblText.Name = "lblText"
        Me.lblText.ReadOnly = True
        '
        'tblCSLookup
        '
        Me.tblCSLookup.AllowUserToAddRows = False
        Me.tblCSLookup.AllowUserToDeleteRows = False
        Me.tblCSLookup.AllowUserToOrderColumns = True
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.NullValue = Nothing
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblCSLookup.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.tblCSLookup, "tblCSLookup")
        Me.tblCSLookup.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.tblCSLookup.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tblCSLookup.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblCSLookup.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblCSLookup.DefaultCellStyle = DataGridViewCellStyle3
        Me.tblCSLookup.MultiSelect = False
        Me.tblCSLookup.Name = "tblCSLookup"
        Me.tblCSLookup.ReadOnly = True
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblCSLookup.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.tblCSLookup.RowHeadersVisible = False
        Me.tblCSLookup.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblCSLookup.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.tblCSLookup.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.tblCSLookup.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblCSLookup.RowTemplate.ReadOnly = True
        Me.tblCSLookup.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tblCSLookup.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.tblCSLookup.StandardTab = True
        '
        'CSLookup
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.CSPanel)
        Me.MaximizeBox = False
        Me.Name = "CSLookup"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.CSPanel.ResumeLayout(False)
        Me.CSPanel.PerformLayout()
        CType(Me.tblCSLookup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CSPanel As System.Windows.Forms.Panel
    Friend WithEvents tblCSLookup As System.Windows.Forms.DataGridView
    Friend WithEvents lblText As System.Windows.Forms.TextBox
    Friend WithEvents txtSchema As System.Windows.Forms.TextBox
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents txtNotes As System.Windows.Forms.RichTextBox
    Friend WithEvents txtFootNotes As System.Windows.Forms.RichTextBox
End Class
