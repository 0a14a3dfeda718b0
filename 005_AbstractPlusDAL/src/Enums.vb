''' <summary>
''' The codes the layout tables (APAbsTable, FieldAbstractTable) and the Completed column hold.
''' A layout code is a bit per abstract table: 1 Abstracts, 2 Abstracts_2, 4 Abstracts_3,
''' 8 Abstracts_4, 16 Abstracts_5, 32 Abstracts_6; 31 marks the link columns every table has.
''' </summary>
Public Enum Abstract
    PreCSSAbstractTable = 1
    FirstCSSTable = 2
    SecondCSSTable = 4
    ThirdCSSTable = 8
    FirstDIAGLABTable = 16
    SecondDIAGLABTable = 32
    ALLTables = 31
End Enum

''' <summary>
''' Where a layout field is stored (the same bits as Abstract); None is a field that no table
''' holds.
''' </summary>
Public Enum FieldLocation
    None = 0
    Abstracts = 1
    Abstracts_2 = 2
    Abstracts_3 = 4
    Abstracts_4 = 8
    Abstracts_5 = 16
    Abstracts_6 = 32
    All = 31
End Enum

''' <summary>
''' The five abstract tables of the older layout (DBManager).
''' </summary>
Public Enum enumAbstractTable
    Abstract = 1
    Abstract_2 = 2
    Abstract_3 = 4
    Abstract_4 = 8
    Abstract_5 = 16
End Enum

''' <summary>
''' The tables of the older layout as DBManager names them: Audit, Audit_2 ... Audit_5, and the
''' link columns written into all of them.
''' </summary>
Public Enum NAACCRFieldTables
    AUDITV2 = 1
    AUDITV1 = 2
    ABSTRACTOR = 4
    PHONES = 8
    ABSTRACTREGISTRY = 16
    AVARCHAR = 31
    ADECIMAL = 63
End Enum

''' <summary>
''' A field held in every table of the older layout.
''' </summary>
Public Enum ShortTableValues
    AllFieldsNonHist = 31
End Enum

''' <summary>
''' The Completed column: 0 incomplete, 1 complete, 2 incomplete and held, 3 complete and held.
''' Only the complete values stamp the date the case was completed.
''' </summary>
Public Enum AbstractCompleted
    No = 0
    Yes = 1
    NoHeld = 2
    YesEditOverride = 3
End Enum

''' <summary>
''' The Completed column as DBManager reads it (see AbstractCompleted).
''' </summary>
Public Enum AbstractStatus
    Incomplete = 0
    Completed = 1
    IncompleteHeld = 2
    CompletedButReadyToPrint = 3
End Enum
