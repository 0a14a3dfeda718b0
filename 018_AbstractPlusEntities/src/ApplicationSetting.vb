' Holds the program's configuration values in memory as one object: connection strings, database
' type and paths, record format lengths and versions, password-policy values, auto-fill and
' display switches, upgrade flags and layout sizes. Each public property is a plain pass-through
' to one private field, with no validation, conversion, events or persistence, so whatever a
' caller stores is returned unchanged. Values start at their type defaults (Nothing for strings, 0
' for integers, False for booleans) until other code assigns them, so a reader should not assume a
' property has been filled. Nothing here enforces an order of calls or keeps related properties
' consistent with one another.
Option Strict On
Option Explicit On

''' <summary>
''' No constructor is declared, so VB supplies a parameterless one and every field keeps its default
''' until assigned; the fields are Private, so code outside the class reaches them only through the
''' properties below.
''' </summary>
Public Class ApplicationSetting
    ''' <summary>
    ''' The prefixes str and s mark String fields, i marks Integer and b marks Boolean; several
    ''' property names differ from their field names, so trace a value by the property's Get body
    ''' rather than by name.
    ''' </summary>
    Private strDictionaryTable As String
    Private strPrevDictionaryTable As String
    Private strEditsMetafile As String
    Private strNorthConVersion As String
    Private strCSVersion As String
    Private strEDITSVersion As String
    Private strPrevNAACCRVersion As String
    Private strLanguage As String
    ''' <summary>
    ''' Record lengths are plain Integers; nothing here checks that they are positive or that the
    ''' current, previous, confidential and incidence lengths agree with one another.
    ''' </summary>
    Private iRecordLength As Integer
    Private iPrevRecordLength As Integer
    Private iConfRecordLength As Integer
    Private iInsidentRecordLength As Integer
    ''' <summary>
    ''' These two fields sit behind VersionIDColumn and PrevVersionIDColumn, following the same
    ''' current and previous pairing used for the dictionary table, record length and record
    ''' version.
    ''' </summary>
    Private iColVersionID As Integer
    Private iPrevColVersionID As Integer
    Private sNAACCRVersion As String
    ''' <summary>
    ''' Declared Integer rather than Boolean, so any whole number can be stored through
    ''' ExportPswProtect; the class places no limit on its range.
    ''' </summary>
    Private iExportPswProtect As Integer
    Private bAutoFillAbstractor As Boolean
    ''' <summary>
    ''' An Integer, unlike the neighbouring auto-fill switches for abstractor and vendor, which are
    ''' Boolean.
    ''' </summary>
    Private iAutoFillAge As Integer
    Private bAutoFillVendor As Boolean
    Private bAutoDatabaseUpdate As Boolean
    Private bPIDvsSSN As Boolean
    Private bSelectFolder As Boolean
    Private sDefaultExportFormat As String
    Private sDfltPolicyDesc As String
    Private sDfltExpression As String
    Private sPolicyDesc As String
    Private sRegExpression As String
    ''' <summary>
    ''' Password-policy numbers are stored unchecked: ChallengeQuestions may be larger than
    ''' TotalChallengeQuestions, and PswdExpires or PasswordHistory may be zero or negative, without
    ''' any error here.
    ''' </summary>
    Private iPswdExpires As Integer
    Private iChallengeQuestions As Integer
    Private iTotalChallengeQuestions As Integer
    Private strDefaultDBBackupPath As String
    Private strLastUsedDataBaseBackupPath As String
    Private strDataBaseBackupPath As String
    Private strDefaultAuditDBPath As String
    Private iPasswordHistory As Integer
    Private bChangeDtCaseCompleted As Boolean
    Private bCopyDx As Boolean
    Private bEnforceStgPswd As Boolean
    Private bShowEDITErrors As Boolean
    Private bShowFieldMsg As Boolean
    Private strReportPath As String
    Private strReportState As String
    Private bAccessDB As Boolean
    Private iSplitterDistance As Integer
    Private iAuditSplitterDistance As Integer
    Private sExecutablePath As String
    Private sHelpPath As String
    Private sDefaultPath As String
    Private iDBVersion As Integer
    Private sHemeDBPath As String
    Private bUpdatePath As Boolean
    Private sReportDateFormat As String
    ''' <summary>
    ''' The four connection strings are separate fields, so setting one never changes the others;
    ''' DBType and AccessDB are likewise independent and are not kept in step here.
    ''' </summary>
    Private sSQLConnection As String
    Private sAbsConnection As String
    Private sMasterConnection As String
    Private sAuditConnection As String
    Private sDBType As String
    'upgrade properties
    Private sUpgradeVersion As String
    Private bShouldUpgrade As Boolean
    Private bUpgradeDoNotAsk As Boolean


    ''' <summary>
    ''' UpgradeDoNotAsk and ShouldUpgrade are independent Booleans, both False by default, and
    ''' nothing here stops both from being True at once.
    ''' </summary>
    Public Property UpgradeDoNotAsk() As Boolean
        Get
            Return bUpgradeDoNotAsk
        End Get
        Set(ByVal value As Boolean)
            bUpgradeDoNotAsk = value
        End Set
    End Property
    Public Property ShouldUpgrade() As Boolean
        Get
            Return bShouldUpgrade
        End Get
        Set(ByVal value As Boolean)
            bShouldUpgrade = value
        End Set
    End Property
    ''' <summary>
    ''' A String, so comparing it with the Integer DBVersion needs an explicit conversion, since
    ''' Option Strict On forbids implicit String-to-Integer narrowing.
    ''' </summary>
    Public Property UpgradeVersion() As String
        Get
            Return sUpgradeVersion
        End Get
        Set(ByVal value As String)
            sUpgradeVersion = value
        End Set
    End Property
    ''' <summary>
    ''' Each connection string is returned exactly as set; no parsing or connection attempt happens
    ''' here, so a malformed string shows up only where it is used.
    ''' </summary>
    Public Property SQLConnection() As String
        Get
            Return sSQLConnection
        End Get
        Set(ByVal value As String)
            sSQLConnection = value
        End Set
    End Property
    Public Property AbsConnection() As String
        Get
            Return sAbsConnection
        End Get
        Set(ByVal value As String)
            sAbsConnection = value
        End Set
    End Property
    Public Property MasterConnection() As String
        Get
            Return sMasterConnection
        End Get
        Set(ByVal value As String)
            sMasterConnection = value
        End Set
    End Property
    Public Property AuditConnection() As String
        Get
            Return sAuditConnection
        End Get
        Set(ByVal value As String)
            sAuditConnection = value
        End Set
    End Property
    ''' <summary>
    ''' Free-form text; no list of accepted values is enforced here, so a misspelled type is stored
    ''' silently.
    ''' </summary>
    Public Property DBType() As String
        Get
            Return sDBType
        End Get
        Set(ByVal value As String)
            sDBType = value
        End Set
    End Property
    Public Property UpdatePath() As Boolean
        Get
            Return bUpdatePath
        End Get
        Set(ByVal value As Boolean)
            bUpdatePath = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as plain text; nothing checks that it is a valid date format pattern before other
    ''' code applies it.
    ''' </summary>
    Public Property ReportDateFormat() As String
        Get
            Return sReportDateFormat
        End Get
        Set(ByVal value As String)
            sReportDateFormat = value
        End Set
    End Property
    ''' <summary>
    ''' HemeDBPath, DefaultPath, HelpPath and ExecutablePath hold raw strings, with no check that
    ''' the file or folder exists and no normalising of trailing separators.
    ''' </summary>
    Public Property HemeDBPath() As String
        Get
            Return sHemeDBPath
        End Get
        Set(ByVal value As String)
            sHemeDBPath = value
        End Set
    End Property
    Public Property DefaultPath() As String
        Get
            Return sDefaultPath
        End Get
        Set(ByVal value As String)
            sDefaultPath = value
        End Set
    End Property
    Public Property HelpPath() As String
        Get
            Return sHelpPath
        End Get
        Set(ByVal value As String)
            sHelpPath = value
        End Set
    End Property
    Public Property ExecutablePath() As String
        Get
            Return sExecutablePath
        End Get
        Set(ByVal value As String)
            sExecutablePath = value
        End Set
    End Property
    Public Property DefaultExportFormat() As String
        Get
            Return sDefaultExportFormat
        End Get
        Set(ByVal Value As String)
            sDefaultExportFormat = Value
        End Set
    End Property
    ''' <summary>
    ''' DBVersion is the only version value held as an Integer; RecordVersion, EDITSVersion,
    ''' CSVersion, NorthConVersion and UpgradeVersion are Strings.
    ''' </summary>
    Public Property DBVersion() As Integer
        Get
            Return iDBVersion
        End Get
        Set(ByVal value As Integer)
            iDBVersion = value
        End Set
    End Property
    Public Property ExportPswProtect() As Integer
        Get
            Return iExportPswProtect
        End Get
        Set(ByVal value As Integer)
            iExportPswProtect = value
        End Set
    End Property
    Public Property AutoFillAbstractor() As Boolean
        Get
            Return bAutoFillAbstractor
        End Get
        Set(ByVal value As Boolean)
            bAutoFillAbstractor = value
        End Set
    End Property
    Public Property AutoFillAge() As Integer
        Get
            Return iAutoFillAge
        End Get
        Set(ByVal value As Integer)
            iAutoFillAge = value
        End Set
    End Property
    Public Property AutoFillVendor() As Boolean
        Get
            Return bAutoFillVendor
        End Get
        Set(ByVal value As Boolean)
            bAutoFillVendor = value
        End Set
    End Property
    Public Property AutoDatabaseUpdate() As Boolean
        Get
            Return bAutoDatabaseUpdate
        End Get
        Set(ByVal value As Boolean)
            bAutoDatabaseUpdate = value
        End Set
    End Property
    ''' <summary>
    ''' A single Boolean; which of the two choices True stands for is decided by the code that reads
    ''' it.
    ''' </summary>
    Public Property PIDvsSSN() As Boolean
        Get
            Return bPIDvsSSN
        End Get
        Set(ByVal value As Boolean)
            bPIDvsSSN = value
        End Set
    End Property
    Public Property SelectFolder() As Boolean
        Get
            Return bSelectFolder
        End Get
        Set(ByVal value As Boolean)
            bSelectFolder = value
        End Set
    End Property
    ''' <summary>
    ''' VersionIDColumn returns iColVersionID and PrevVersionIDColumn returns iPrevColVersionID; the
    ''' word order in the names is reversed between property and field.
    ''' </summary>
    Public Property VersionIDColumn() As Integer
        Get
            Return iColVersionID
        End Get
        Set(ByVal value As Integer)
            iColVersionID = value
        End Set
    End Property
    Public Property PrevVersionIDColumn() As Integer
        Get
            Return iPrevColVersionID
        End Get
        Set(ByVal value As Integer)
            iPrevColVersionID = value
        End Set
    End Property
    ''' <summary>
    ''' RecordVersion reads and writes sNAACCRVersion, while its previous counterpart is exposed as
    ''' PrevNAACCRVersion, so the two halves of this current and previous pair do not share a naming
    ''' pattern.
    ''' </summary>
    Public Property RecordVersion() As String
        Get
            Return sNAACCRVersion
        End Get
        Set(ByVal value As String)
            sNAACCRVersion = value
        End Set
    End Property
    Public Property PrevNAACCRVersion() As String
        Get
            Return strPrevNAACCRVersion
        End Get
        Set(ByVal value As String)
            strPrevNAACCRVersion = value
        End Set
    End Property
    ''' <summary>
    ''' Setting RecordLength does not move the old value into PrevRecordLength; a caller that needs
    ''' both must assign each one explicitly.
    ''' </summary>
    Public Property RecordLength() As Integer
        Get
            Return iRecordLength
        End Get
        Set(ByVal Value As Integer)
            iRecordLength = Value
        End Set
    End Property
    Public Property PrevRecordLength() As Integer
        Get
            Return iPrevRecordLength
        End Get
        Set(ByVal Value As Integer)
            iPrevRecordLength = Value
        End Set
    End Property
    Public Property ConfidentialRecordLength() As Integer
        Get
            Return iConfRecordLength
        End Get
        Set(ByVal Value As Integer)
            iConfRecordLength = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by iInsidentRecordLength; search for that field name when tracing where this value is
    ''' stored.
    ''' </summary>
    Public Property IncidenceRecordLength() As Integer
        Get
            Return iInsidentRecordLength
        End Get
        Set(ByVal Value As Integer)
            iInsidentRecordLength = Value
        End Set
    End Property
    ''' <summary>
    ''' Table names are stored as plain text; nothing here checks that such a table exists or that
    ''' the current and previous names differ.
    ''' </summary>
    Public Property DictionaryTable() As String
        Get
            Return strDictionaryTable
        End Get
        Set(ByVal value As String)
            strDictionaryTable = value
        End Set
    End Property
    Public Property PrevDictionaryTable() As String
        Get
            Return strPrevDictionaryTable
        End Get
        Set(ByVal value As String)
            strPrevDictionaryTable = value
        End Set
    End Property
    Public Property EditsMetafile() As String
        Get
            Return strEditsMetafile
        End Get
        Set(ByVal value As String)
            strEditsMetafile = value
        End Set
    End Property
    Public Property NorthConVersion() As String
        Get
            Return strNorthConVersion
        End Get
        Set(ByVal value As String)
            strNorthConVersion = value
        End Set
    End Property
    Public Property EDITSVersion() As String
        Get
            Return strEDITSVersion
        End Get
        Set(ByVal value As String)
            strEDITSVersion = value
        End Set
    End Property
    Public Property CSVersion() As String
        Get
            Return strCSVersion
        End Get
        Set(ByVal value As String)
            strCSVersion = value
        End Set
    End Property
    ''' <summary>
    ''' CurrentLanguage is backed by strLanguage; any text is accepted.
    ''' </summary>
    Public Property CurrentLanguage() As String
        Get
            Return strLanguage
        End Get
        Set(ByVal value As String)
            strLanguage = value
        End Set
    End Property
    ''' <summary>
    ''' DfltPolicyDesc with DfltExpression and PolicyDesc with RegExpression form two parallel
    ''' pairs; setting one pair neither copies nor resets the other, and neither expression is
    ''' compiled or checked as a regular expression here.
    ''' </summary>
    Public Property DfltPolicyDesc() As String
        Get
            Return sDfltPolicyDesc
        End Get
        Set(ByVal Value As String)
            sDfltPolicyDesc = Value
        End Set
    End Property
    Public Property DfltExpression() As String
        Get
            Return sDfltExpression
        End Get
        Set(ByVal value As String)
            sDfltExpression = value
        End Set
    End Property
    Public Property PolicyDesc() As String
        Get
            Return sPolicyDesc
        End Get
        Set(ByVal Value As String)
            sPolicyDesc = Value
        End Set
    End Property
    Public Property RegExpression() As String
        Get
            Return sRegExpression
        End Get
        Set(ByVal value As String)
            sRegExpression = value
        End Set
    End Property
    Public Property PswdExpires() As Integer
        Get
            Return iPswdExpires
        End Get
        Set(ByVal value As Integer)
            iPswdExpires = value
        End Set
    End Property
    Public Property ChallengeQuestions() As Integer
        Get
            Return iChallengeQuestions
        End Get
        Set(ByVal value As Integer)
            iChallengeQuestions = value
        End Set
    End Property
    Public Property TotalChallengeQuestions() As Integer
        Get
            Return iTotalChallengeQuestions
        End Get
        Set(ByVal value As Integer)
            iTotalChallengeQuestions = value
        End Set
    End Property
    Public Property PasswordHistory() As Integer
        Get
            Return iPasswordHistory
        End Get
        Set(ByVal value As Integer)
            iPasswordHistory = value
        End Set
    End Property
    ''' <summary>
    ''' The Boolean switches from ChangeDtCaseCompleted through ShowEDITErrors have no side effects
    ''' when set; any behaviour they control lives in the code that reads them.
    ''' </summary>
    Public Property ChangeDtCaseCompleted() As Boolean
        Get
            Return bChangeDtCaseCompleted
        End Get
        Set(ByVal value As Boolean)
            bChangeDtCaseCompleted = value
        End Set
    End Property
    Public Property CopyDx() As Boolean
        Get
            Return bCopyDx
        End Get
        Set(ByVal value As Boolean)
            bCopyDx = value
        End Set
    End Property
    Public Property EnforceStgPswd() As Boolean
        Get
            Return bEnforceStgPswd
        End Get
        Set(ByVal value As Boolean)
            bEnforceStgPswd = value
        End Set
    End Property
    Public Property ShowFieldMsg() As Boolean
        Get
            Return bShowFieldMsg
        End Get
        Set(ByVal value As Boolean)
            bShowFieldMsg = value
        End Set
    End Property
    Public Property ShowEDITErrors() As Boolean
        Get
            Return bShowEDITErrors
        End Get
        Set(ByVal value As Boolean)
            bShowEDITErrors = value
        End Set
    End Property
    ''' <summary>
    ''' ReportPath and ReportState are separate strings with no check of a path or a state value.
    ''' </summary>
    Public Property ReportPath() As String
        Get
            Return strReportPath
        End Get
        Set(ByVal Value As String)
            strReportPath = Value
        End Set
    End Property
    Public Property ReportState() As String
        Get
            Return strReportState
        End Get
        Set(ByVal Value As String)
            strReportState = Value
        End Set
    End Property
    Public Property AccessDB() As Boolean
        Get
            Return bAccessDB
        End Get
        Set(ByVal Value As Boolean)
            bAccessDB = Value
        End Set
    End Property
    ''' <summary>
    ''' Splitter distances are stored without bounds, so a negative or oversized value passes
    ''' through unchanged and any range check must happen where the distance is applied.
    ''' </summary>
    Public Property AuditSplitterDistance() As Integer
        Get
            Return iAuditSplitterDistance
        End Get
        Set(ByVal Value As Integer)
            iAuditSplitterDistance = Value
        End Set
    End Property
    Public Property SplitterDistance() As Integer
        Get
            Return iSplitterDistance
        End Get
        Set(ByVal Value As Integer)
            iSplitterDistance = Value
        End Set
    End Property
End Class
