''' <summary>
''' The program-wide state: the databases and their connection strings, the services every screen
''' shares, the buffers of the abstract on screen, the flags of the session and the NAACCR item
''' numbers the staging code looks up. Splash, Main and LoginForm fill it in.
''' </summary>
Public Module GlobalVariables

#Region "Paths and connection strings"
    Public g_ApplicationPath As String = My.Application.Info.DirectoryPath
    Public g_MyDocAbstractPlus As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "AbstractPlus")
    Public g_MyDocDatabasePath As String = Path.Combine(g_MyDocAbstractPlus, "MDBS")
    Public g_MyDocRootLogFolder As String = Path.Combine(g_MyDocAbstractPlus, "Logs")
    Public g_MyDocSystemLogFolder As String = Path.Combine(g_MyDocRootLogFolder, "System")
    Public g_MyDocReviewableLogFolder As String = Path.Combine(g_MyDocRootLogFolder, "Reviewable")
    Public g_AppUpdateBasePath As String = Path.Combine(g_MyDocAbstractPlus, "Autoupdate")
    Public g_GenericUpdatePath As String = Path.Combine(g_AppUpdateBasePath, "GenericUpdate")
    Public g_CustomUpdatePath As String = Path.Combine(g_AppUpdateBasePath, "CustomUpdate")
    Public g_DefaultAuditDatabasePath As String = Path.Combine(g_MyDocAbstractPlus, "Audit")
    Public g_DefaultBackupPath As String = Path.Combine(g_MyDocAbstractPlus, "Backup")
    Public g_DefaultImportFilePath As String = Path.Combine(g_MyDocAbstractPlus, "Import")
    Public g_DefaultExportFilePath As String = Path.Combine(g_MyDocAbstractPlus, "Export")
    Public g_DefaultReportTempaltePath As String
    Public g_DefaultHelpFilePath As String
    Public g_AccessDatabasePath As String
    Public g_LogFileRoot As String
    Public g_IsDebugMode As Boolean
    Public g_LastUpdatedOn As Date

    ''' <summary>The OLE DB provider of every Access connection string.</summary>
    Public g_Provider As String = "Provider=Microsoft.Jet.OLEDB.4.0"
    ''' <summary>The same database password as AbstractPlus.Common.DBConnection's strings.</summary>
    Public g_DatabasePassword As String = "DATABASE_PASSWORD_PLACEHOLDER"
    Public g_strPassword As String = g_DatabasePassword
    Public g_AbsPlusConnString As String
    Public g_CustomConnString As String
    Public g_MasterConnString As String
    Public g_LocalConnString As String
    Public g_AuditConnString As String
    Public g_SQLServerConnection As String = String.Empty
#End Region

#Region "Services"
    Public objApp As New ApplicationSetting
    Public objAppConfig As AppConfiguration
    Public objCustomInfo As New Entities.CustomInfo
    Public objHelpFile As New HelpFile
    Public objDBManager As DataManager
    Public objProxy As DBProxy
    Public objDisplayHandler As DisplayHandler
    Public objEditHelper As EditHelper.EditHelper
    Public objEdset As Editset
    Public objEditsetPref As EditsetPreference
    Public g_UserInfo As New UserInformation
    Public userPreference As DataTable
    Public g_ReportsGenerator As New ReportGenerator
    Public DefaultDispalySet As String
    Public g_strCCRName As String = String.Empty
    Public g_strVendor As String = String.Empty
#End Region

#Region "Services made on first use"
    ' These read MyConfig or the databases when they are made, so they are made when first used
    ' (after Main.MainEvents has read MyConfig.cfg), not when the module is.
    Private m_dbConnection As DBConnection
    Public Property dbConnection As DBConnection
        Get
            If m_dbConnection Is Nothing Then m_dbConnection = New DBConnection
            Return m_dbConnection
        End Get
        Set(value As DBConnection)
            m_dbConnection = value
        End Set
    End Property
    Private m_objDatamanager As DataManager
    Public Property objDatamanager As DataManager
        Get
            If m_objDatamanager Is Nothing Then m_objDatamanager = New DataManager
            Return m_objDatamanager
        End Get
        Set(value As DataManager)
            m_objDatamanager = value
        End Set
    End Property
    Private m_objLookupHandler As LookupsHandler
    Public Property objLookupHandler As LookupsHandler
        Get
            If m_objLookupHandler Is Nothing Then m_objLookupHandler = New LookupsHandler
            Return m_objLookupHandler
        End Get
        Set(value As LookupsHandler)
            m_objLookupHandler = value
        End Set
    End Property
    Private m_objNAACCRDict As BLL.NAACCRDictionary
    Public Property objNAACCRDict As BLL.NAACCRDictionary
        Get
            If m_objNAACCRDict Is Nothing Then m_objNAACCRDict = New BLL.NAACCRDictionary
            Return m_objNAACCRDict
        End Get
        Set(value As BLL.NAACCRDictionary)
            m_objNAACCRDict = value
        End Set
    End Property
    Private m_objCStage As CStage
    Public Property objCStage As CStage
        Get
            If m_objCStage Is Nothing Then m_objCStage = New CStage
            Return m_objCStage
        End Get
        Set(value As CStage)
            m_objCStage = value
        End Set
    End Property
    Private m_objFileFolder As AbstractPlus.Utility.FileFolder
    Public Property objFileFolder As AbstractPlus.Utility.FileFolder
        Get
            If m_objFileFolder Is Nothing Then m_objFileFolder = New AbstractPlus.Utility.FileFolder
            Return m_objFileFolder
        End Get
        Set(value As AbstractPlus.Utility.FileFolder)
            m_objFileFolder = value
        End Set
    End Property
#End Region

#Region "Layout, dictionary and buffers"
    Public NAACCR_RECORD_VERSION As Integer = 210
    Public dictNAACCRLayout As Dictionary(Of Integer, NAACCRDictionaryItem)
    Public dtLayout As DataTable
    Public dtControl As DataTable
    Public dtDisplay As DataTable
    Public dtControlTable As DataTable
    Public dtDerivedField As New DataTable
    Public DataItemCopyDT As DataTable
    Public FieldListToExclude As DataTable
    Public FieldListToClearValue As DataTable
    Public fieldCapitalizationInfo As DataTable
    Public g_iNAACCRLayoutMaxIndex As Integer
    Public objNAACCRLayout As DataTable
    Public objSelectedAbstractfields As DataTable
    Public objbuffer As DataTable
    Public objAuditbuffer As DataTable
    Public objACommbuffer As DataTable
    Public objRCommbuffer As DataTable
    Public objDisbuffer As DataTable
    Public objClsbuffer As DataTable
    Public objTypbuffer As DataTable
    Public objErrbuffer As DataTable
    Public objSSDIBuffer As DataTable
    Public colErrors As New List(Of EditError)
#End Region

#Region "Screen"
    Public g_pnlMain As Panel
    Public g_pnlAlternate As Panel
    Public g_cboSections As ComboBox
    Public g_Control As Control
    Public g_ErrorProvider As New ErrorProvider
    Public g_MessagePopup As PopUpMessage
    Public g_EditPopup As PopUpMessage
    Public g_MyComment As CommentPopUp
    Public g_HistologyICDO2LookupForm As HistoLookup
    Public g_HistologyICDO3LookupForm As HistoLookup
    Public g_ContextSensitive_HelpProvider As New HelpProvider
    Public g_NACCR_HelpProvider As New HelpProvider
    Public g_Local_HelpProvider As New HelpProvider
    Public g_Master_HelpProvider As New HelpProvider
    Public g_Report_HelpProvider As New HelpProvider
    Public g_TBChangedName As String
    Public g_TBSelectionStart As Integer
    Public ShowComboDropDownOnFocus As Boolean = True
    Public isF4KeyPressed As Boolean
    Public IsProgrammaticUpdate As Boolean
    ''' <summary>The names of the display-type sections that hold the SSDI fields.</summary>
    Public Const ssdiPnlName1 As String = "SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD"
    Public Const ssdiPnlName2 As String = "SSDI - 2018 FORWARD"
