<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PDFViewer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PDFViewer))
        Me.pdfFileContent = New AxAcroPDFLib.AxAcroPDF()
        CType(Me.pdfFileContent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pdfFileContent
        '
        Me.pdfFileContent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pdfFileContent.Enabled = True
        Me.pdfFileContent.Location = New System.Drawing.Point(12, 12)
        Me.pdfFileContent.Name = "pdfFileContent"
        Me.pdfFileContent.OcxState = CType(resources.GetObject("pdfFileContent.OcxState"), System.Windows.Forms.AxHost.State)
        Me.pdfFileContent.Size = New System.Drawing.Size(517, 678)
        Me.pdfFileContent.TabIndex = 0
        '
        'PDFViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(541, 702)
        Me.Controls.Add(Me.pdfFileContent)
        Me.Name = "PDFViewer"
        Me.Text = "PDF Viewer"
        CType(Me.pdfFileContent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pdfFileContent As AxAcroPDFLib.AxAcroPDF
End Class
