<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MTypeRecordManageField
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lstSelectedDF = New System.Windows.Forms.ListBox()
        Me.lblSelectDF = New System.Windows.Forms.Label()
        Me.lblAvalDF = New System.Windows.Forms.Label()
        Me.btnClearDF = New System.Windows.Forms.Button()
        Me.btnLeftDF = New System.Windows.Forms.Button()
        Me.lstAvailableDF = New System.Windows.Forms.ListBox()
        Me.btnRightDF = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstSelectedDF)
        Me.GroupBox1.Controls.Add(Me.lblSelectDF)
        Me.GroupBox1.Controls.Add(Me.lblAvalDF)
        Me.GroupBox1.Controls.Add(Me.btnClearDF)
        Me.GroupBox1.Controls.Add(Me.btnLeftDF)
        Me.GroupBox1.Controls.Add(Me.lstAvailableDF)
        Me.GroupBox1.Controls.Add(Me.btnRightDF)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(654, 417)
        Me.GroupBox1.TabIndex = 55
        Me.GroupBox1.TabStop = False
        '
        'lstSelectedDF
        '
        Me.lstSelectedDF.FormattingEnabled = True
        Me.lstSelectedDF.HorizontalScrollbar = True
        Me.lstSelectedDF.Location = New System.Drawing.Point(343, 60)
        Me.lstSelectedDF.Name = "lstSelectedDF"
        Me.lstSelectedDF.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSelectedDF.Size = New System.Drawing.Size(285, 329)
        Me.lstSelectedDF.TabIndex = 59
        '
        'lblSelectDF
        '
        Me.lblSelectDF.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSelectDF.Location = New System.Drawing.Point(340, 28)
        Me.lblSelectDF.Name = "lblSelectDF"
        Me.lblSelectDF.Size = New System.Drawing.Size(186, 19)
        Me.lblSelectDF.TabIndex = 60
        Me.lblSelectDF.Text = "Selected Fields for M-Type Record"
        Me.lblSelectDF.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAvalDF
        '
        Me.lblAvalDF.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAvalDF.Location = New System.Drawing.Point(18, 28)
        Me.lblAvalDF.Name = "lblAvalDF"
        Me.lblAvalDF.Size = New System.Drawing.Size(192, 19)
        Me.lblAvalDF.TabIndex = 56
        Me.lblAvalDF.Text = "Available Fields for Display Type:"
        Me.lblAvalDF.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnClearDF
        '
        Me.btnClearDF.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnClearDF.Image = My.Resources.Resources.cross
        Me.btnClearDF.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearDF.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClearDF.Location = New System.Drawing.Point(547, 24)
        Me.btnClearDF.Name = "btnClearDF"
        Me.btnClearDF.Size = New System.Drawing.Size(81, 30)
        Me.btnClearDF.TabIndex = 61
        Me.btnClearDF.Text = "Clear &List"
        Me.btnClearDF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearDF.UseVisualStyleBackColor = True
        '
        'btnLeftDF
        '
        Me.btnLeftDF.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnLeftDF.Image = My.Resources.Resources.arrow_left
        Me.btnLeftDF.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnLeftDF.Location = New System.Drawing.Point(291, 219)
        Me.btnLeftDF.Name = "btnLeftDF"
        Me.btnLeftDF.Size = New System.Drawing.Size(30, 30)
        Me.btnLeftDF.TabIndex = 58
        Me.btnLeftDF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnLeftDF.UseVisualStyleBackColor = True
        '
        'lstAvailableDF
        '
        Me.lstAvailableDF.FormattingEnabled = True
        Me.lstAvailableDF.Location = New System.Drawing.Point(21, 60)
        Me.lstAvailableDF.Name = "lstAvailableDF"
        Me.lstAvailableDF.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstAvailableDF.Size = New System.Drawing.Size(253, 329)
        Me.lstAvailableDF.Sorted = True
        Me.lstAvailableDF.TabIndex = 55
        '
        'btnRightDF
        '
        Me.btnRightDF.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnRightDF.Image = My.Resources.Resources.arrow_right
        Me.btnRightDF.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRightDF.Location = New System.Drawing.Point(291, 183)
        Me.btnRightDF.Name = "btnRightDF"
        Me.btnRightDF.Size = New System.Drawing.Size(30, 30)
        Me.btnRightDF.TabIndex = 57
        Me.btnRightDF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRightDF.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = My.Resources.Resources.door
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(576, 448)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 30)
        Me.btnClose.TabIndex = 65
        Me.btnClose.Text = "Clos&e"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnSave.Image = My.Resources.Resources.disk
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSave.Location = New System.Drawing.Point(462, 448)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(90, 30)
        Me.btnSave.TabIndex = 64
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'ManageMTypeRecordField
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(686, 496)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.MaximizeBox = False
        Me.Name = "ManageMTypeRecordField"
        Me.Text = "Manage M Type Record Fields"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lstSelectedDF As System.Windows.Forms.ListBox
    Friend WithEvents lblSelectDF As System.Windows.Forms.Label
    Friend WithEvents lblAvalDF As System.Windows.Forms.Label
    Friend WithEvents btnClearDF As System.Windows.Forms.Button
    Friend WithEvents btnLeftDF As System.Windows.Forms.Button
    Friend WithEvents lstAvailableDF As System.Windows.Forms.ListBox
    Friend WithEvents btnRightDF As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
End Class
