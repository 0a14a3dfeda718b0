<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginAS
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
      Me.txtDomain = New System.Windows.Forms.TextBox()
      Me.Label1 = New System.Windows.Forms.Label()
      Me.txtUserID = New System.Windows.Forms.TextBox()
      Me.lblPassword = New System.Windows.Forms.Label()
      Me.lblUsername = New System.Windows.Forms.Label()
      Me.Label2 = New System.Windows.Forms.Label()
      Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
      Me.txtPassword = New System.Windows.Forms.TextBox()
      Me.btnCancel = New System.Windows.Forms.Button()
      Me.btnOK = New System.Windows.Forms.Button()
      Me.SuspendLayout()
      '
      'txtDomain
      '
      Me.txtDomain.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
      Me.txtDomain.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
      Me.txtDomain.Location = New System.Drawing.Point(83, 105)
      Me.txtDomain.MaxLength = 10
      Me.txtDomain.Name = "txtDomain"
      Me.txtDomain.Size = New System.Drawing.Size(212, 20)
      Me.txtDomain.TabIndex = 29
      Me.ToolTips.SetToolTip(Me.txtDomain, "UserName is 5 - 10 Characters.")
      '
      'Label1
      '
      Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
      Me.Label1.Location = New System.Drawing.Point(24, 20)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(386, 15)
      Me.Label1.TabIndex = 34
      Me.Label1.Text = "Use the user id and password for the user who has privilege to write in the fold" &
    "er"
      Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'txtUserID
      '
      Me.txtUserID.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
      Me.txtUserID.Location = New System.Drawing.Point(83, 51)
      Me.txtUserID.MaxLength = 100
      Me.txtUserID.Name = "txtUserID"
      Me.txtUserID.Size = New System.Drawing.Size(212, 20)
      Me.txtUserID.TabIndex = 27
      Me.ToolTips.SetToolTip(Me.txtUserID, "UserName is 5 - 10 Characters.")
      '
      'lblPassword
      '
      Me.lblPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl
      Me.lblPassword.Location = New System.Drawing.Point(24, 79)
      Me.lblPassword.Name = "lblPassword"
      Me.lblPassword.Size = New System.Drawing.Size(53, 15)
      Me.lblPassword.TabIndex = 33
      Me.lblPassword.Text = "Password"
      Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'lblUsername
      '
      Me.lblUsername.ImeMode = System.Windows.Forms.ImeMode.NoControl
      Me.lblUsername.Location = New System.Drawing.Point(24, 55)
      Me.lblUsername.Name = "lblUsername"
      Me.lblUsername.Size = New System.Drawing.Size(66, 15)
      Me.lblUsername.TabIndex = 32
      Me.lblUsername.Text = "User ID"
      Me.lblUsername.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'Label2
      '
      Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
      Me.Label2.Location = New System.Drawing.Point(24, 105)
      Me.Label2.Name = "Label2"
      Me.Label2.Size = New System.Drawing.Size(53, 15)
      Me.Label2.TabIndex = 35
      Me.Label2.Text = "Domain"
      Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'ToolTips
      '
      Me.ToolTips.AutomaticDelay = 10
      Me.ToolTips.AutoPopDelay = 10000
      Me.ToolTips.InitialDelay = 10
      Me.ToolTips.ReshowDelay = 2
      Me.ToolTips.ShowAlways = True
      '
      'txtPassword
      '
      Me.txtPassword.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
      Me.txtPassword.Location = New System.Drawing.Point(83, 79)
      Me.txtPassword.MaxLength = 30
      Me.txtPassword.Name = "txtPassword"
      Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
      Me.txtPassword.Size = New System.Drawing.Size(212, 20)
      Me.txtPassword.TabIndex = 28
      Me.ToolTips.SetToolTip(Me.txtPassword, "Password is case sensitive." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Click OK to continue.")
      '
      'btnCancel
      '
      Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.btnCancel.Image = My.Resources.Resources.cancel
      Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
      Me.btnCancel.Location = New System.Drawing.Point(306, 97)
      Me.btnCancel.Name = "btnCancel"
      Me.btnCancel.Size = New System.Drawing.Size(90, 30)
      Me.btnCancel.TabIndex = 31
      Me.btnCancel.Text = "&Cancel"
      '
      'btnOK
      '
      Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
      Me.btnOK.Image = My.Resources.Resources.accept
      Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
      Me.btnOK.Location = New System.Drawing.Point(306, 47)
      Me.btnOK.Name = "btnOK"
      Me.btnOK.Size = New System.Drawing.Size(90, 30)
      Me.btnOK.TabIndex = 30
      Me.btnOK.Text = "&OK"
      '
      'LoginAS
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(435, 172)
      Me.Controls.Add(Me.txtDomain)
      Me.Controls.Add(Me.Label1)
      Me.Controls.Add(Me.txtUserID)
      Me.Controls.Add(Me.lblPassword)
      Me.Controls.Add(Me.lblUsername)
      Me.Controls.Add(Me.Label2)
      Me.Controls.Add(Me.btnCancel)
      Me.Controls.Add(Me.btnOK)
      Me.Controls.Add(Me.txtPassword)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "LoginAS"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "Login AS"
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub
   Friend WithEvents txtDomain As TextBox
   Friend WithEvents ToolTips As ToolTip
   Friend WithEvents Label1 As Label
   Friend WithEvents txtUserID As TextBox
   Friend WithEvents lblPassword As Label
   Friend WithEvents lblUsername As Label
   Friend WithEvents Label2 As Label
   Friend WithEvents txtPassword As TextBox
   Friend WithEvents btnCancel As Button
   Friend WithEvents btnOK As Button
End Class
