' Declares fields of a designer-generated Windows Forms form: a component container, menu items
' and separators, and one private lock object.
Imports System.Xml.XPath

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AbstractPlusMDI
    Inherits System.Windows.Forms.Form

    'object variables
    Private components As System.ComponentModel.IContainer


    'used to open a notepad process
    Friend WithEvents ViewChangeLogMTypeRecordToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in this partial class bind to these items' events.
    ''' </summary>
    Friend WithEvents ManageMTypeRecordFieldToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ViewExportLogToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator22 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator21 As ToolStripSeparator
    Friend WithEvents tsmiWhatsNew As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator23 As ToolStripSeparator
    ''' <summary>
    ''' Private, unlike the Friend controls, so other code in the assembly cannot reach it.
    ''' </summary>
    Private abslock As AbstractLock

End Class
