<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FieldProperties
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FieldProperties))
        Me.chkProtect = New System.Windows.Forms.CheckBox()
        Me.chkInvisible = New System.Windows.Forms.CheckBox()
        Me.lblDefaultlbl = New System.Windows.Forms.Label()
        Me.txtDefaultLbl = New System.Windows.Forms.TextBox()
        Me.lblDefaultVal = New System.Windows.Forms.Label()
        Me.txtFieldMessage = New System.Windows.Forms.TextBox()
        Me.lblFieldMsg = New System.Windows.Forms.Label()
        Me.chkDefualtFieldMsg = New System.Windows.Forms.CheckBox()
        Me.txtDefaultMsg = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'chkProtect
        '
        resources.ApplyResources(Me.chkProtect, "chkProtect")
        Me.chkProtect.Name = "chkProtect"
        Me.chkProtect.UseVisualStyleBackColor = True
        '
        'chkInvisible
        '
        resources.ApplyResources(Me.chkInvisible, "chkInvisible")
        Me.chkInvisible.Name = "chkInvisible"
        Me.chkInvisible.UseVisualStyleBackColor = True
        '
        'lblDefaultlbl
        '
        resources.ApplyResources(Me.lblDefaultlbl, "lblDefaultlbl")
        Me.lblDefaultlbl.Name = "lblDefaultlbl"
        '
        'txtDefaultLbl
        '
        resources.ApplyResources(Me.txtDefaultLbl, "txtDefaultLbl")
        Me.txtDefaultLbl.Name = "txtDefaultLbl"
        '
        'lblDefaultVal
        '
        resources.ApplyResources(Me.lblDefaultVal, "lblDefaultVal")
        Me.lblDefaultVal.Name = "lblDefaultVal"
        '
        'txtFieldMessage
        '
        Me.txtFieldMessage.AcceptsReturn = True
        Me.txtFieldMessage.AcceptsTab = True
        resources.ApplyResources(Me.txtFieldMessage, "txtFieldMessage")
        Me.txtFieldMessage.Name = "txtFieldMessage"
        '
        'lblFieldMsg
        '
        resources.ApplyResources(Me.lblFieldMsg, "lblFieldMsg")
        Me.lblFieldMsg.Name = "lblFieldMsg"
        '
        'chkDefualtFieldMsg
        '
        resources.ApplyResources(Me.chkDefualtFieldMsg, "chkDefualtFieldMsg")
        Me.chkDefualtFieldMsg.Name = "chkDefualtFieldMsg"
        Me.chkDefualtFieldMsg.UseVisualStyleBackColor = True
        '
        'txtDefaultMsg
        '
        Me.txtDefaultMsg.AcceptsReturn = True
        Me.txtDefaultMsg.AcceptsTab = True
        resources.ApplyResources(Me.txtDefaultMsg, "txtDefaultMsg")
        Me.txtDefaultMsg.Name = "txtDefaultMsg"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Image = My.Resources.accept
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Image = My.Resources.cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.BackgroundImage = My.Resources.Help32x32
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'FieldProperties
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtDefaultMsg)
        Me.Controls.Add(Me.chkDefualtFieldMsg)
        Me.Controls.Add(Me.txtFieldMessage)
        Me.Controls.Add(Me.lblFieldMsg)
        Me.Controls.Add(Me.lblDefaultVal)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtDefaultLbl)
        Me.Controls.Add(Me.lblDefaultlbl)
        Me.Controls.Add(Me.chkInvisible)
        Me.Controls.Add(Me.chkProtect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FieldProperties"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkProtect As System.Windows.Forms.CheckBox
    Friend WithEvents chkInvisible As System.Windows.Forms.CheckBox
    Friend WithEvents lblDefaultlbl As System.Windows.Forms.Label
    Friend WithEvents txtDefaultLbl As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblDefaultVal As System.Windows.Forms.Label
    Friend WithEvents txtFieldMessage As System.Windows.Forms.TextBox
    Friend WithEvents lblFieldMsg As System.Windows.Forms.Label
    Friend WithEvents chkDefualtFieldMsg As System.Windows.Forms.CheckBox
    Friend WithEvents txtDefaultMsg As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Button
End Class
