''' <summary>
''' The connections the program sets, the settings it reads and the dictionaries it prints
''' from. The program hands the DAL new, closed connections; each is opened when it is set.
''' </summary>
Partial Public Class DataManager

    Private sLanguage As String
    Private DBDisplayHandler As DisplayHandler

#Region "Properties"

    ''' <summary>
    ''' The registry database (Absplus.mdb): abstracts, audits, users, logs.
    ''' </summary>
    Public Property conAbsPlus As OleDbConnection
        Get
            Return _conAbsPlus
        End Get
        Set(value As OleDbConnection)
            _conAbsPlus = OpenConnection(value)
        End Set
    End Property

    ''' <summary>
    ''' The custom database (Custom.mdb): options, layouts, displays, NAACCR parameters.
    ''' </summary>
    Public Property conCustom As OleDbConnection
        Get
            Return _conCustom
        End Get
        Set(value As OleDbConnection)
            _conCustom = OpenConnection(value)
        End Set
    End Property

    ''' <summary>
    ''' The master database (Master.mdb): lookup tables, versions, help files.
    ''' </summary>
    Public Property conMaster As OleDbConnection
        Get
            Return _conMaster
        End Get
        Set(value As OleDbConnection)
            _conMaster = OpenConnection(value)
        End Set
    End Property

    ''' <summary>
    ''' The local database (Local.mdb): doctors and hospitals.
    ''' </summary>
    Public Property conLocal As OleDbConnection
        Get
            Return _conLocal
        End Get
        Set(value As OleDbConnection)
            _conLocal = OpenConnection(value)
        End Set
    End Property

    Public Property Language() As String
        Get
            Return sLanguage
        End Get
        Set(ByVal value As String)
            sLanguage = value
        End Set
    End Property

    Public Property pDBDisplayHandler() As DisplayHandler
        Get
            Return DBDisplayHandler
        End Get
        Set(ByVal value As DisplayHandler)
            DBDisplayHandler = value
        End Set
    End Property

#End Region

