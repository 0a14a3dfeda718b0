<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportPreview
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportPreview))
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tbExport = New System.Windows.Forms.DataGridView()
        Me.fldAbsID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldAbstractor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldRepHosp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldAccNumHosp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldSeqNumHosp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldDateDx = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldDate1Contact = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldDateCreated = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldDateCompleted = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldDateOffLoaded = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.bntPrint = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        CType(Me.tbExport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbExport
        '
        Me.tbExport.AllowUserToAddRows = False
        Me.tbExport.AllowUserToDeleteRows = False
        Me.tbExport.AllowUserToOrderColumns = True
        Me.tbExport.AllowUserToResizeColumns = False
        Me.tbExport.AllowUserToResizeRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.tbExport.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        resources.ApplyResources(Me.tbExport, "tbExport")
        Me.tbExport.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.tbExport.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.tbExport.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tbExport.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Raised
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tbExport.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.tbExport.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.fldAbsID, Me.fldAbstractor, Me.fldRepHosp, Me.fldAccNumHosp, Me.fldSeqNumHosp, Me.fldName, Me.fldDateDx, Me.fldDate1Contact, Me.fldDateCreated, Me.fldDateCompleted, Me.fldDateOffLoaded})
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tbExport.DefaultCellStyle = DataGridViewCellStyle8
        Me.tbExport.MultiSelect = False
        Me.tbExport.Name = "tbExport"
        Me.tbExport.ReadOnly = True
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle24.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle24.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle24.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle24.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle24.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tbExport.RowHeadersDefaultCellStyle = DataGridViewCellStyle24
        Me.tbExport.RowHeadersVisible = False
        Me.tbExport.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.tbExport.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'fldAbsID
        '
        Me.fldAbsID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldAbsID.DataPropertyName = "AbsRefID"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldAbsID.DefaultCellStyle = DataGridViewCellStyle10
        resources.ApplyResources(Me.fldAbsID, "fldAbsID")
        Me.fldAbsID.Name = "fldAbsID"
        Me.fldAbsID.ReadOnly = True
        '
        'fldAbstractor
        '
        Me.fldAbstractor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldAbstractor.DataPropertyName = "Abstractor"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldAbstractor.DefaultCellStyle = DataGridViewCellStyle9
        resources.ApplyResources(Me.fldAbstractor, "fldAbstractor")
        Me.fldAbstractor.Name = "fldAbstractor"
        Me.fldAbstractor.ReadOnly = True
        '
        'fldRepHosp
        '
        Me.fldRepHosp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldRepHosp.DataPropertyName = "RepHosp"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldRepHosp.DefaultCellStyle = DataGridViewCellStyle14
        resources.ApplyResources(Me.fldRepHosp, "fldRepHosp")
        Me.fldRepHosp.Name = "fldRepHosp"
        Me.fldRepHosp.ReadOnly = True
        '
        'fldAccNumHosp
        '
        Me.fldAccNumHosp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldAccNumHosp.DataPropertyName = "AccNumHosp"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldAccNumHosp.DefaultCellStyle = DataGridViewCellStyle16
        resources.ApplyResources(Me.fldAccNumHosp, "fldAccNumHosp")
        Me.fldAccNumHosp.Name = "fldAccNumHosp"
        Me.fldAccNumHosp.ReadOnly = True
        '
        'fldSeqNumHosp
        '
        Me.fldSeqNumHosp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldSeqNumHosp.DataPropertyName = "SeqNumHosp"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.fldSeqNumHosp.DefaultCellStyle = DataGridViewCellStyle18
        resources.ApplyResources(Me.fldSeqNumHosp, "fldSeqNumHosp")
        Me.fldSeqNumHosp.Name = "fldSeqNumHosp"
        Me.fldSeqNumHosp.ReadOnly = True
        '
        'fldName
        '
        Me.fldName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldName.DataPropertyName = "NameX"
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle22.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.fldName.DefaultCellStyle = DataGridViewCellStyle22
        resources.ApplyResources(Me.fldName, "fldName")
        Me.fldName.Name = "fldName"
        Me.fldName.ReadOnly = True
        '
        'fldDateDx
        '
        Me.fldDateDx.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldDateDx.DataPropertyName = "DxDate"
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle25.NullValue = Nothing
        Me.fldDateDx.DefaultCellStyle = DataGridViewCellStyle25
        resources.ApplyResources(Me.fldDateDx, "fldDateDx")
        Me.fldDateDx.Name = "fldDateDx"
        Me.fldDateDx.ReadOnly = True
        '
        'fldDate1Contact
        '
        Me.fldDate1Contact.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldDate1Contact.DataPropertyName = "Date1stCont"
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldDate1Contact.DefaultCellStyle = DataGridViewCellStyle26
        resources.ApplyResources(Me.fldDate1Contact, "fldDate1Contact")
        Me.fldDate1Contact.Name = "fldDate1Contact"
        Me.fldDate1Contact.ReadOnly = True
        '
        'fldDateCreated
        '
        Me.fldDateCreated.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldDateCreated.DataPropertyName = "DateCreated"
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldDateCreated.DefaultCellStyle = DataGridViewCellStyle27
        resources.ApplyResources(Me.fldDateCreated, "fldDateCreated")
        Me.fldDateCreated.Name = "fldDateCreated"
        Me.fldDateCreated.ReadOnly = True
        '
        'fldDateCompleted
        '
        Me.fldDateCompleted.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldDateCompleted.DataPropertyName = "DtCaseComp"
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldDateCompleted.DefaultCellStyle = DataGridViewCellStyle28
        resources.ApplyResources(Me.fldDateCompleted, "fldDateCompleted")
        Me.fldDateCompleted.Name = "fldDateCompleted"
        Me.fldDateCompleted.ReadOnly = True
        '
        'fldDateOffLoaded
        '
        Me.fldDateOffLoaded.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldDateOffLoaded.DataPropertyName = "DateOffloaded"
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.fldDateOffLoaded.DefaultCellStyle = DataGridViewCellStyle29
        resources.ApplyResources(Me.fldDateOffLoaded, "fldDateOffLoaded")
        Me.fldDateOffLoaded.Name = "fldDateOffLoaded"
        Me.fldDateOffLoaded.ReadOnly = True
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Image = My.Resources.Resources.page_go
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Image = My.Resources.Resources.cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'bntPrint
        '
        resources.ApplyResources(Me.bntPrint, "bntPrint")
        Me.bntPrint.Image = My.Resources.Resources.printer
        Me.bntPrint.Name = "bntPrint"
        Me.bntPrint.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.BackgroundImage = My.Resources.Resources.Help32x32
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'ExportPreview
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.tbExport)
        Me.Controls.Add(Me.bntPrint)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MinimizeBox = False
        Me.Name = "ExportPreview"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        CType(Me.tbExport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents bntPrint As System.Windows.Forms.Button
    Friend WithEvents tbExport As System.Windows.Forms.DataGridView
    Friend WithEvents fldAbsID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldAbstractor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldRepHosp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldAccNumHosp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldSeqNumHosp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldDateDx As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldDate1Contact As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldDateCreated As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldDateCompleted As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldDateOffLoaded As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnHelp As System.Windows.Forms.Button
End Class
