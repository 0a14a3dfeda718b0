<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LocateHemeDB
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LocateHemeDB))
        Me.lnkHemeDB = New System.Windows.Forms.LinkLabel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.grpDir = New System.Windows.Forms.GroupBox()
        Me.btnFileSearch = New System.Windows.Forms.Button()
        Me.txtAppPath = New System.Windows.Forms.TextBox()
        Me.lblMain = New System.Windows.Forms.Label()
        Me.lblLinkMsg = New System.Windows.Forms.Label()
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.grpDir.SuspendLayout()
        Me.SuspendLayout()
        '
        'lnkHemeDB
        '
        Me.lnkHemeDB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkHemeDB.BackColor = System.Drawing.Color.Transparent
        Me.lnkHemeDB.Location = New System.Drawing.Point(5, 245)
        Me.lnkHemeDB.Name = "lnkHemeDB"
        Me.lnkHemeDB.Size = New System.Drawing.Size(340, 20)
        Me.lnkHemeDB.TabIndex = 0
        Me.lnkHemeDB.TabStop = True
        Me.lnkHemeDB.Text = " http://seer.cancer.gov/tools/heme/index.html"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Image = My.Resources.Resources.accept
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(159, 270)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 30)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = My.Resources.Resources.door
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(255, 270)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 30)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'grpDir
        '
        Me.grpDir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpDir.BackColor = System.Drawing.Color.Transparent
        Me.grpDir.Controls.Add(Me.btnFileSearch)
        Me.grpDir.Controls.Add(Me.txtAppPath)
        Me.grpDir.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDir.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpDir.Location = New System.Drawing.Point(5, 120)
        Me.grpDir.Name = "grpDir"
        Me.grpDir.Size = New System.Drawing.Size(340, 55)
        Me.grpDir.TabIndex = 6
        Me.grpDir.TabStop = False
        '
        'btnFileSearch
        '
        Me.btnFileSearch.Image = My.Resources.Resources.folder_explore
        Me.btnFileSearch.Location = New System.Drawing.Point(303, 15)
        Me.btnFileSearch.Name = "btnFileSearch"
        Me.btnFileSearch.Size = New System.Drawing.Size(30, 30)
        Me.btnFileSearch.TabIndex = 6
        Me.btnFileSearch.UseVisualStyleBackColor = True
        '
        'txtAppPath
        '
        Me.txtAppPath.Location = New System.Drawing.Point(5, 20)
        Me.txtAppPath.Name = "txtAppPath"
        Me.txtAppPath.ReadOnly = True
        Me.txtAppPath.Size = New System.Drawing.Size(290, 21)
        Me.txtAppPath.TabIndex = 7
        '
        'lblMain
        '
        Me.lblMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMain.Location = New System.Drawing.Point(5, 5)
        Me.lblMain.Name = "lblMain"
        Me.lblMain.Size = New System.Drawing.Size(340, 110)
        Me.lblMain.TabIndex = 7
        Me.lblMain.Text = resources.GetString("lblMain.Text")
        '
        'lblLinkMsg
        '
        Me.lblLinkMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLinkMsg.Location = New System.Drawing.Point(5, 180)
        Me.lblLinkMsg.Name = "lblLinkMsg"
        Me.lblLinkMsg.Size = New System.Drawing.Size(340, 60)
        Me.lblLinkMsg.TabIndex = 8
        Me.lblLinkMsg.Text = resources.GetString("lblLinkMsg.Text")
        '
        'FolderDialog
        '
        Me.FolderDialog.SelectedPath = "C:\Program Files"
        Me.FolderDialog.ShowNewFolderButton = False
        '
        'LocateHemeDB
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(350, 309)
        Me.Controls.Add(Me.lblLinkMsg)
        Me.Controls.Add(Me.lblMain)
        Me.Controls.Add(Me.grpDir)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lnkHemeDB)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LocateHemeDB"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Locate SEER Hematopoietic DB Application"
        Me.grpDir.ResumeLayout(False)
        Me.grpDir.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lnkHemeDB As System.Windows.Forms.LinkLabel
    Friend WithEvents btnOK As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents grpDir As GroupBox
    Friend WithEvents txtAppPath As TextBox
    Friend WithEvents btnFileSearch As Button
    Friend WithEvents lblMain As Label
    Friend WithEvents lblLinkMsg As Label
    Friend WithEvents FolderDialog As FolderBrowserDialog
End Class
