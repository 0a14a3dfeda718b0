<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OpenAuditDB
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OpenAuditDB))
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboFileName = New System.Windows.Forms.ComboBox()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.grpRecode = New System.Windows.Forms.GroupBox()
        Me.rbCCR = New System.Windows.Forms.RadioButton()
        Me.rbFacility = New System.Windows.Forms.RadioButton()
        Me.lblCCR = New System.Windows.Forms.Label()
        Me.txtCCR = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.grpRecode.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboFileName)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'cboFileName
        '
        Me.cboFileName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFileName.FormattingEnabled = True
        resources.ApplyResources(Me.cboFileName, "cboFileName")
        Me.cboFileName.Name = "cboFileName"
        Me.cboFileName.Sorted = True
        '
        'btnOpen
        '
        resources.ApplyResources(Me.btnOpen, "btnOpen")
        Me.btnOpen.Image = My.Resources.database_go
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = My.Resources.door
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.BackgroundImage = My.Resources.Help32x32
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'grpRecode
        '
        Me.grpRecode.Controls.Add(Me.rbCCR)
        Me.grpRecode.Controls.Add(Me.rbFacility)
        Me.grpRecode.Controls.Add(Me.lblCCR)
        Me.grpRecode.Controls.Add(Me.txtCCR)
        resources.ApplyResources(Me.grpRecode, "grpRecode")
        Me.grpRecode.Name = "grpRecode"
        Me.grpRecode.TabStop = False
        '
        'rbCCR
        '
        resources.ApplyResources(Me.rbCCR, "rbCCR")
        Me.rbCCR.Name = "rbCCR"
        Me.rbCCR.UseVisualStyleBackColor = True
        '
        'rbFacility
        '
        resources.ApplyResources(Me.rbFacility, "rbFacility")
        Me.rbFacility.Checked = True
        Me.rbFacility.Name = "rbFacility"
        Me.rbFacility.TabStop = True
        Me.rbFacility.UseVisualStyleBackColor = True
        '
        'lblCCR
        '
        resources.ApplyResources(Me.lblCCR, "lblCCR")
        Me.lblCCR.Name = "lblCCR"
        '
        'txtCCR
        '
        resources.ApplyResources(Me.txtCCR, "txtCCR")
        Me.txtCCR.Name = "txtCCR"
        '
        'OpenAuditDB
        '
        Me.AcceptButton = Me.btnOpen
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.grpRecode)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOpen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OpenAuditDB"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.GroupBox1.ResumeLayout(False)
        Me.grpRecode.ResumeLayout(False)
        Me.grpRecode.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cboFileName As System.Windows.Forms.ComboBox
    Friend WithEvents grpRecode As System.Windows.Forms.GroupBox
    Friend WithEvents lblCCR As System.Windows.Forms.Label
    Friend WithEvents txtCCR As System.Windows.Forms.TextBox
    Friend WithEvents rbCCR As System.Windows.Forms.RadioButton
    Friend WithEvents rbFacility As System.Windows.Forms.RadioButton
End Class
