''' <summary>
''' The program sets the four connections once (conAbsPlus, conCustom, conMaster, conLocal) and
''' calls the lookups without one: each call below hands on to the method above with the
''' database its table lives in. Lookup and code tables are in Master; hospital, doctor and
''' custom-field tables (the second connection of the grid lookups) in Local; display sections in
''' Custom.
''' </summary>
Partial Public Class LookupsHandler

    Private _conAbsPlus As OleDbConnection
    Private _conCustom As OleDbConnection
    Private _conMaster As OleDbConnection
    Private _conLocal As OleDbConnection

    Public Property conAbsPlus As OleDbConnection
        Get
            Return _conAbsPlus
        End Get
        Set(value As OleDbConnection)
            _conAbsPlus = OpenConnection(value)
        End Set
    End Property

    Public Property conCustom As OleDbConnection
        Get
            Return _conCustom
        End Get
        Set(value As OleDbConnection)
            _conCustom = OpenConnection(value)
        End Set
    End Property

    Public Property conMaster As OleDbConnection
        Get
            Return _conMaster
        End Get
        Set(value As OleDbConnection)
            _conMaster = OpenConnection(value)
        End Set
    End Property

    Public Property conLocal As OleDbConnection
        Get
            Return _conLocal
        End Get
        Set(value As OleDbConnection)
            _conLocal = OpenConnection(value)
        End Set
    End Property

    Public Function GetSiteSp(ByVal strTable As String, ByVal strValue As String) As String
        Return GetSiteSp(strTable, strValue, _conMaster)
    End Function

    Public Function GetPSite(ByVal strPSite As String) As String
        Return GetPSite(strPSite, _conMaster)
    End Function

    Public Function GetHistTypeICDO2Desc(ByVal strHistTypeICDO2 As String, ByVal strBehaviorICDO2 As String) As String
        Return GetHistTypeICDO2Desc(strHistTypeICDO2, strBehaviorICDO2, _conMaster)
    End Function

    Public Function GetHistTypeICDO3Desc(ByVal strHistTypeICDO3 As String, ByVal strBehaviorICDO3 As String) As String
        Return GetHistTypeICDO3Desc(strHistTypeICDO3, strBehaviorICDO3, _conMaster)
    End Function

    Public Function GetCountyDesc(ByVal strCountyID As String, ByVal strStateID As String) As String
        Return GetCountyDesc(strCountyID, strStateID, _conMaster)
    End Function

    Public Function GetBPCountry(ByVal strCountry As String) As String
        Return GetBPCountry(strCountry, _conMaster)
    End Function

    Public Function GetDPCountry(ByVal strCountry As String) As String
        Return GetDPCountry(strCountry, _conMaster)
    End Function

    Public Function GetSex(ByVal strSex As String) As String
        Return GetSex(strSex, _conMaster)
    End Function

    ''' <summary>The display's sections with the SectionID the entry screen tags them with, in section order.</summary>
    Public Function GetDistinctSections(ByVal iDisplayType As Short) As DataSet
        Dim ds As New DataSet
        Using command As New OleDbCommand("SELECT DISTINCT d.SectionName, s.SectionID, s.SectionOrder FROM DisplayFields d LEFT JOIN Sections s ON d.SectionName = s.SectionName WHERE d.DisplayID = ? ORDER BY s.SectionOrder, s.SectionID", _conCustom)
            command.Parameters.AddWithValue("@DisplayID", iDisplayType)
            ds.Tables.Add(New DataTable)
            Using da As New OleDbDataAdapter(command)
                da.Fill(ds.Tables(0))
            End Using
        End Using
        Return ds
    End Function

    Public Function GetLookup(ByVal NAACCRItemNumber As Integer, ByVal strTable As String) As DataTable
        Return GetLookup(NAACCRItemNumber, strTable, _conMaster, _conLocal)
    End Function

    Public Function GetGridLookup(ByVal strTable As String, ByVal MatchString As String, ByVal IsCustomField As Boolean) As DataSet
        Return GetGridLookup(strTable, MatchString, IsCustomField, _conMaster, _conLocal)
    End Function

    Public Function ValidateGridLookup(ByVal strTable As String, ByVal MatchString As String, ByVal IsCustomField As Boolean) As Boolean
        Return ValidateGridLookup(strTable, MatchString, IsCustomField, _conMaster, _conLocal)
    End Function

    Public Function ValidateCountyKeys(ByVal State As String, ByVal MatchString As String) As Boolean
        Return ValidateCountyKeys(State, MatchString, _conMaster)
    End Function

    Public Function ValidatePSiteRecord(ByVal sPSite As String) As Boolean
        Return ValidatePSiteRecord(sPSite, _conMaster)
    End Function

    Public Function ValidateHistology2Record(ByVal strHistTypeICDO2 As String) As Boolean
        Return ValidateHistology2Record(strHistTypeICDO2, _conMaster)
    End Function

    Public Function ValidateHistology3Record(ByVal strHistTypeICDO3 As String) As Boolean
        Return ValidateHistology3Record(strHistTypeICDO3, _conMaster)
    End Function

End Class
