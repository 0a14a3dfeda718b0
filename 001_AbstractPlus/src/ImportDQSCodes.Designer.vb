<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportDQSCodes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportDQSCodes))
        Me.txtCurRecNo = New System.Windows.Forms.TextBox()
        Me.txtCrLf = New System.Windows.Forms.TextBox()
        Me.txtTotalRec = New System.Windows.Forms.TextBox()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.lblCrLf = New System.Windows.Forms.Label()
        Me.lblCurRecNo = New System.Windows.Forms.Label()
        Me.lblTotRec = New System.Windows.Forms.Label()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.OpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.rbAppend = New System.Windows.Forms.RadioButton()
        Me.rbReplace = New System.Windows.Forms.RadioButton()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtCurRecNo
        '
        Me.txtCurRecNo.BackColor = System.Drawing.SystemColors.ControlDark
        resources.ApplyResources(Me.txtCurRecNo, "txtCurRecNo")
        Me.txtCurRecNo.Name = "txtCurRecNo"
        Me.txtCurRecNo.ReadOnly = True
        '
        'txtCrLf
        '
        Me.txtCrLf.BackColor = System.Drawing.SystemColors.ControlDark
        resources.ApplyResources(Me.txtCrLf, "txtCrLf")
        Me.txtCrLf.Name = "txtCrLf"
        Me.txtCrLf.ReadOnly = True
        '
        'txtTotalRec
        '
        Me.txtTotalRec.BackColor = System.Drawing.SystemColors.ControlDark
        resources.ApplyResources(Me.txtTotalRec, "txtTotalRec")
        Me.txtTotalRec.Name = "txtTotalRec"
        Me.txtTotalRec.ReadOnly = True
        '
        'txtFileName
        '
        resources.ApplyResources(Me.txtFileName, "txtFileName")
        Me.txtFileName.Name = "txtFileName"
        '
        'lblCrLf
        '
        resources.ApplyResources(Me.lblCrLf, "lblCrLf")
        Me.lblCrLf.Name = "lblCrLf"
        '
        'lblCurRecNo
        '
        resources.ApplyResources(Me.lblCurRecNo, "lblCurRecNo")
        Me.lblCurRecNo.Name = "lblCurRecNo"
        '
        'lblTotRec
        '
        resources.ApplyResources(Me.lblTotRec, "lblTotRec")
        Me.lblTotRec.Name = "lblTotRec"
        '
        'lblFileName
        '
        resources.ApplyResources(Me.lblFileName, "lblFileName")
        Me.lblFileName.Name = "lblFileName"
        '
        'lblWarning
        '
        resources.ApplyResources(Me.lblWarning, "lblWarning")
        Me.lblWarning.Name = "lblWarning"
        '
        'OpenDialog
        '
        Me.OpenDialog.FileName = "*.dat"
        Me.OpenDialog.InitialDirectory = """C:\RegPlus\AbstractPlus\Data"""
        resources.ApplyResources(Me.OpenDialog, "OpenDialog")
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'LineShape1
        '
        resources.ApplyResources(Me.LineShape1, "LineShape1")
        Me.LineShape1.Name = "LineShape1"
        '
        'ShapeContainer1
        '
        resources.ApplyResources(Me.ShapeContainer1, "ShapeContainer1")
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer1.TabStop = False
        '
        'rbAppend
        '
        resources.ApplyResources(Me.rbAppend, "rbAppend")
        Me.rbAppend.Checked = True
        Me.rbAppend.Name = "rbAppend"
        Me.rbAppend.TabStop = True
        Me.rbAppend.UseVisualStyleBackColor = True
        '
        'rbReplace
        '
        resources.ApplyResources(Me.rbReplace, "rbReplace")
        Me.rbReplace.Name = "rbReplace"
        Me.rbReplace.UseVisualStyleBackColor = True
        '
        'btnSelect
        '
        resources.ApplyResources(Me.btnSelect, "btnSelect")
        Me.btnSelect.Image = My.Resources.Resources.folder_explore
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = My.Resources.Resources.door
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        resources.ApplyResources(Me.btnImport, "btnImport")
        Me.btnImport.Name = "btnImport"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'ImportDQSCodes
        '
        Me.AcceptButton = Me.btnSelect
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.rbAppend)
        Me.Controls.Add(Me.rbReplace)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtCurRecNo)
        Me.Controls.Add(Me.txtCrLf)
        Me.Controls.Add(Me.txtTotalRec)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.lblCrLf)
        Me.Controls.Add(Me.lblCurRecNo)
        Me.Controls.Add(Me.lblTotRec)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportDQSCodes"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtCurRecNo As System.Windows.Forms.TextBox
    Friend WithEvents txtCrLf As System.Windows.Forms.TextBox
    Friend WithEvents txtTotalRec As System.Windows.Forms.TextBox
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents lblCrLf As System.Windows.Forms.Label
    Friend WithEvents lblCurRecNo As System.Windows.Forms.Label
    Friend WithEvents lblTotRec As System.Windows.Forms.Label
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents OpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbAppend As System.Windows.Forms.RadioButton
    Friend WithEvents rbReplace As System.Windows.Forms.RadioButton
    Private WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Private WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer

End Class
