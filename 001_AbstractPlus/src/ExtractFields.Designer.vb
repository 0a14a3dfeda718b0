<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExtractFields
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExtractFields))
        Me.lblDisplay = New System.Windows.Forms.Label()
        Me.lblAval = New System.Windows.Forms.Label()
        Me.lstFrom = New System.Windows.Forms.ListBox()
        Me.lblSeq = New System.Windows.Forms.Label()
        Me.lstTo = New System.Windows.Forms.ListBox()
        Me.lblSelected = New System.Windows.Forms.Label()
        Me.lstExtracts = New System.Windows.Forms.ListBox()
        Me.DTToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnLeft = New System.Windows.Forms.Button()
        Me.btnRight = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDisplay
        '
        resources.ApplyResources(Me.lblDisplay, "lblDisplay")
        Me.lblDisplay.Name = "lblDisplay"
        '
        'lblAval
        '
        resources.ApplyResources(Me.lblAval, "lblAval")
        Me.lblAval.Name = "lblAval"
        '
        'lstFrom
        '
        resources.ApplyResources(Me.lstFrom, "lstFrom")
        Me.lstFrom.FormattingEnabled = True
        Me.lstFrom.Name = "lstFrom"
        Me.lstFrom.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'lblSeq
        '
        resources.ApplyResources(Me.lblSeq, "lblSeq")
        Me.lblSeq.MaximumSize = New System.Drawing.Size(17, 0)
        Me.lblSeq.Name = "lblSeq"
        '
        'lstTo
        '
        resources.ApplyResources(Me.lstTo, "lstTo")
        Me.lstTo.FormattingEnabled = True
        Me.lstTo.Name = "lstTo"
        Me.lstTo.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'lblSelected
        '
        resources.ApplyResources(Me.lblSelected, "lblSelected")
        Me.lblSelected.Name = "lblSelected"
        '
        'lstExtracts
        '
        Me.lstExtracts.FormattingEnabled = True
        resources.ApplyResources(Me.lstExtracts, "lstExtracts")
        Me.lstExtracts.Name = "lstExtracts"
        '
        'DTToolTips
        '
        Me.DTToolTips.AutomaticDelay = 100
        Me.DTToolTips.AutoPopDelay = 15000
        Me.DTToolTips.InitialDelay = 100
        Me.DTToolTips.IsBalloon = True
        Me.DTToolTips.ReshowDelay = 5
        Me.DTToolTips.ShowAlways = True
        Me.DTToolTips.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = My.Resources.Resources.door
        Me.btnClose.Name = "btnClose"
        Me.DTToolTips.SetToolTip(Me.btnClose, resources.GetString("btnClose.ToolTip"))
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSaveAs
        '
        resources.ApplyResources(Me.btnSaveAs, "btnSaveAs")
        Me.btnSaveAs.Image = My.Resources.Resources.save_as
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.DTToolTips.SetToolTip(Me.btnSaveAs, resources.GetString("btnSaveAs.ToolTip"))
        Me.btnSaveAs.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        resources.ApplyResources(Me.btnClear, "btnClear")
        Me.btnClear.Image = My.Resources.Resources.cross
        Me.btnClear.Name = "btnClear"
        Me.DTToolTips.SetToolTip(Me.btnClear, resources.GetString("btnClear.ToolTip"))
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnLeft
        '
        resources.ApplyResources(Me.btnLeft, "btnLeft")
        Me.btnLeft.Image = My.Resources.Resources.arrow_left
        Me.btnLeft.Name = "btnLeft"
        Me.DTToolTips.SetToolTip(Me.btnLeft, resources.GetString("btnLeft.ToolTip"))
        Me.btnLeft.UseVisualStyleBackColor = True
        '
        'btnRight
        '
        resources.ApplyResources(Me.btnRight, "btnRight")
        Me.btnRight.Image = My.Resources.Resources.arrow_right
        Me.btnRight.Name = "btnRight"
        Me.DTToolTips.SetToolTip(Me.btnRight, resources.GetString("btnRight.ToolTip"))
        Me.btnRight.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        resources.ApplyResources(Me.btnDown, "btnDown")
        Me.btnDown.Image = My.Resources.Resources.arrow_down
        Me.btnDown.Name = "btnDown"
        Me.DTToolTips.SetToolTip(Me.btnDown, resources.GetString("btnDown.ToolTip"))
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        resources.ApplyResources(Me.btnUp, "btnUp")
        Me.btnUp.Image = My.Resources.Resources.arrow_up
        Me.btnUp.Name = "btnUp"
        Me.DTToolTips.SetToolTip(Me.btnUp, resources.GetString("btnUp.ToolTip"))
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'ExtractFields
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.btnSaveAs)
        Me.Controls.Add(Me.lstExtracts)
        Me.Controls.Add(Me.lblDisplay)
        Me.Controls.Add(Me.lblAval)
        Me.Controls.Add(Me.lstFrom)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblSeq)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnLeft)
        Me.Controls.Add(Me.btnRight)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.lstTo)
        Me.Controls.Add(Me.lblSelected)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExtractFields"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblDisplay As System.Windows.Forms.Label
    Friend WithEvents lblAval As System.Windows.Forms.Label
    Friend WithEvents lstFrom As System.Windows.Forms.ListBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblSeq As Label
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnLeft As System.Windows.Forms.Button
    Friend WithEvents btnRight As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents lstTo As System.Windows.Forms.ListBox
    Friend WithEvents lblSelected As Label
    Friend WithEvents lstExtracts As System.Windows.Forms.ListBox
    Friend WithEvents btnSaveAs As Button
    Friend WithEvents DTToolTips As ToolTip
End Class
