<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AbstractPlusMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AbstractPlusMain))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.chkShowFieldMessages = New System.Windows.Forms.CheckBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.cboDisplayTypes = New System.Windows.Forms.ComboBox()
        Me.pnlAbstract = New System.Windows.Forms.Panel()
        Me.chkHeld = New System.Windows.Forms.CheckBox()
        Me.lblAbstractStatus = New System.Windows.Forms.Label()
        Me.cboAbstractSections = New System.Windows.Forms.ComboBox()
        Me.lblDisplayTypes = New System.Windows.Forms.Label()
        Me.lblAbsSections = New System.Windows.Forms.Label()
        Me.pnlText = New System.Windows.Forms.Panel()
        Me.mnuTextRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFieldContextHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEDITSInformation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFieldMsg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFieldValues = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFieldCS = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRunEDITS = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClearCSFields = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSections = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDisplay = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTextFields = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.AutoSaveTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.mnuTextRightClick.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        resources.ApplyResources(Me.SplitContainer1.Panel1, "SplitContainer1.Panel1")
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel1.Controls.Add(Me.chkShowFieldMessages)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnHelp)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cboDisplayTypes)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlAbstract)
        Me.SplitContainer1.Panel1.Controls.Add(Me.chkHeld)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblAbstractStatus)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cboAbstractSections)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDisplayTypes)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblAbsSections)
        Me.SplitContainer1.Panel1.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'SplitContainer1.Panel2
        '
        resources.ApplyResources(Me.SplitContainer1.Panel2, "SplitContainer1.Panel2")
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlText)
        Me.SplitContainer1.TabStop = False
        '
        'chkShowFieldMessages
        '
        resources.ApplyResources(Me.chkShowFieldMessages, "chkShowFieldMessages")
        Me.chkShowFieldMessages.BackColor = System.Drawing.Color.Transparent
        Me.chkShowFieldMessages.Name = "chkShowFieldMessages"
        Me.MainToolTip.SetToolTip(Me.chkShowFieldMessages, resources.GetString("chkShowFieldMessages.ToolTip"))
        Me.chkShowFieldMessages.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'cboDisplayTypes
        '
        resources.ApplyResources(Me.cboDisplayTypes, "cboDisplayTypes")
        Me.cboDisplayTypes.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboDisplayTypes.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboDisplayTypes.DropDownWidth = 350
        Me.cboDisplayTypes.FormattingEnabled = True
        Me.cboDisplayTypes.Name = "cboDisplayTypes"
        Me.MainToolTip.SetToolTip(Me.cboDisplayTypes, resources.GetString("cboDisplayTypes.ToolTip"))
        '
        'pnlAbstract
        '
        resources.ApplyResources(Me.pnlAbstract, "pnlAbstract")
        Me.pnlAbstract.BackColor = System.Drawing.Color.Transparent
        Me.pnlAbstract.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlAbstract.Name = "pnlAbstract"
        '
        'chkHeld
        '
        resources.ApplyResources(Me.chkHeld, "chkHeld")
        Me.chkHeld.BackColor = System.Drawing.Color.Transparent
        Me.chkHeld.Name = "chkHeld"
        Me.MainToolTip.SetToolTip(Me.chkHeld, resources.GetString("chkHeld.ToolTip"))
        Me.chkHeld.UseVisualStyleBackColor = True
        '
        'lblAbstractStatus
        '
        resources.ApplyResources(Me.lblAbstractStatus, "lblAbstractStatus")
        Me.lblAbstractStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblAbstractStatus.Name = "lblAbstractStatus"
        '
        'cboAbstractSections
        '
        resources.ApplyResources(Me.cboAbstractSections, "cboAbstractSections")
        Me.cboAbstractSections.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboAbstractSections.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboAbstractSections.DropDownHeight = 100
        Me.cboAbstractSections.DropDownWidth = 350
        Me.cboAbstractSections.FormattingEnabled = True
        Me.cboAbstractSections.Name = "cboAbstractSections"
        Me.MainToolTip.SetToolTip(Me.cboAbstractSections, resources.GetString("cboAbstractSections.ToolTip"))
        '
        'lblDisplayTypes
        '
        resources.ApplyResources(Me.lblDisplayTypes, "lblDisplayTypes")
        Me.lblDisplayTypes.BackColor = System.Drawing.Color.Transparent
        Me.lblDisplayTypes.Name = "lblDisplayTypes"
        '
        'lblAbsSections
        '
        resources.ApplyResources(Me.lblAbsSections, "lblAbsSections")
        Me.lblAbsSections.BackColor = System.Drawing.Color.Transparent
        Me.lblAbsSections.Name = "lblAbsSections"
        '
        'pnlText
        '
        resources.ApplyResources(Me.pnlText, "pnlText")
        Me.pnlText.BackColor = System.Drawing.Color.Transparent
        Me.pnlText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlText.Name = "pnlText"
        '
        'mnuTextRightClick
        '
        Me.mnuTextRightClick.AllowMerge = False
        Me.mnuTextRightClick.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.mnuTextRightClick, "mnuTextRightClick")
        Me.mnuTextRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUndo, Me.mnuCut, Me.mnuCopy, Me.mnuPaste, Me.mnuDelete, Me.mnuSelectAll, Me.ToolStripSeparator4, Me.mnuFieldContextHelp, Me.mnuEDITSInformation, Me.mnuFieldMsg, Me.mnuFieldValues, Me.mnuFieldCS, Me.mnuRunEDITS, Me.mnuClearCSFields, Me.ToolStripSeparator1, Me.mnuSections, Me.mnuDisplay, Me.mnuTextFields})
        Me.mnuTextRightClick.Name = "mnuTextRightClick"
        Me.mnuTextRightClick.ShowImageMargin = False
        '
        'mnuUndo
        '
        Me.mnuUndo.AutoToolTip = True
        Me.mnuUndo.BackColor = System.Drawing.Color.Transparent
        Me.mnuUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuUndo.Name = "mnuUndo"
        Me.mnuUndo.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuUndo, "mnuUndo")
        '
        'mnuCut
        '
        Me.mnuCut.BackColor = System.Drawing.Color.Transparent
        Me.mnuCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuCut.Name = "mnuCut"
        Me.mnuCut.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuCut, "mnuCut")
        '
        'mnuCopy
        '
        Me.mnuCopy.BackColor = System.Drawing.Color.Transparent
        Me.mnuCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuCopy, "mnuCopy")
        '
        'mnuPaste
        '
        Me.mnuPaste.BackColor = System.Drawing.Color.Transparent
        Me.mnuPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuPaste.Name = "mnuPaste"
        Me.mnuPaste.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuPaste, "mnuPaste")
        '
        'mnuDelete
        '
        Me.mnuDelete.BackColor = System.Drawing.Color.Transparent
        Me.mnuDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuDelete, "mnuDelete")
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.mnuSelectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuSelectAll.Name = "mnuSelectAll"
        Me.mnuSelectAll.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuSelectAll, "mnuSelectAll")
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'mnuFieldContextHelp
        '
        Me.mnuFieldContextHelp.BackColor = System.Drawing.Color.Transparent
        Me.mnuFieldContextHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuFieldContextHelp.Name = "mnuFieldContextHelp"
        Me.mnuFieldContextHelp.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuFieldContextHelp, "mnuFieldContextHelp")
        '
        'mnuEDITSInformation
        '
        Me.mnuEDITSInformation.BackColor = System.Drawing.Color.Transparent
        Me.mnuEDITSInformation.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.mnuEDITSInformation, "mnuEDITSInformation")
        Me.mnuEDITSInformation.Name = "mnuEDITSInformation"
        Me.mnuEDITSInformation.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        '
        'mnuFieldMsg
        '
        Me.mnuFieldMsg.BackColor = System.Drawing.Color.Transparent
        Me.mnuFieldMsg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuFieldMsg.Name = "mnuFieldMsg"
        Me.mnuFieldMsg.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuFieldMsg, "mnuFieldMsg")
        '
        'mnuFieldValues
        '
        Me.mnuFieldValues.BackColor = System.Drawing.Color.Transparent
        Me.mnuFieldValues.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuFieldValues.Name = "mnuFieldValues"
        Me.mnuFieldValues.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuFieldValues, "mnuFieldValues")
        '
        'mnuFieldCS
        '
        Me.mnuFieldCS.BackColor = System.Drawing.Color.Transparent
        Me.mnuFieldCS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuFieldCS.Name = "mnuFieldCS"
        Me.mnuFieldCS.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuFieldCS, "mnuFieldCS")
        '
        'mnuRunEDITS
        '
        Me.mnuRunEDITS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuRunEDITS.Name = "mnuRunEDITS"
        Me.mnuRunEDITS.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuRunEDITS, "mnuRunEDITS")
        '
        'mnuClearCSFields
        '
        Me.mnuClearCSFields.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuClearCSFields.Name = "mnuClearCSFields"
        Me.mnuClearCSFields.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuClearCSFields, "mnuClearCSFields")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'mnuSections
        '
        Me.mnuSections.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuSections.Name = "mnuSections"
        Me.mnuSections.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuSections, "mnuSections")
        '
        'mnuDisplay
        '
        Me.mnuDisplay.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuDisplay.Name = "mnuDisplay"
        Me.mnuDisplay.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuDisplay, "mnuDisplay")
        '
        'mnuTextFields
        '
        Me.mnuTextFields.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuTextFields.Name = "mnuTextFields"
        Me.mnuTextFields.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        resources.ApplyResources(Me.mnuTextFields, "mnuTextFields")
        '
        'MainToolTip
        '
        Me.MainToolTip.AutomaticDelay = 100
        Me.MainToolTip.AutoPopDelay = 5000
        Me.MainToolTip.InitialDelay = 100
        Me.MainToolTip.ReshowDelay = 10
        Me.MainToolTip.ShowAlways = True
        '
        'AbstractPlusMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.Controls.Add(Me.SplitContainer1)
        Me.HelpButton = True
        Me.Name = "AbstractPlusMain"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.mnuTextRightClick.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblAbstractStatus As System.Windows.Forms.Label
    Friend WithEvents lblDisplayTypes As System.Windows.Forms.Label
    Friend WithEvents lblAbsSections As System.Windows.Forms.Label
    Friend WithEvents chkHeld As CheckBox
    Friend WithEvents mnuTextRightClick As ContextMenuStrip
    Friend WithEvents mnuUndo As ToolStripMenuItem
    Friend WithEvents mnuCut As ToolStripMenuItem
    Friend WithEvents mnuCopy As ToolStripMenuItem
    Friend WithEvents mnuPaste As ToolStripMenuItem
    Friend WithEvents mnuDelete As ToolStripMenuItem
    Friend WithEvents mnuSelectAll As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents mnuFieldContextHelp As ToolStripMenuItem
    Friend WithEvents mnuEDITSInformation As ToolStripMenuItem
    Friend WithEvents MainToolTip As ToolTip
    Friend WithEvents mnuFieldMsg As ToolStripMenuItem
    Friend WithEvents mnuFieldValues As ToolStripMenuItem
    Friend WithEvents mnuFieldCS As ToolStripMenuItem
    Friend WithEvents pnlText As Panel
    Friend WithEvents cboDisplayTypes As ComboBox
    Friend WithEvents mnuRunEDITS As ToolStripMenuItem
    Friend WithEvents mnuSections As ToolStripMenuItem
    Friend WithEvents mnuDisplay As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents mnuTextFields As ToolStripMenuItem
    Friend WithEvents cboAbstractSections As ComboBox
    Friend WithEvents mnuClearCSFields As ToolStripMenuItem
    Friend WithEvents btnHelp As Button
    Friend WithEvents chkShowFieldMessages As CheckBox
    Friend WithEvents AutoSaveTimer As System.Windows.Forms.Timer
    Friend WithEvents pnlAbstract As Panel
End Class
