' Holds the program-wide shared state: paths, the configuration and connection objects, a logger,
' data-access helpers, NAACCR layout and dictionary tables, and help settings. Because a module's
' members are shared, every caller reads and writes the same instances, so a value set in one
' place, such as the connection or the layout dictionary, is what later code sees. Fields with
' initializers are set up when the module is first touched, including the two resource-string
' lookups.
Imports System.IO
Imports System.Runtime.InteropServices
Imports AbstractPlus.EditHelper
Imports AbstractPlus.Utility
Imports AbstractPlus.Common
Imports AbstractPlus.NAACCRLayout
Imports AbstractPlus.Entities
Imports System.Collections.Generic
Imports System.Data.OleDb


Module GlobalVariables


    Public g_AccessDatabasePath As String

    Friend g_iCSCalculation As Integer  'zero - no calculation, 1 - TNM 1982 (140), 2 - TNM 3rd edition (150), 3 - TNM 4th edition (160), 4 - TNM 5th edition (170). 5 - TNM 6th edition (200),  6 - TNM 7th edition (210)  

    Public Const VAL_CS_UNKNOW_YEAR = 9999
    Public Const VAL_CS_NOT_APPLICABLE = 8888
    Public Const STR_Registry_ID = "RegistryID"
    Public Const STR_Rep_Hosp = "RepHosp"
    Public Const PAD_ZEROS_FORMAT = "Y"

    Public Const BLANK_VALUE_FORMAT = "B"


    ''' <summary>
    ''' Fixed-length text block where VBFixedString sets the length used by VB file I/O and
    ''' MarshalAs ByValTStr sets the inline size when marshaled, so both attributes carry the same
    ''' 16 or 64 character width.
    ''' </summary>
    Structure NConversion_Info

        <VBFixedString(16), MarshalAs(UnmanagedType.ByValTStr, sizeconst:=16)> Dim version As String
        <VBFixedString(16), MarshalAs(UnmanagedType.ByValTStr, sizeconst:=16)> Dim datecreated As String
        <VBFixedString(16), MarshalAs(UnmanagedType.ByValTStr, sizeconst:=16)> Dim timecreated As String
        <VBFixedString(64), MarshalAs(UnmanagedType.ByValTStr, sizeconst:=64)> Dim credit As String
        <VBFixedString(16), MarshalAs(UnmanagedType.ByValTStr, sizeconst:=16)> Dim csversion As String
        <VBFixedString(64), MarshalAs(UnmanagedType.ByValTStr, sizeconst:=64)> Dim cstimestamp As String

    End Structure


    Friend objEditHelper As EditHelper.EditHelper

    Friend objDisplayHandler As DisplayHandler


    Friend config As AbstractPlus.Common.MyConfig

    Friend dbConn As DBConnection

    ''' <summary>
    ''' Declared without As, so as a module field it is typed Object while holding the directory
    ''' path string.
    ''' </summary>
    Friend g_ApplicationPath = My.Application.Info.DirectoryPath
    Friend log As New Logger
    Friend configFilePath As String = ""
    Friend logfileFilePath As String = ""
    Friend dal As New DataAccessLayer


    Friend objApp As New ApplicationSetting
    Friend dtLayout As New DataTable


    Friend dictNAACCRLayout As New Dictionary(Of Integer, NAACCRDictionaryItem)

    Friend controlTable As New DataTable("ControlTable")


    Friend NAACCR_RECORD_VERSION As Integer = 210
    Friend PrevControlTableName As String = "NCCRV180"


    ''' <summary>
    ''' ResourceManager.GetString returns Nothing when the key is absent and looks the value up in
    ''' the current UI culture at module initialization.
    ''' </summary>
    Public LanguageEnglishType As String = My.Resources.AUResources.ResourceManager.GetString("LanguageEnglishType")  'This will force to put English as one of the language regarding the Lookup files.

    Public YearFormat As String = My.Resources.AUResources.ResourceManager.GetString("YearFormat")

    Friend objDictionary_Prev As New DataTable
    Friend objDictionary_Current As New DataTable


    Friend logRootFolder As String
    Friend logSystemFolder As String
    Friend logReviewableFolder As String


    Friend logFile As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "AbstractPlus", "Logs", "System", "AutoupgradeLog.txt")

    ''' <summary>
    ''' A second DataAccessLayer instance separate from dal, just as g_objApp is separate from
    ''' objApp, so state set on one is not seen through the other.
    ''' </summary>
    Friend objDatamanager As New DataAccessLayer

    Public g_objAppConfig As New AbstractPlus.Utility.AppConfig
    Public g_objHelpFile As New HelpFile
    Public g_ghpContextSensitiveHelpProvider As New HelpProvider

    Friend g_objApp As New ApplicationSetting



End Module