#End Region

#Region "Session"
    Public g_bLogOnSuccessful As Boolean
    Public g_bAdminPass As Boolean
    Public g_bAuditorPass As Boolean
    Public g_ConfirmExit As Boolean = True
    Public g_ConfirmBackup As Boolean = True
    Public g_bClosing As Boolean
    Public g_bShowEDITErrors As Boolean
    Public g_bShowFieldMsg As Boolean
    Public g_bShowMsgs As Boolean = True
    Public g_bMSGLoaded As Boolean
    Public g_bSwitchedDB As Boolean
    Public g_ExportExtractID As Integer
#End Region

#Region "The abstract on screen"
    Public g_iSelectedAbstract As Integer
    Public g_iStatus As Integer
    Public g_lDisplayID As Integer
    Public g_lDisplayType As Integer
    Public g_strFieldName As String = String.Empty
    Public g_strFirstTxtField As String = String.Empty
    Public g_strPaientName As String = String.Empty
    Public g_sMissingCritical() As String
    Public g_iEDITSErrorCount As Integer
    Public g_iAuditErrorCount As Integer
    Public g_iCSCalculation As Integer
    Public g_iSchemaNumber As Integer
    Public g_bNew As Boolean
    Public g_bAbstractChanged As Boolean
    Public g_IsChanged As Boolean
    Public g_bAbstractCopy As Boolean
    Public g_bLoadingAbstract As Boolean
    Public g_bUpdateDBMwAbs As Boolean
    Public g_bGetDefaultSSF As Boolean
    Public g_bRunningDefaultSSF As Boolean
    Public g_bCSInputChanged As Boolean
    Public g_bPre2004NoCS As Boolean
    Public g_bInvalidSchema As Boolean
    Public g_bProcessingDxDate As Boolean
    Public g_bRecvHemeWarning As Boolean
    Public g_bDXDateChg As Boolean
    Public g_bAgeChg As Boolean
    Public g_bBirthdateChg As Boolean
