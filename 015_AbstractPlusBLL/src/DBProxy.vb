' Gives callers one entry point over three collaborators: a DataManager for settings and
' maintenance, a DisplayHandler for screen layouts, and a NAACCR dictionary that maps item numbers
' to control-table positions. GetApplicationOptions copies the first row of several settings
' tables into an ApplicationSetting. The three table builders fetch layout rows and write each
' field's control-table index into FieldIndex. GetDataEntryTable also loads the XML data
' dictionaries to fill each field's FieldStart. Every public method logs any exception as an error
' and rethrows it, so callers still see the failure.
Option Explicit On
Option Infer On

Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports System.Windows.Forms
Imports AbstractPlus.DAL
Imports AbstractPlus.Entities
Imports AbstractPlus.Logger
Imports XMLExchangePlus
Imports AbstractPlus.EDITS50Wrapper

<CLSCompliant(False)>
Public Class DBProxy
    ''' <summary>
    ''' These collaborators stay Nothing until the matching property is set, and most methods below
    ''' use them directly, so they must be assigned before those calls.
    ''' </summary>
    Private objDBManager As DataManager
    Private objDisplayHandler As DisplayHandler
    Private objNAACCRDict As NAACCRDictionary
    Private _conAbsPlus As OleDbConnection
    Private _conCustom As OleDbConnection
    Private _conMaster As OleDbConnection

    ''' <summary>
    ''' Only stores the three connections; the collaborators above are supplied separately through
    ''' the properties.
    ''' </summary>
    Sub New(ByVal conLocal As OleDbConnection, ByVal conCustom As OleDbConnection, ByVal conMaster As OleDbConnection)
        _conAbsPlus = conLocal
        _conCustom = conCustom
        _conMaster = conMaster
    End Sub

    Public Property pDBManager() As DataManager
        Get
            Return objDBManager
        End Get
        Set(value As DataManager)
            objDBManager = value
        End Set
    End Property

    Public Property pDBDisplayHandler() As DisplayHandler
        Get
            Return objDisplayHandler
        End Get
        Set(value As DisplayHandler)
            objDisplayHandler = value
        End Set
    End Property

    Public Property pDBNAACCR() As NAACCRDictionary
        Get
            Return objNAACCRDict
        End Get
        Set(ByVal value As NAACCRDictionary)
            objNAACCRDict = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the caller's object in place (ByRef) and also returns it. If any read fails, the
    ''' object is left partly filled and the exception is rethrown.
    ''' </summary>
    Public Function GetApplicationOptions(ByRef app As ApplicationSetting, ByVal cn1 As OleDbConnection, ByVal cn2 As OleDbConnection, ByVal cn3 As OleDbConnection) As ApplicationSetting
        Dim dataAppSetting As New DataTable
        Dim dataDBOption As New DataTable
        Dim dataDBVer As New DataTable
        Try
            'NAACCR PARAMS
            Dim dr As DataRow = objDBManager.GetCurrentNACCRParameters.Rows(0)
            With app
                .EditsMetafile = CStr(dr("NAACCRMETAFILE"))
                .DictionaryTable = CStr(dr("ControlTableName"))
                .VersionIDColumn = CInt(dr("ColVersionID"))
                .RecordLength = CInt(dr("LenAbstract"))
                .ConfidentialRecordLength = CInt(dr("LenConfidential"))
                .IncidenceRecordLength = CInt(dr("LenIncidence"))
                .RecordVersion = CStr(dr("NAACCRVersion"))

                'PREVIOUS NAACCR PARAMS
                dr = objDBManager.GetPreviousNACCRParameters.Rows(0)
                .PrevVersionIDColumn = CInt(dr("ColVersionID"))
                .PrevRecordLength = CInt(dr("LenAbstract"))
                .PrevNAACCRVersion = CStr(dr("NAACCRVersion"))
                .PrevDictionaryTable = CStr(dr("ControlTableName"))

                'DATABASE VERSIONS
                dr = objDBManager.ReadDatabaseVersions.Tables(0).Rows(0)
                .NorthConVersion = CStr(dr("NorthConVersion"))
                .CSVersion = CStr(dr("CSVersion"))
                .EDITSVersion = CStr(dr("EDITS_Version"))

                'DB OPTIONS
                dr = objDBManager.ReadDBOptions.Rows(0)
                .AutoFillAbstractor = CBool(dr("AutoFillAbstractor"))
                .AutoFillAge = CInt(dr("AutoFillAge"))
                .AutoFillVendor = CBool(dr("AutoFillVendor"))
                .AutoDatabaseUpdate = CBool(dr("AutoUpgrade"))
                .CopyDx = CBool(dr("CopyDx"))
                .ChangeDtCaseCompleted = CBool(dr("ChangeDtCaseCompleted"))
                .PIDvsSSN = CBool(dr("PID"))
                .DefaultExportFormat = CStr(dr("DefaultExportFormat"))
                .EnforceStgPswd = CBool(dr("EnforceStrongPasswords"))
                .ExportPswProtect = CInt(dr("ExportAllAbstracts"))
                ' ToString turns DBNull into an empty string, so these text settings come back as
                ' "" instead of failing as CStr would.
                .DfltPolicyDesc = dr("DefaultPolicyDesc").ToString
                .DfltExpression = dr("DefaultExpression").ToString
                ' The value goes through text before CInt; a DBNull becomes "" and CInt("")
                ' throws, so these numeric columns must hold a value.
                .PasswordHistory = CInt(dr("KeepPswdHistory").ToString)
                .PswdExpires = CInt(dr("PasswordExpires"))
                .PolicyDesc = dr("PolicyDesc").ToString
                .RegExpression = dr("RegularExpression").ToString
                .ChallengeQuestions = CInt(dr("ChallengeQuestions").ToString)
                .TotalChallengeQuestions = CInt(dr("TotalChallengeQuestions").ToString)
                .ShowEDITErrors = CBool(dr("ShowEDITSErrors").ToString)
                .ShowFieldMsg = CBool(dr("ShowFieldMsg").ToString)
                .ReportState = dr("ReportState").ToString
                .ReportDateFormat = dr("ReportDateFormat").ToString
            End With
            Return app
        Catch ex As Exception
            Log.Write("AbstractPlus.BLL\DBProxy.GetApplicationOptions", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Loads the base XML dictionary plus up to two optional user dictionaries and marks every item
    ''' selected. It then fetches the layout rows for DisplayID and User and fills FieldIndex from
    ''' the control table and FieldStart from the XML dictionary. The result is returned as a new
    ''' table sorted by FieldSection.
    ''' </summary>
    Public Function GetDataEntryTable(ByRef dictionary As DataTable, ByVal DisplayID As Integer, ByVal cn As OleDbConnection, ByVal User As String) As DataTable
        Try
            Dim dtdictionary As DataTable
            Dim dtDataEntry As DataTable
            Dim i, Index As Integer
            Dim message As String
            Dim aDict(0) As String
            Dim count As Integer = 0
            Dim xmlDict As New XMLExchangePlus.NAACCRDictionary

            Dim UserDictionaryFileName1 As String = ""
            ' A configured path counts only if it names a file; a directory is dropped. A path
            ' that does not exist makes File.GetAttributes throw, which ends the whole call
            ' through the Catch.
            If AbstractPlus.Common.NAACCRDictionary.UserDictCurrentFilename.Trim <> "" Then
                UserDictionaryFileName1 = Path.GetFileName(AbstractPlus.Common.NAACCRDictionary.UserDictCurrentFilename)
                Dim attr = File.GetAttributes(AbstractPlus.Common.NAACCRDictionary.UserDictCurrentFilename)
                If Not attr.HasFlag(FileAttributes.Directory) Then
                    count += 1
                Else
                    UserDictionaryFileName1 = ""
                End If
            End If

            Dim UserDictionaryFileName2 As String = ""
            If AbstractPlus.Common.NAACCRDictionary.RegistryPlusDictionaryFilename.Trim <> "" Then
                UserDictionaryFileName2 = Path.GetFileName(AbstractPlus.Common.NAACCRDictionary.RegistryPlusDictionaryFilename)
                Dim attr = File.GetAttributes(AbstractPlus.Common.NAACCRDictionary.RegistryPlusDictionaryFilename)
                If Not attr.HasFlag(FileAttributes.Directory) Then
                    count += 1
                Else
                    UserDictionaryFileName2 = ""
                End If
            End If

            ' aDict is sized to the number of usable files. For example, if only the Registry Plus
            ' file exists, count is 1 and its path goes into aDict(0). When count is 0, the
            ' initial one-slot array stays with an empty slot.
            If count = 1 Then
                Dim arr1(0) As String
                aDict = arr1
            End If
            If count = 2 Then
                Dim arr2(1) As String
                aDict = arr2
            End If

            Dim dict As New XMLExchangePlus.NAACCRDictionary

            ' The sample layout file is found relative to the process's current directory, so a
            ' different working directory changes which file is read.
            Dim editsLayout As String = System.IO.Path.Combine(Environment.CurrentDirectory, "Imports\XML\", "AP_V210_Sample-Abstracts_01.xml")
            If UserDictionaryFileName1.Length > 0 AndAlso UserDictionaryFileName2.Length > 0 Then
                ' If(x, "") replaces a Nothing filename with an empty string.
                aDict(0) = If(AbstractPlus.Common.NAACCRDictionary.UserDictCurrentFilename, "")
                aDict(1) = If(AbstractPlus.Common.NAACCRDictionary.RegistryPlusDictionaryFilename, "")
                Log.Write("AbstractPlus.BLL\DBProxy.GetDataEntryTable ", "Loaded User and Registry Plus Dictionary", True)
            Else
                If UserDictionaryFileName1.Length > 0 Then
                    aDict(0) = If(AbstractPlus.Common.NAACCRDictionary.UserDictCurrentFilename, "")
                    Log.Write("AbstractPlus.BLL\DBProxy.GetDataEntryTable ", "XMLExchangePlus.NAACCRDictionary loaded", True)
                Else
                    If UserDictionaryFileName2.Length > 0 Then
                        aDict(0) = If(AbstractPlus.Common.NAACCRDictionary.RegistryPlusDictionaryFilename, "")
                        Log.Write("AbstractPlus.BLL\DBProxy.GetDataEntryTable ", "Created Dictionary array", True)
                    End If
                End If
            End If
            ' Returns the merged items keyed by XML id; that lookup later supplies FieldStart for
            ' each layout row.
            Dim dictServer As Dictionary(Of String, NAACCRItem) = xmlDict.LoadDictionary(AbstractPlus.Common.NAACCRDictionary.BaseDictCurrentFilename, True, aDict)
            ' Every item is flagged Selected before the converter below is built from this same
            ' dictionary object.
            For Each l As KeyValuePair(Of String, NAACCRItem) In xmlDict._dictionaryItems
                l.Value.Selected = True ' Here we fake that all fields were selected
            Next

            Dim y = New XmlToFlatConverter(xmlDict, editsLayout).ReadEditsLayout(AbstractPlus.Common.NAACCRDictionary.LayoutName, AbstractPlus.Common.NAACCRDictionary.MetaFileName)
            dtdictionary = objDisplayHandler.GetDataEntryTable(DisplayID, User)

            'The method below, handles both situations if user update NAACCR dictionary or not 
            For Index = 0 To dtdictionary.Rows.Count - 1      'RETURN INDEX TO EACH FIELD NUMBER
                If dtdictionary.Rows(Index).Item("FieldNumber") = 9617 Then
                End If
                ' Returns -1 when the number is not in the caller's control table. Unlike
                ' GetDisplayEntryTable, that -1 is stored as-is rather than rejected.
                Dim id As Integer = objNAACCRDict.GetIndexByNAACCRNumber(CStr(dtdictionary.Rows(Index)("FieldNumber")), dictionary)
                Log.Write("AbstractPlus.BLL\DBProxy.GetDataEntryTable ", "NAACCR Item: " & dtdictionary.Rows(Index)("FieldNumber").ToString & " Index: " & id, False)
                dtdictionary.Rows(Index)("FieldIndex") = id
                ' Rows with an XmlId take their FieldStart from the dictionary's ColumnStart. Ids
                ' the dictionary lacks keep their existing FieldStart and are only logged.
                If Not dtdictionary.Rows(Index)("XmlId").ToString = "" Then
                    Dim xmlID As String = CStr(dtdictionary.Rows(Index)("XmlId"))
                    message = "NAACCR Item: " & dtdictionary.Rows(Index)("FieldNumber") &
                        " Field Name: " & dtdictionary.Rows(Index)("FieldName").ToString &
                        " XML ID: " & xmlID

                    Dim it As New NAACCRItem
                    message = "XML ID:" + xmlID
                    ' TryGetValue sets it to Nothing when the key is absent, which is what the
                    ' check below relies on.
                    dictServer.TryGetValue(xmlID, it)

                    If it IsNot Nothing Then
                        dtdictionary.Rows(Index)("FieldStart") = dictServer(xmlID).ColumnStart
                    Else
                        Log.Write("AbstractPlus.BLL\DBProxy.GetDataEntryTable ", message + " Item doesn't exists in Data Dictionaries", True)
                    End If

                Else
                    message = "NAACCR Item: " & dtdictionary.Rows(Index)("FieldNumber") &
                        " Field Name: " & dtdictionary.Rows(Index)("FieldName").ToString & " XML ID is empty"
                    Log.Write("AbstractPlus.BLL\DBProxy.GetDataEntryTable ", message + " doesn't exists in DBTable", True)
                    ' Shows one modal box per row with no XmlId; the loop waits for the user and
                    ' then goes on to the next row.
                    MessageBox.Show(message)
                End If
            Next
            ' ToTable copies the sorted view, so the returned table is in FieldSection order while
            ' dtdictionary keeps its original order.
            dtdictionary.DefaultView.Sort = "FieldSection"
            Dim dataView As DataView = dtdictionary.DefaultView
            dtDataEntry = dataView.ToTable

            Return dtDataEntry
        Catch ex As Exception
            Log.Write("AbstractPlus.BLL\DBProxy.GetDataEntryTable ", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same index mapping as GetDataEntryTable without the XML dictionary step, but strict. The
    ''' first field number missing from the control table throws an error naming it and DisplayID,
    ''' and rows already processed keep their new FieldIndex.
    ''' </summary>
    Public Function GetDisplayEntryTable(ByRef dictionary As DataTable, ByVal DisplayID As Integer, ByVal cn As OleDbConnection) As DataTable
        Try
            Dim dtdictionary As DataTable
            Dim Index As Integer
            dtdictionary = objDisplayHandler.GetDisplayEntryTable(DisplayID)

            'The method below, handles both situations if user update NAACCR dictionary or not 
            For Index = 0 To dtdictionary.Rows.Count - 1      'RETURN INDEX TO EACH FIELD NUMBER
                Dim id As Integer = objNAACCRDict.GetIndexByNAACCRNumber(CStr(dtdictionary.Rows(Index)("FieldNumber")), dictionary)
                If id = -1 Then
                    Throw New Exception("NAACCR Item No =" & dtdictionary.Rows(Index)("FieldNumber") & _
                        " included in DispalyID = " & DisplayID & " was not found in the control table")
                End If
                dtdictionary.Rows(Index)("FieldIndex") = id
            Next
            Return dtdictionary
        Catch ex As Exception
            Log.Write("AbstractPlus.BLL\DBProxy.GetDisplayEntryTable ", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps audit-comment layout rows to control-table indexes without checking them, so a missing
    ''' item leaves FieldIndex at -1.
    ''' </summary>
    Public Function GetAuditCommentDataEntryTable(ByRef dictionary As DataTable, ByVal DisplayID As Integer, ByVal cn As OleDbConnection) As DataTable
        Try
            Dim dtdictionary As DataTable
            Dim Index As Integer
            dtdictionary = objDisplayHandler.GetAuditCommentDataEntryTable(DisplayID)

            'The method below, handles both situations if user update NAACCR dictionary or not 
            For Index = 0 To dtdictionary.Rows.Count - 1      'RETURN INDEX TO EACH FIELD NUMBER
                Dim id As Integer = objNAACCRDict.GetIndexByNAACCRNumber(CStr(dtdictionary.Rows(Index)("FieldNumber")), dictionary)
                dtdictionary.Rows(Index)("FieldIndex") = id
            Next
            Return dtdictionary
        Catch ex As Exception
            Log.Write("AbstractPlus.BLL\DBProxy.GetAuditCommentDataEntryTable ", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Splits each edit exception into two parallel arrays, so index i of editOptions and editNames
    ''' describes the same exception when they are passed to the display handler.
    ''' </summary>
    Public Sub SaveEditExceptions(ByVal objEdset As Editset, ByVal DisplayID As Integer, ByVal cn As OleDbConnection)
        Try
            Dim cExceptions As Integer = objEdset.EditsetExceptions.Count
            Dim i As Integer
            Dim editOptions(cExceptions) As Integer
            Dim editNames(cExceptions) As String
            For i = 0 To cExceptions - 1
                editOptions(i) = objEdset.EditsetExceptions(i).EditOption
                editNames(i) = objEdset.EditsetExceptions(i).EditName
            Next
            objDisplayHandler.SaveEditExceptions(editOptions, editNames, DisplayID)
        Catch ex As Exception
            Log.Write("AbstractPlus.BLL\DBProxy.SaveEditExceptions ", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Public Sub CompressDatabases(ByVal strPassword As String, ByVal cn As OleDbConnection)
        Try
            ' With no connection this does nothing; otherwise the password and connection go to
            ' the DataManager.
            If Not cn Is Nothing Then
                objDBManager.CompressDatabases(strPassword, cn)
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus.BLL\DBProxy.CompressDatabases ", ex.Message, True)
            Throw ex
        End Try
    End Sub


End Class
