<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EditUsers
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditUsers))
        Me.grpUser = New System.Windows.Forms.GroupBox()
        Me.txtInitals = New System.Windows.Forms.TextBox()
        Me.lblInitalsExample = New System.Windows.Forms.Label()
        Me.lblInitials = New System.Windows.Forms.Label()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.lblUserIDSample = New System.Windows.Forms.Label()
        Me.lblUserID = New System.Windows.Forms.Label()
        Me.lblUserExample = New System.Windows.Forms.Label()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.lstUsers = New System.Windows.Forms.ListBox()
        Me.lblCurrUser = New System.Windows.Forms.Label()
        Me.txtCurrentUser = New System.Windows.Forms.TextBox()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.btnResetPassword = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnChangeCurUser = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.grpUser.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpUser
        '
        resources.ApplyResources(Me.grpUser, "grpUser")
        Me.grpUser.Controls.Add(Me.txtInitals)
        Me.grpUser.Controls.Add(Me.lblInitalsExample)
        Me.grpUser.Controls.Add(Me.lblInitials)
        Me.grpUser.Controls.Add(Me.txtUserID)
        Me.grpUser.Controls.Add(Me.txtUser)
        Me.grpUser.Controls.Add(Me.lblUserIDSample)
        Me.grpUser.Controls.Add(Me.lblUserID)
        Me.grpUser.Controls.Add(Me.lblUserExample)
        Me.grpUser.Controls.Add(Me.lblUser)
        Me.grpUser.Name = "grpUser"
        Me.grpUser.TabStop = False
        '
        'txtInitals
        '
        Me.txtInitals.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        resources.ApplyResources(Me.txtInitals, "txtInitals")
        Me.txtInitals.Name = "txtInitals"
        '
        'lblInitalsExample
        '
        resources.ApplyResources(Me.lblInitalsExample, "lblInitalsExample")
        Me.lblInitalsExample.BackColor = System.Drawing.SystemColors.Control
        Me.lblInitalsExample.Name = "lblInitalsExample"
        '
        'lblInitials
        '
        resources.ApplyResources(Me.lblInitials, "lblInitials")
        Me.lblInitials.Name = "lblInitials"
        '
        'txtUserID
        '
        Me.txtUserID.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        resources.ApplyResources(Me.txtUserID, "txtUserID")
        Me.txtUserID.Name = "txtUserID"
        '
        'txtUser
        '
        Me.txtUser.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        resources.ApplyResources(Me.txtUser, "txtUser")
        Me.txtUser.Name = "txtUser"
        '
        'lblUserIDSample
        '
        Me.lblUserIDSample.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblUserIDSample, "lblUserIDSample")
        Me.lblUserIDSample.Name = "lblUserIDSample"
        '
        'lblUserID
        '
        resources.ApplyResources(Me.lblUserID, "lblUserID")
        Me.lblUserID.Name = "lblUserID"
        '
        'lblUserExample
        '
        Me.lblUserExample.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblUserExample, "lblUserExample")
        Me.lblUserExample.Name = "lblUserExample"
        '
        'lblUser
        '
        resources.ApplyResources(Me.lblUser, "lblUser")
        Me.lblUser.Name = "lblUser"
        '
        'lstUsers
        '
        Me.lstUsers.FormattingEnabled = True
        resources.ApplyResources(Me.lstUsers, "lstUsers")
        Me.lstUsers.Name = "lstUsers"
        Me.lstUsers.Sorted = True
        '
        'lblCurrUser
        '
        resources.ApplyResources(Me.lblCurrUser, "lblCurrUser")
        Me.lblCurrUser.Name = "lblCurrUser"
        '
        'txtCurrentUser
        '
        resources.ApplyResources(Me.txtCurrentUser, "txtCurrentUser")
        Me.txtCurrentUser.BackColor = System.Drawing.SystemColors.Window
        Me.txtCurrentUser.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCurrentUser.Name = "txtCurrentUser"
        Me.txtCurrentUser.ReadOnly = True
        '
        'lblNote
        '
        resources.ApplyResources(Me.lblNote, "lblNote")
        Me.lblNote.ForeColor = System.Drawing.Color.Maroon
        Me.lblNote.Name = "lblNote"
        '
        'btnResetPassword
        '
        resources.ApplyResources(Me.btnResetPassword, "btnResetPassword")
        Me.btnResetPassword.BackColor = System.Drawing.Color.Transparent
        Me.btnResetPassword.Image = My.Resources.Resources.lock_edit
        Me.btnResetPassword.Name = "btnResetPassword"
        Me.btnResetPassword.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = My.Resources.Resources.door
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnChangeCurUser
        '
        resources.ApplyResources(Me.btnChangeCurUser, "btnChangeCurUser")
        Me.btnChangeCurUser.BackColor = System.Drawing.Color.Transparent
        Me.btnChangeCurUser.Image = My.Resources.Resources.user_go
        Me.btnChangeCurUser.Name = "btnChangeCurUser"
        Me.btnChangeCurUser.UseVisualStyleBackColor = False
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnHelp.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.BackColor = System.Drawing.Color.Transparent
        Me.btnDelete.Image = My.Resources.Resources.user_delete
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnAdd
        '
        resources.ApplyResources(Me.btnAdd, "btnAdd")
        Me.btnAdd.BackColor = System.Drawing.Color.Transparent
        Me.btnAdd.Image = My.Resources.Resources.user_add
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.UseVisualStyleBackColor = False
        '
        'EditUsers
        '
        Me.AcceptButton = Me.btnResetPassword
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.btnResetPassword)
        Me.Controls.Add(Me.txtCurrentUser)
        Me.Controls.Add(Me.lblCurrUser)
        Me.Controls.Add(Me.btnChangeCurUser)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lstUsers)
        Me.Controls.Add(Me.grpUser)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditUsers"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.grpUser.ResumeLayout(False)
        Me.grpUser.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpUser As System.Windows.Forms.GroupBox
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents lblUserIDSample As System.Windows.Forms.Label
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents lblUserExample As System.Windows.Forms.Label
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents lstUsers As System.Windows.Forms.ListBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnChangeCurUser As System.Windows.Forms.Button
    Friend WithEvents lblCurrUser As System.Windows.Forms.Label
    Friend WithEvents txtCurrentUser As System.Windows.Forms.TextBox
    Friend WithEvents btnResetPassword As System.Windows.Forms.Button
    Friend WithEvents txtInitals As System.Windows.Forms.TextBox
    Friend WithEvents lblInitalsExample As System.Windows.Forms.Label
    Friend WithEvents lblInitials As System.Windows.Forms.Label
    Friend WithEvents lblNote As System.Windows.Forms.Label
End Class