#End Region

#Region "Audit"
    Public g_bAudit As Boolean
    Public g_bCaseFind As Boolean
    Public g_bCCRAudit As Boolean
    Public g_bAuditComplete As Boolean
    Public g_bBlind As Boolean
    Public g_bBlindText As Boolean
    Public g_sAuditType As String = String.Empty
    Public g_strAuditDBName As String = String.Empty
    Public g_strAuditDBNameFull As String = String.Empty
#End Region

#Region "NAACCR item numbers"
    Public Const naaccrItem_Sex As Integer = 220
    Public Const naaccrItem_Age As Integer = 230
    Public Const naaccrItem_DxDate As Integer = 390
    Public Const naaccrItem_PriSite As Integer = 400
    Public Const naaccrItem_GradeAnaplasia As Integer = 440
    Public Const naaccrItem_Histo As Integer = 522
    Public Const naaccrItem_Behavior As Integer = 523
    Public Const naaccrItem_pstT As Integer = 880
    Public Const naaccrItem_pstN As Integer = 890
    Public Const naaccrItem_pstM As Integer = 900
    Public Const naaccrItem_pstStage As Integer = 910
    Public Const naaccrItem_pstDesc As Integer = 920
    Public Const naaccrItem_cliT As Integer = 940
    Public Const naaccrItem_cliN As Integer = 950
    Public Const naaccrItem_cliM As Integer = 960
    Public Const naaccrItem_cliStage As Integer = 970
    Public Const naaccrItem_cliDesc As Integer = 980
    Public Const naaccrItem_AJCCID As Integer = 995
    Public Const naaccrItem_SSFactor1 As Integer = 2880
    Public Const naaccrItem_SSFactor2 As Integer = 2890
    Public Const naaccrItem_SSFactor3 As Integer = 2900
    Public Const naaccrItem_SSFactor4 As Integer = 2910
    Public Const naaccrItem_SSFactor5 As Integer = 2920
    Public Const naaccrItem_SSFactor6 As Integer = 2930
    Public Const naaccrItem_SSFactor7 As Integer = 2861
    Public Const naaccrItem_SSFactor8 As Integer = 2862
    Public Const naaccrItem_SSFactor9 As Integer = 2863
    Public Const naaccrItem_SSFactor10 As Integer = 2864
    Public Const naaccrItem_SSFactor11 As Integer = 2865
    Public Const naaccrItem_SSFactor12 As Integer = 2866
    Public Const naaccrItem_SSFactor13 As Integer = 2867
    Public Const naaccrItem_SSFactor14 As Integer = 2868
    Public Const naaccrItem_SSFactor15 As Integer = 2869
    Public Const naaccrItem_SSFactor16 As Integer = 2870
    Public Const naaccrItem_SSFactor17 As Integer = 2871
    Public Const naaccrItem_SSFactor18 As Integer = 2872
    Public Const naaccrItem_SSFactor19 As Integer = 2873
    Public Const naaccrItem_SSFactor20 As Integer = 2874
    Public Const naaccrItem_SSFactor21 As Integer = 2875
    Public Const naaccrItem_SSFactor22 As Integer = 2876
    Public Const naaccrItem_SSFactor23 As Integer = 2877
    Public Const naaccrItem_SSFactor24 As Integer = 2878
    Public Const naaccrItem_SSFactor25 As Integer = 2879
    Public Const naaccrItem_SchemaID As Integer = 3800
    Public Const naaccrItem_SDisc1 As Integer = 3926
    Public Const naaccrItem_SDisc2 As Integer = 3927
    Public Const naaccrItem_SDisc3 As Integer = 3928
#End Region

#Region "Windows"
    ''' <summary>EM_GETLINECOUNT: the number of lines of a multi-line edit control.</summary>
    Public Const EM_GETLINECOUNT As Integer = &HBA

    Public Declare Function SendMessageINT Lib "user32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer
#End Region

End Module
