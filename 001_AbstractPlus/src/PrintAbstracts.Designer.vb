<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintAbstracts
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintAbstracts))
        Me.chkAllAbstracts = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.dtToOffload = New System.Windows.Forms.DateTimePicker()
        Me.dtFromOffLoad = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.txtAbstractID = New System.Windows.Forms.TextBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.txtAbstractor = New System.Windows.Forms.TextBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txtHosp = New System.Windows.Forms.TextBox()
        Me.chkPrevious = New System.Windows.Forms.CheckBox()
        Me.chkbyDateCreated = New System.Windows.Forms.CheckBox()
        Me.chkExportonlyunexported = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.dtToCreate = New System.Windows.Forms.DateTimePicker()
        Me.dtFromCreate = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.cboProjects = New System.Windows.Forms.ComboBox()
        Me.chkbyAbstractID = New System.Windows.Forms.CheckBox()
        Me.chkbyAbstractor = New System.Windows.Forms.CheckBox()
        Me.chkbyHosp = New System.Windows.Forms.CheckBox()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkAllAbstracts
        '
        resources.ApplyResources(Me.chkAllAbstracts, "chkAllAbstracts")
        Me.chkAllAbstracts.Name = "chkAllAbstracts"
        Me.chkAllAbstracts.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.dtToOffload)
        Me.GroupBox2.Controls.Add(Me.dtFromOffLoad)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'dtToOffload
        '
        resources.ApplyResources(Me.dtToOffload, "dtToOffload")
        Me.dtToOffload.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtToOffload.Name = "dtToOffload"
        '
        'dtFromOffLoad
        '
        resources.ApplyResources(Me.dtFromOffLoad, "dtFromOffLoad")
        Me.dtFromOffLoad.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtFromOffLoad.Name = "dtFromOffLoad"
        Me.dtFromOffLoad.Value = New Date(2010, 2, 22, 0, 0, 0, 0)
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.chkAllAbstracts)
        Me.GroupBox1.Controls.Add(Me.GroupBox9)
        Me.GroupBox1.Controls.Add(Me.GroupBox7)
        Me.GroupBox1.Controls.Add(Me.GroupBox6)
        Me.GroupBox1.Controls.Add(Me.chkPrevious)
        Me.GroupBox1.Controls.Add(Me.chkbyDateCreated)
        Me.GroupBox1.Controls.Add(Me.chkExportonlyunexported)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'GroupBox9
        '
        resources.ApplyResources(Me.GroupBox9, "GroupBox9")
        Me.GroupBox9.Controls.Add(Me.txtAbstractID)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.TabStop = False
        '
        'txtAbstractID
        '
        resources.ApplyResources(Me.txtAbstractID, "txtAbstractID")
        Me.txtAbstractID.Name = "txtAbstractID"
        '
        'GroupBox7
        '
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Controls.Add(Me.txtAbstractor)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        '
        'txtAbstractor
        '
        resources.ApplyResources(Me.txtAbstractor, "txtAbstractor")
        Me.txtAbstractor.Name = "txtAbstractor"
        '
        'GroupBox6
        '
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Controls.Add(Me.txtHosp)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'txtHosp
        '
        resources.ApplyResources(Me.txtHosp, "txtHosp")
        Me.txtHosp.Name = "txtHosp"
        '
        'chkPrevious
        '
        resources.ApplyResources(Me.chkPrevious, "chkPrevious")
        Me.chkPrevious.Name = "chkPrevious"
        Me.chkPrevious.UseVisualStyleBackColor = True
        '
        'chkbyDateCreated
        '
        resources.ApplyResources(Me.chkbyDateCreated, "chkbyDateCreated")
        Me.chkbyDateCreated.Name = "chkbyDateCreated"
        Me.chkbyDateCreated.UseVisualStyleBackColor = True
        '
        'chkExportonlyunexported
        '
        resources.ApplyResources(Me.chkExportonlyunexported, "chkExportonlyunexported")
        Me.chkExportonlyunexported.Checked = True
        Me.chkExportonlyunexported.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExportonlyunexported.Name = "chkExportonlyunexported"
        Me.chkExportonlyunexported.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.dtToCreate)
        Me.GroupBox3.Controls.Add(Me.dtFromCreate)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'dtToCreate
        '
        resources.ApplyResources(Me.dtToCreate, "dtToCreate")
        Me.dtToCreate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtToCreate.Name = "dtToCreate"
        '
        'dtFromCreate
        '
        resources.ApplyResources(Me.dtFromCreate, "dtFromCreate")
        Me.dtFromCreate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtFromCreate.Name = "dtFromCreate"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'GroupBox8
        '
        resources.ApplyResources(Me.GroupBox8, "GroupBox8")
        Me.GroupBox8.Controls.Add(Me.cboProjects)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.TabStop = False
        '
        'cboProjects
        '
        Me.cboProjects.FormattingEnabled = True
        resources.ApplyResources(Me.cboProjects, "cboProjects")
        Me.cboProjects.Name = "cboProjects"
        '
        'chkbyAbstractID
        '
        resources.ApplyResources(Me.chkbyAbstractID, "chkbyAbstractID")
        Me.chkbyAbstractID.Name = "chkbyAbstractID"
        Me.chkbyAbstractID.UseVisualStyleBackColor = True
        '
        'chkbyAbstractor
        '
        resources.ApplyResources(Me.chkbyAbstractor, "chkbyAbstractor")
        Me.chkbyAbstractor.Name = "chkbyAbstractor"
        Me.chkbyAbstractor.UseVisualStyleBackColor = True
        '
        'chkbyHosp
        '
        resources.ApplyResources(Me.chkbyHosp, "chkbyHosp")
        Me.chkbyHosp.Name = "chkbyHosp"
        Me.chkbyHosp.UseVisualStyleBackColor = True
        '
        'btnSelect
        '
        resources.ApplyResources(Me.btnSelect, "btnSelect")
        Me.btnSelect.Image = My.Resources.accept
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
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
        'btnPrint
        '
        resources.ApplyResources(Me.btnPrint, "btnPrint")
        Me.btnPrint.Image = My.Resources.printer
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'PrintAbstracts
        '
        Me.AcceptButton = Me.btnSelect
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.chkbyAbstractID)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.chkbyAbstractor)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.chkbyHosp)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintAbstracts"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkAllAbstracts As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkbyAbstractID As System.Windows.Forms.CheckBox
    Friend WithEvents chkbyAbstractor As System.Windows.Forms.CheckBox
    Friend WithEvents chkbyHosp As System.Windows.Forms.CheckBox
    Friend WithEvents chkbyDateCreated As System.Windows.Forms.CheckBox
    Friend WithEvents chkExportonlyunexported As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkPrevious As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents txtAbstractID As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents cboProjects As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents txtAbstractor As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents txtHosp As System.Windows.Forms.TextBox
    Friend WithEvents dtToOffload As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtFromOffLoad As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtToCreate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtFromCreate As System.Windows.Forms.DateTimePicker
End Class