#Region "NAACCR parameters, versions and options"

    ''' <summary>
    ''' The NAACCRParameters row of the current layout (1) or of the previous one (2).
    ''' </summary>
    Public Function GetNAACCRParameters(Optional ByVal current As Integer = 1) As DataTable
        Dim cmd As New OleDbCommand("SELECT * FROM NAACCRParameters WHERE [current] = ?", _conCustom)
        Dim da As New OleDbDataAdapter(cmd)
        Dim dt As New DataTable("NAACCRParameters")
        Try
            cmd.Parameters.AddWithValue("@current", current)
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetNAACCRParameters", ex.Message, True)
            Throw
        Finally
            da.Dispose()
            cmd.Dispose()
        End Try
    End Function

    Public Function GetCurrentNACCRParameters() As DataTable
        Return GetNAACCRParameters(1)
    End Function

    Public Function GetPreviousNACCRParameters() As DataTable
        Return GetNAACCRParameters(2)
    End Function

    ''' <summary>
    ''' The Database_Version row of the master database.
    ''' </summary>
    Public Function ReadDatabaseVersions() As DataSet
        Return New DBManager(_conAbsPlus, _conCustom, _conMaster).ReadDatabaseVersions()
    End Function

    Public Sub UpdateDatabaseVersions(ByVal bsuppress As Boolean)
        Call New DBManager(_conAbsPlus, _conCustom, _conMaster).UpdateDatabaseVersions(bsuppress)
    End Sub

    ''' <summary>
    ''' The one DBOption row.
    ''' </summary>
    Public Function ReadDBOptions() As DataTable
        Return New DBManager(_conAbsPlus, _conCustom, _conMaster).ReadDBOptions()
    End Function

    ''' <summary>
    ''' Saves an abstract entered on the screen (the layout table with its values) as a new one
    ''' and returns its number. SaveV210Abstract does the work, given the screen's values as items.
    ''' </summary>
    Public Function SaveNewAbstract(ByVal AbsRefID As Long, ByVal objNAACCRLayout As DataTable, ByVal UserID As String, ByVal iStatus As Int32, ByVal sNAACCRVer As String) As Long
        Dim dtItems As New DataTable("AbstractsItemsValues")
        dtItems.Columns.Add("NAACCRItemNumber")
        dtItems.Columns.Add("XML_NAACCR_ID")
        dtItems.Columns.Add("FieldValue")
        For Each drField As DataRow In objNAACCRLayout.Rows
            dtItems.Rows.Add(drField("FieldNumber"), String.Empty, drField("FieldValue"))
        Next
        Return SaveV210Abstract(dtItems, objNAACCRLayout, UserID, iStatus, sNAACCRVer)
    End Function

#End Region

#Region "Print and export dictionaries"

    ''' <summary>
    ''' An empty table with a column for every field of the display (in field order) and
    ''' AbsRefID; the names also go into sFields.
    ''' </summary>
    Private Function GetDisplayColumnsTable(ByVal strDictionaryTable As String, ByVal DisplayID As Integer, ByVal sTableName As String, ByRef sFields() As String) As DataTable
        Dim dtColumns As New DataTable(sTableName)
        Dim cmd As New OleDbCommand With {.Connection = _conCustom}
        Dim rdr As OleDbDataReader = Nothing
        Dim lstFields As New List(Of String)
        Try
            If String.IsNullOrEmpty(strDictionaryTable) Then
                cmd.CommandText = "SELECT controltablename FROM naaccrparameters WHERE [current] = 1"
                strDictionaryTable = CStr(cmd.ExecuteScalar)
            End If
            ' The table name comes from NAACCRParameters or the settings, not from the user.
            cmd.CommandText = String.Format("SELECT {0}.FieldName FROM displayfields, {0} WHERE {0}.naaccr_item_no = displayfields.naaccr_item_no AND displayfields.displayid = ? AND displayfields.fieldsequence > 0 ORDER BY displayfields.fieldsequence", strDictionaryTable)
            cmd.Parameters.AddWithValue("@displayid", DisplayID)
            rdr = cmd.ExecuteReader
            While rdr.Read
                Dim sName As String = CStr(rdr("FieldName"))
                If Not dtColumns.Columns.Contains(sName) Then
                    dtColumns.Columns.Add(sName)
                    lstFields.Add(sName)
                End If
            End While
            If Not dtColumns.Columns.Contains("AbsRefID") Then dtColumns.Columns.Add("AbsRefID")
            sFields = lstFields.ToArray
            Return dtColumns
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetDisplayColumnsTable", ex.Message, True)
            Throw
        Finally
            If rdr IsNot Nothing Then rdr.Close()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The table the abstracts to print are read into (GetAbstractForExport fills a row each).
    ''' </summary>
    Public Function GetPrintDictionary(ByVal strDictionaryTable As String, ByVal DisplayID As Integer) As DataTable
        Dim sFields() As String = Nothing
        Return GetDisplayColumnsTable(strDictionaryTable, DisplayID, "Print", sFields)
    End Function

    Public Function GetAuditPrintDictionary(ByVal strDictionaryTable As String, ByVal DisplayID As Integer) As DataTable
        Dim sFields() As String = Nothing
        Return GetDisplayColumnsTable(strDictionaryTable, DisplayID, "AuditPrint", sFields)
    End Function

    Public Function GetTumorPrintDictionary(ByVal DisplayID As Integer) As DataTable
        Dim sFields() As String = Nothing
        Return GetDisplayColumnsTable(String.Empty, DisplayID, "TumorPrint", sFields)
    End Function

    Public Function GetAuditExtractDelimitedDictionary(ByVal DisplayID As Integer, ByRef sFields() As String) As DataTable
        Return GetDisplayColumnsTable(String.Empty, DisplayID, "AuditExtract", sFields)
    End Function

#End Region

End Class
