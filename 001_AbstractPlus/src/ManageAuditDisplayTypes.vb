' Declares the controls, state fields and disposal of a Windows Forms dialog, as part of a partial
' class. Construction first runs the Editset field initializer and then builds the controls
' through InitializeComponent. Dispose frees the designer's component container before the base
' form releases its own resources. The private integer and boolean fields hold state for each form
' instance, shared by the class's members.
Imports AbstractPlus.EDITS50Wrapper
Imports System.Data.OleDb
Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ManageAuditDisplayTypes
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' Managed components are released only when disposing is True, meaning Dispose was
            ' called directly rather than from finalization. The null check covers a form whose
            ' designer never created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach event handlers to these fields. Assigning a different
    ''' control to a field moves its handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents btnEditSec As System.Windows.Forms.Button
    Friend WithEvents lstSectionDF As System.Windows.Forms.ListBox
    Friend WithEvents ManToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents btnHelpEO As System.Windows.Forms.Button
    Friend WithEvents btnHelpIE As System.Windows.Forms.Button
    Friend WithEvents chkAudit As System.Windows.Forms.CheckBox
    Friend WithEvents btnOther As System.Windows.Forms.Button
    Friend WithEvents btnComments As System.Windows.Forms.Button
    Friend WithEvents btnRecode As System.Windows.Forms.Button
    Friend WithEvents MDTImageList As System.Windows.Forms.ImageList
    Friend WithEvents btnRightDT As System.Windows.Forms.Button
    Friend WithEvents lblAvailableDT As System.Windows.Forms.Label
    Friend WithEvents lstAvailable As System.Windows.Forms.ListBox
    Friend WithEvents TabEConfig As System.Windows.Forms.TabPage
    Friend WithEvents grpCSCal As System.Windows.Forms.GroupBox
    Friend WithEvents chkAJCC As System.Windows.Forms.CheckBox
    Friend WithEvents chkSEER2000 As System.Windows.Forms.CheckBox
    Friend WithEvents chkSEER77 As System.Windows.Forms.CheckBox
    Friend WithEvents lblInstructionsCS As System.Windows.Forms.Label
    Friend WithEvents btnContinueIE As System.Windows.Forms.Button
    Friend WithEvents btnHelpEC As System.Windows.Forms.Button
    Friend WithEvents BtnProjects As System.Windows.Forms.Button
    Friend WithEvents cboDisplay As System.Windows.Forms.ComboBox
    Friend WithEvents lblDisplay As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkAuditText As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkSuppressInit As System.Windows.Forms.CheckBox
    Friend WithEvents lblInsIE2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkNoSkips As System.Windows.Forms.CheckBox
    Friend WithEvents chkSupressWarning As System.Windows.Forms.CheckBox
    Friend WithEvents chkSkipFail As System.Windows.Forms.CheckBox
    Friend WithEvents chkSkipEmpty As System.Windows.Forms.CheckBox
    Friend WithEvents chkSuppressEDIT As System.Windows.Forms.CheckBox
    Friend WithEvents chkEDIT As System.Windows.Forms.CheckBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    ''' <summary>
    ''' This grid uses one text column and six check box columns, all declared directly below.
    ''' </summary>
    Friend WithEvents tblIndividualEDITS As System.Windows.Forms.DataGridView
    Friend WithEvents fldEDITname As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldOptions As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents fldSuppress As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents fldEmpty As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents fldFailed As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents fldWarning As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents fldSkips As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents btnHelp As System.Windows.Forms.Button

    ''' <summary>
    ''' These fields start at 0 and False until other members assign them.
    ''' </summary>
    Private iCurrentDisplay As Integer
    Private bSetup As Boolean
    Private bchanges As Boolean
    Private iDisplayDefault As Integer
    ''' <summary>
    ''' The program's edit helper, taken when the edit set configuration is loaded.
    ''' </summary>
    Private mrpEdits As AbstractPlus.EditHelper.EditHelper
    ''' <summary>
    ''' This initializer runs before the constructor body, so the Editset already exists when
    ''' InitializeComponent runs. Each form instance gets its own Editset.
    ''' </summary>
    Private mobjEdset As EDITS50Wrapper.Editset = New Editset

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, because until then every
    ''' control field is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
