Imports System.IO

Partial Friend Module TNM7_Method
#Region "TNM_Staging"
    ''' <summary>
    ''' Most current version of the errorCode class from CRS calculations, for TNM7
    ''' </summary>
    Public errorCode_7 As TNM_Staging.ErrorCode
    ''' <summary>
    '''  Most current version of the errorCode class from CRS calculations, for TNM9
    ''' </summary>
    Public errorCode_9 As TNM9_Staging.ErrorCode
    Public Const STR_TNM_LOOKUP As String = "TNMLookup"
#End Region ' TNM_Staging

#Region "TNM7"

    ''' <summary>
    ''' Both paths are built once, the first time the module is used, so a later change of the
    ''' working directory does not move them.
    ''' </summary>
    Private siteFile As String = Path.Combine(Environment.CurrentDirectory, "site_descriptions.txt")
    Private histFile As String = Path.Combine(Environment.CurrentDirectory, "hist_descriptions.txt")
    ''' <summary>
    ''' These lists start as Nothing, not as empty lists, so code must test for Nothing before
    ''' enumerating them.
    ''' </summary>
    Private siteList As List(Of String) = Nothing
    Private histList As List(Of String) = Nothing

    ''' <summary>
    ''' Dictionary of PSite codes against their names, so we don't need to refer to file every time
    ''' </summary>
    ''' <remarks></remarks>
    Private siteDescriptions As New Dictionary(Of String, String)

    ''' <summary>
    ''' Dictionary of Histoogy Codes against their names, so we don't need to refer to file every time
    ''' </summary>
    ''' <remarks></remarks>
    Private histDescriptions As New Dictionary(Of String, String)

    ''' <summary>
    ''' TNM7 Concepts require values to be in global variables
    ''' These include Primary Site, Histology Code, Response Type, cT, cN, cM, pT, pN, pM and TNM Stage
    ''' Values are presently passed as arguments to the Next Concept method
    ''' Re-factoring will be required to remove the need for global variables, especially when
    ''' the number of concepts in the schema varies - as is the case with Pt, Pn and PM which may 
    ''' or may not be required by the Schema
    ''' </summary>
    Public TNM_PrimarySite As String
    ''' <summary>
    ''' These have no initializer and stay Nothing until assigned. With VB's = operator, Nothing
    ''' still compares equal to an empty string, but calling members on them would fail.
    ''' </summary>
    Public TNM_HistoCode As String
    Public TNM_DxDate As String
    Public TNM_Behavior As String

    ''' <summary>
    ''' Flag to indicate that TNM Values are being reset.
    ''' May not be required for future versions of TNM
    ''' </summary>
    ''' <remarks></remarks>
    Public TNM_IsResettingTNMValue As Boolean

    ''' <summary>
    ''' public Flag to use when one of the fields that prompts a new Schema is changed,
    ''' and subsequently, all TNM input fields need to be cleared.
    ''' </summary>
    ''' <remarks></remarks>
    Public TNM_IsPrimarySiteChanged As Boolean
    Public TNM_IsHistoCodeChanged As Boolean
    Public TNM_IsDxDateChanged As Boolean

    ''' <summary>
    ''' Getting the TNM Schema from TNM Staging is a somewhat lengthy process, so we’ll populate it first, then refer to it wherever needed
    ''' </summary>
    ''' <remarks></remarks>
    Public TNM7_DataCard As New TNM_Staging.Datacard()
    ''' <summary>
    ''' Nothing and 0 are the state before any schema has been assigned.
    ''' </summary>
    Public TNM7_Schema As TNM_Staging.TNMSchema = Nothing
    Public TNM7_SchemaNumber As Int32 = 0
    Public TNM7_StageObject As Object = New TNM_Staging.TNM_Stage()
    Public TNM_RequiredField As System.Data.DataTable = New DataTable()
    Private TNM7_ClinDescTable As TNM_Staging.TNMTable = New TNM_Staging.TNMTable()
    Private TNM7_PathDescTable As TNM_Staging.TNMTable = New TNM_Staging.TNMTable()
    Private TNM7_GradeTable As TNM_Staging.TNMTable = New TNM_Staging.TNMTable()
    Private TNM7_SexTable As TNM_Staging.TNMTable = New TNM_Staging.TNMTable()
    Private bClick As Boolean = False

    ''' <summary>
    ''' TNM8 old/new pairs follow the same rule: both start as String.Empty, so equal values mean no
    ''' change.
    ''' </summary>
    Public TNM8_oSex As String = String.Empty
    Public TNM8_nSex As String = String.Empty
    Public TNM8_oAge As String = String.Empty
    Public TNM8_nAge As String = String.Empty
    Public TNM8_oSDisc1 As String = String.Empty
    Public TNM8_nSDisc1 As String = String.Empty
    Public TNM8_oSDisc2 As String = String.Empty
    Public TNM8_nSDisc2 As String = String.Empty
    Public TNM8_oSDisc3 As String = String.Empty
    Public TNM8_nSDisc3 As String = String.Empty

    ''' <summary>
    ''' Old/new pairs for the fields that choose the schema. They start as String.Empty, so a field
    ''' that was never set and a blank field compare equal and do not count as a change.
    ''' </summary>
    Public oHisto As String = String.Empty
    Public nHisto As String = String.Empty
    Public oBehavior As String = String.Empty
    Public nBehavior As String = String.Empty
    Public oPSite As String = String.Empty
    Public nPSite As String = String.Empty
    Public oDxDate As String = String.Empty
    Public nDxDate As String = String.Empty
    Public ocT As String = String.Empty
    Public ocN As String = String.Empty
    Public ocM As String = String.Empty
    Public opT As String = String.Empty
    Public opN As String = String.Empty
    Public opM As String = String.Empty
    Public ncT As String = String.Empty
    Public ncN As String = String.Empty
    Public ncM As String = String.Empty
    Public npT As String = String.Empty
    Public npN As String = String.Empty
    Public npM As String = String.Empty
    Public HistoCode As String = String.Empty
    Public PrimarySiteCode As String = String.Empty
    Public Ssf25Code As String = String.Empty
    Public DiagnosisYear As String = String.Empty
    Public DiagnosisDate As String = String.Empty
    Public BehaviorCode As String = String.Empty

#End Region ' TNM7
End Module
