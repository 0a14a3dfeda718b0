' Windows Forms dialog for managing display types and edit-checking options. It holds a display
' type list and default selector, standard checkboxes, and an individual-edits grid of one text
' column plus six checkbox columns. The private fields share state across its event handlers: the
' loaded display, unsaved changes, setup and add modes, and the default display. The constructor
' must build the controls before any handler or field touches them, and Dispose releases the
' component container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ManageDisplayTypes
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is always disposed, even if disposing the
        ' component container throws.
        Try
            ' The container is disposed only when called from Dispose rather than a finalizer, and
            ' only if it was ever created, so a form with no container-held components skips this
            ' safely.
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
    ''' WithEvents lets handler methods bind to these controls' events through Handles clauses; a
    ''' handler is not wired until its field is assigned.
    ''' </summary>
    Friend WithEvents DTToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents btnHelpEO As System.Windows.Forms.Button
    Friend WithEvents btnHelpIE As System.Windows.Forms.Button
    Friend WithEvents btnContinueDF As System.Windows.Forms.Button
    Friend WithEvents btnContinueDT As System.Windows.Forms.Button
    Friend WithEvents grpSectionDF As System.Windows.Forms.GroupBox
    Friend WithEvents btnEditSec As System.Windows.Forms.Button
    Friend WithEvents lstSectionDF As System.Windows.Forms.ListBox
    Friend WithEvents TabEConfig As System.Windows.Forms.TabPage
    Friend WithEvents btnHelpEC As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These three checkboxes sit alongside Label1, so related standards can be toggled together.
    ''' </summary>
    Friend WithEvents chkAJCC As System.Windows.Forms.CheckBox
    Friend WithEvents chkSEER2000 As System.Windows.Forms.CheckBox
    Friend WithEvents chkSEER77 As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnContinueIE As System.Windows.Forms.Button
    Friend WithEvents lblDefault As System.Windows.Forms.Label
    Friend WithEvents cboDisplay As System.Windows.Forms.ComboBox
    Friend WithEvents lblDisplayDF As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' The grid's columns follow in declaration order: fldEDITname holds the edit name, and the six
    ''' checkbox columns hold per-edit flags.
    ''' </summary>
    Friend WithEvents tblIndividualEDITS As System.Windows.Forms.DataGridView
    Friend WithEvents chkSuppressInit As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents chkEDIT As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoSkips As System.Windows.Forms.CheckBox
    Friend WithEvents chkSupressWarning As System.Windows.Forms.CheckBox
    Friend WithEvents chkSkipFail As System.Windows.Forms.CheckBox
    Friend WithEvents chkSkipEmpty As System.Windows.Forms.CheckBox
    Friend WithEvents chkSuppressEDIT As System.Windows.Forms.CheckBox
    Friend WithEvents lblInsIE2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' Text column for the edit's name; the remaining DataGridViewCheckBoxColumn fields each store
    ''' a Boolean cell value per row.
    ''' </summary>
    Friend WithEvents fldEDITname As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldOptions As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents fldSuppress As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents fldEmpty As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents fldFailed As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents fldWarning As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents fldSkips As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAutoCalculateUponSave As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label

#Region "Page load, close, & friend declarations."
    'Track current Display type that is loaded.
    Private iCurrentDisplay As Integer
    'Track user changes
    Private bchanges As Boolean
    'Track if page is loading to see if events should be fired.
    Private bSetup As Boolean
    'Track if we are adding new display type.
    Private bAdd As Boolean
    'Track what default display is.
    Private iDisplayDefault As Integer
    'Used to access edits & accompanying data
    Private mrpEdits As EditHelper.EditHelper
    'Class to call into the EDITS 5.0 i.dll
    Private mobjEdset As New EDITS50Wrapper.Editset()
    Private sDefaultDisplayName As String
    ''' <summary>
    ''' Both tables are declared on one line and stay Nothing until code assigns them, so reads
    ''' before loading must allow for Nothing.
    ''' </summary>
    Private dtCF, dtDF As DataTable
#End Region

    ''' <summary>
    ''' InitializeComponent has to run first so every control field is non-Nothing before the form
    ''' is shown or any setup code reads it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
