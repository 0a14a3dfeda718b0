<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MTypeRecordViewChangeDetail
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgvRecordChangeDetailLog = New System.Windows.Forms.DataGridView()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.cbShowAllChanges = New System.Windows.Forms.CheckBox()
        CType(Me.dgvRecordChangeDetailLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Record Change Log Detail"
        '
        'dgvRecordChangeDetailLog
        '
        Me.dgvRecordChangeDetailLog.AllowUserToAddRows = False
        Me.dgvRecordChangeDetailLog.AllowUserToDeleteRows = False
        Me.dgvRecordChangeDetailLog.AllowUserToOrderColumns = True
        Me.dgvRecordChangeDetailLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvRecordChangeDetailLog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRecordChangeDetailLog.Location = New System.Drawing.Point(21, 39)
        Me.dgvRecordChangeDetailLog.Name = "dgvRecordChangeDetailLog"
        Me.dgvRecordChangeDetailLog.RowHeadersVisible = False
        Me.dgvRecordChangeDetailLog.Size = New System.Drawing.Size(659, 498)
        Me.dgvRecordChangeDetailLog.TabIndex = 2
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(588, 557)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(92, 30)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'cbShowAllChanges
        '
        Me.cbShowAllChanges.AutoSize = True
        Me.cbShowAllChanges.Location = New System.Drawing.Point(177, 15)
        Me.cbShowAllChanges.Name = "cbShowAllChanges"
        Me.cbShowAllChanges.Size = New System.Drawing.Size(112, 17)
        Me.cbShowAllChanges.TabIndex = 5
        Me.cbShowAllChanges.Text = "Show All Changes"
        Me.cbShowAllChanges.UseVisualStyleBackColor = True
        '
        'ViewRecordChangeDetail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(701, 599)
        Me.Controls.Add(Me.cbShowAllChanges)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvRecordChangeDetailLog)
        Me.Name = "ViewRecordChangeDetail"
        Me.Text = "View Record Change Log Detail for selected M Type Record "
        CType(Me.dgvRecordChangeDetailLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgvRecordChangeDetailLog As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents cbShowAllChanges As System.Windows.Forms.CheckBox
End Class
