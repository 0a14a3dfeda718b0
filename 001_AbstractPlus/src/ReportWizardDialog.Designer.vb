<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportWizardDialog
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
        Me.StiWizard1 = New Stimulsoft.Controls.StiWizard()
        Me.StiWizardPage1 = New Stimulsoft.Controls.StiWizardPage()
        Me.StiWizardPage2 = New Stimulsoft.Controls.StiWizardPage()
        Me.StiWizardPage3 = New Stimulsoft.Controls.StiWizardPage()
        Me.StiWizardPage4 = New Stimulsoft.Controls.StiWizardPage()
        Me.StiWizardPage5 = New Stimulsoft.Controls.StiWizardPage()
        Me.StiWizardPage6 = New Stimulsoft.Controls.StiWizardPage()
        Me.StiWizard1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StiWizard1
        '
        Me.StiWizard1.ContentColor = System.Drawing.Color.Empty
        Me.StiWizard1.Controls.Add(Me.StiWizardPage1)
        Me.StiWizard1.Controls.Add(Me.StiWizardPage2)
        Me.StiWizard1.Controls.Add(Me.StiWizardPage3)
        Me.StiWizard1.Controls.Add(Me.StiWizardPage4)
        Me.StiWizard1.Controls.Add(Me.StiWizardPage5)
        Me.StiWizard1.Controls.Add(Me.StiWizardPage6)
        Me.StiWizard1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StiWizard1.HeaderBackgroundImage = Nothing
        Me.StiWizard1.HeaderColor = System.Drawing.Color.White
        Me.StiWizard1.HeaderDescriptionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.StiWizard1.HeaderTextColor = System.Drawing.Color.Empty
        Me.StiWizard1.HeaderTitleFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.StiWizard1.HelpButtonVisible = False
        Me.StiWizard1.Location = New System.Drawing.Point(0, 0)
        Me.StiWizard1.Name = "StiWizard1"
        Me.StiWizard1.Padding = New System.Windows.Forms.Padding(200, 66, 0, 50)
        Me.StiWizard1.ProgressTreeBackColor = System.Drawing.SystemColors.Desktop
        Me.StiWizard1.ProgressTreeBackgroundImage = Nothing
        Me.StiWizard1.ProgressTreeOneLevel = True
        Me.StiWizard1.ProgressTreeTextColor = System.Drawing.Color.Empty
        Me.StiWizard1.ShowHeaderImageAtRight = False
        Me.StiWizard1.ShowProgressLine = False
        Me.StiWizard1.Size = New System.Drawing.Size(787, 511)
        Me.StiWizard1.TabIndex = 6
        Me.StiWizard1.Text = "StiWizard1"
        Me.StiWizard1.TreeProgressFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'StiWizardPage1
        '
        Me.StiWizardPage1.Description = "Select Database Tables"
        Me.StiWizardPage1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StiWizardPage1.Location = New System.Drawing.Point(200, 66)
        Me.StiWizardPage1.Name = "StiWizardPage1"
        Me.StiWizardPage1.Padding = New System.Windows.Forms.Padding(2)
        Me.StiWizardPage1.Size = New System.Drawing.Size(587, 395)
        Me.StiWizardPage1.TabIndex = 1005
        Me.StiWizardPage1.Text = "TabulatorPage"
        Me.StiWizardPage1.Visible = False
        '
        'StiWizardPage2
        '
        Me.StiWizardPage2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StiWizardPage2.Location = New System.Drawing.Point(200, 66)
        Me.StiWizardPage2.Name = "StiWizardPage2"
        Me.StiWizardPage2.Padding = New System.Windows.Forms.Padding(2)
        Me.StiWizardPage2.Size = New System.Drawing.Size(587, 395)
        Me.StiWizardPage2.TabIndex = 1006
        Me.StiWizardPage2.Text = "TabulatorPage"
        Me.StiWizardPage2.Visible = False
        '
        'StiWizardPage3
        '
        Me.StiWizardPage3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StiWizardPage3.Location = New System.Drawing.Point(200, 66)
        Me.StiWizardPage3.Name = "StiWizardPage3"
        Me.StiWizardPage3.Padding = New System.Windows.Forms.Padding(2)
        Me.StiWizardPage3.Size = New System.Drawing.Size(587, 395)
        Me.StiWizardPage3.TabIndex = 1007
        Me.StiWizardPage3.Text = "TabulatorPage"
        Me.StiWizardPage3.Visible = False
        '
        'StiWizardPage4
        '
        Me.StiWizardPage4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StiWizardPage4.Location = New System.Drawing.Point(200, 66)
        Me.StiWizardPage4.Name = "StiWizardPage4"
        Me.StiWizardPage4.Padding = New System.Windows.Forms.Padding(2)
        Me.StiWizardPage4.Size = New System.Drawing.Size(587, 395)
        Me.StiWizardPage4.TabIndex = 1008
        Me.StiWizardPage4.Text = "TabulatorPage"
        Me.StiWizardPage4.Visible = False
        '
        'StiWizardPage5
        '
        Me.StiWizardPage5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StiWizardPage5.Location = New System.Drawing.Point(200, 66)
        Me.StiWizardPage5.Name = "StiWizardPage5"
        Me.StiWizardPage5.Padding = New System.Windows.Forms.Padding(2)
        Me.StiWizardPage5.Size = New System.Drawing.Size(587, 395)
        Me.StiWizardPage5.TabIndex = 1009
        Me.StiWizardPage5.Text = "TabulatorPage"
        Me.StiWizardPage5.Visible = False
        '
        'StiWizardPage6
        '
        Me.StiWizardPage6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StiWizardPage6.Location = New System.Drawing.Point(200, 66)
        Me.StiWizardPage6.Name = "StiWizardPage6"
        Me.StiWizardPage6.Padding = New System.Windows.Forms.Padding(2)
        Me.StiWizardPage6.Size = New System.Drawing.Size(587, 395)
        Me.StiWizardPage6.TabIndex = 1010
        Me.StiWizardPage6.Text = "TabulatorPage"
        Me.StiWizardPage6.Visible = False
        '
        'ReportWizardDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(787, 511)
        Me.Controls.Add(Me.StiWizard1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ReportWizardDialog"
        Me.Text = "ReportWizardDialog"
        Me.StiWizard1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents StiWizard1 As Stimulsoft.Controls.StiWizard
    Friend WithEvents StiWizardPage1 As Stimulsoft.Controls.StiWizardPage
    Friend WithEvents StiWizardPage2 As Stimulsoft.Controls.StiWizardPage
    Friend WithEvents StiWizardPage3 As Stimulsoft.Controls.StiWizardPage
    Friend WithEvents StiWizardPage4 As Stimulsoft.Controls.StiWizardPage
    Friend WithEvents StiWizardPage5 As Stimulsoft.Controls.StiWizardPage
    Friend WithEvents StiWizardPage6 As Stimulsoft.Controls.StiWizardPage
End Class
