' Looks up display labels and code lists in OLE DB lookup tables for data-entry screens, and
' checks whether entered codes exist in those tables. Each method builds its own command on a
' connection passed in by the caller, and reads either with a data reader or by filling a
' DataTable through an adapter. On error it logs under its own method name and rethrows, and in
' Finally it closes the reader or disposes its objects. The caller keeps ownership of the
' connections. GetLookup and GetGridLookup share a two-pass pattern: count the table's rows, read
' the sort rule from tblcontrol on the second connection, then query again with ORDER BY set from
' that rule. The only state is the ApplicationSetting behind pApp, which no lookup method here
' reads.
Partial Public Class LookupsHandler

    ''' <summary>
    ''' Backing field for pApp; none of the query methods in this class read or change it.
    ''' </summary>
    Private app As ApplicationSetting

    Public Property pApp As ApplicationSetting
        Get
            Return app
        End Get
        Set(ByVal value As ApplicationSetting)
            app = value
        End Set
    End Property

    'Returns the label of the site specific factor
    Public Function GetSiteSp(ByVal strTable As String, ByVal strValue As String, ByVal cn As OleDbConnection) As String

        ' A blank table name or value returns "" before any SQL is built. Trim is called on both
        ' arguments, so neither may be Nothing.
        If strTable.Trim = "" Or strValue.Trim = "" Then
            Return ""
        End If

        ' The table name is joined into the SQL text, while the value goes through the positional
        ' ? placeholder. OLE DB binds parameters by position, so the "@value" name is only a
        ' label.
        Dim command As OleDbCommand = New OleDbCommand( _
                    "SELECT " & My.Resources.LabelField & " FROM " & strTable & " WHERE value = ?", cn)
        command.Parameters.AddWithValue("@value", strValue)

        ' ExecuteReader needs cn to be open already; this method neither opens nor closes the
        ' connection.
        Dim reader As OleDbDataReader = command.ExecuteReader()
        Try

            ' Only the first matching row is read. A label X comes back as " (X)", with a leading
            ' space, so the caller can append it straight after the code.
            If reader.Read Then
                Return " (" & reader(My.Resources.LabelField) & ")"
            End If

            Return ""

        Catch ex As Exception
            ' Rethrowing with a bare Throw keeps the original stack trace after the message is
            ' logged.
            log.Write("AbstractPlus.Conversion\LookupsHandler.GetSiteSp" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            ' Finally runs after the return value has been computed, so the reader is closed
            ' before the label reaches the caller.
            reader.Close()
            command.Dispose()

        End Try

    End Function

    'Returns the label of the previously preferred site
    Public Function GetPSite(ByVal strPSite As String, ByVal cn As OleDbConnection) As String

        ' Blank input returns "" without querying; the argument must not be Nothing because Trim
        ' is called on it.
        If strPSite.Trim = "" Then
            Return ""
        End If

        ' Only rows whose preferred flag is nonzero count. A code that exists only as a
        ' non-preferred row therefore returns "".
        Dim command As OleDbCommand = New OleDbCommand( _
                    "SELECT " & My.Resources.LabelField & " FROM RPSites WHERE value = ? AND preferred <> 0", cn)
        command.Parameters.AddWithValue("@value", strPSite)
        Dim reader As OleDbDataReader = command.ExecuteReader()
        Try

            If reader.Read Then
                ' Unlike the other label getters, this one returns the bare label with no
                ' parentheses or leading space.
                Return reader(My.Resources.LabelField)
            End If

            Return ""

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.GetPSite" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            reader.Close()
            command.Dispose()

        End Try

    End Function

    'Returns the label of the current Histology ICDO-2
    Public Function GetHistTypeICDO2Desc(ByVal strHistTypeICDO2 As String, ByVal strBehaviorICDO2 As String, ByVal cn As OleDbConnection) As String

        ' An empty behaviour code is replaced by a single space so that it can match rows whose
        ' behaviour column holds a blank. Only "" is replaced; Nothing is passed on unchanged.
        If strBehaviorICDO2 = "" Then
            strBehaviorICDO2 = " "
        End If

        Dim command As OleDbCommand = New OleDbCommand( _
                    "SELECT " & My.Resources.LabelField & " FROM Histology2 WHERE value = ?" & _
                    " AND strHistologyBehaviour = ? AND preferred <> 0", cn)
        ' If(..., "") turns a Nothing histology code into an empty string before binding. The
        ' parameters are added in the same order as the two placeholders.
        command.Parameters.AddWithValue("@value", If(strHistTypeICDO2, ""))
        command.Parameters.AddWithValue("@behaviour", strBehaviorICDO2)
        Dim reader As OleDbDataReader = command.ExecuteReader()
        Try

            ' Both the histology code and the behaviour must match a preferred row. The result has
            ' no leading space, for example "(X)" rather than " (X)".
            If reader.Read Then
                Return "(" & reader(My.Resources.LabelField) & ")"
            End If

            ' When nothing matches, a fixed explanatory text is returned instead of "", so the
            ' caller always has something to show.
            Return "(" & "ICD-O-2 Matrix Term--no exact label available" & ")"

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.GetHistTypeICDO2Desc" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            reader.Close()
            command.Dispose()

        End Try

    End Function

    'Returns the label of the current Histology ICDO-3
    Public Function GetHistTypeICDO3Desc(ByVal strHistTypeICDO3 As String, ByVal strBehaviorICDO3 As String, ByVal cn As OleDbConnection) As String

        ' Same space substitution as the ICD-O-2 lookup, applied to the ICD-O-3 behaviour code.
        If strBehaviorICDO3 = "" Then
            strBehaviorICDO3 = " "
        End If

        Dim command As OleDbCommand = New OleDbCommand( _
                    "SELECT " & My.Resources.LabelField & " FROM Histology3 WHERE value = ?" & _
                    " AND strHistologyBehaviour = ? AND preferred <> 0", cn)
        command.Parameters.AddWithValue("@value", If(strHistTypeICDO3, ""))
        command.Parameters.AddWithValue("@behaviour", strBehaviorICDO3)
        Dim reader As OleDbDataReader = command.ExecuteReader()
        Try

            If reader.Read Then
                Return "(" & reader(My.Resources.LabelField) & ")"
            End If

            ' Fallback text used when no preferred row matches both the code and the behaviour.
            Return "(" & "ICD-O-3 Matrix Term--no exact label available" & ")"

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.GetHistTypeICDO3Desc" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            reader.Close()
            command.Dispose()

        End Try

    End Function
    'Returns the description of the county
    Public Function GetCountyDesc(ByVal strCountyID As String, ByVal strStateID As String, ByVal cn As OleDbConnection) As String

        ' Only the state is checked for blank. A blank county number is still queried and normally
        ' ends in the "not found" text.
        If strStateID.Trim() = "" Then
            Return " (State not specified)"
        End If

        ' The query matches on state and county number together, so a county number is only looked
        ' up within the given state.
        Dim command As OleDbCommand = New OleDbCommand( _
                    "SELECT countyname FROM countytab WHERE countystate = ? AND countynum = ?", cn)
        command.Parameters.AddWithValue("@countystate", strStateID)
        command.Parameters.AddWithValue("@countynum", If(strCountyID, ""))
        Dim reader As OleDbDataReader = command.ExecuteReader()
        Try

            If reader.Read Then
                Return " (" & reader("countyname") & ")"
            End If

            ' A missing county gives a visible message rather than "", unlike the place and site
            ' lookups.
            Return " (County code not found)"

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.GetCountyDesc" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            reader.Close()
            command.Dispose()

        End Try

    End Function

    'Returns the label of the  birth place of the patient
    Public Function GetBPCountry(ByVal strCountry As String, ByVal cn As OleDbConnection) As String

        ' Blank input returns "" without querying.
        If strCountry.Trim = "" Then
            Return ""
        End If

        ' Birth places come from Place_BirthTab, and only preferred rows are used.
        Dim command As OleDbCommand = New OleDbCommand( _
                    "SELECT " & My.Resources.LabelField & " FROM Place_BirthTab WHERE value = ? AND preferred <> 0", cn)
        command.Parameters.AddWithValue("@value", strCountry)
        Dim reader As OleDbDataReader = command.ExecuteReader()
        Try

            If reader.Read Then
                Return " (" & reader(My.Resources.LabelField) & ")"
            End If

            Return ""

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.GetBPCountry" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            reader.Close()
            command.Dispose()

        End Try

    End Function

    'Returns the label of the  death place of the patient
    Public Function GetDPCountry(ByVal strCountry As String, ByVal cn As OleDbConnection) As String

        ' Blank input returns "" without querying.
        If strCountry.Trim = "" Then
            Return ""
        End If

        ' Death places come from Place_DeathTab, a separate table from birth places, and again
        ' only preferred rows are used.
        Dim command As OleDbCommand = New OleDbCommand( _
                    "SELECT " & My.Resources.LabelField & " FROM Place_DeathTab WHERE value = ? AND preferred <> 0", cn)
        command.Parameters.AddWithValue("@value", strCountry)
        Dim reader As OleDbDataReader = command.ExecuteReader()
        Try

            If reader.Read Then
                Return " (" & reader(My.Resources.LabelField) & ")"
            End If

            Return ""

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.GetDPCountry" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            reader.Close()
            command.Dispose()

        End Try

    End Function

    'Returns the label of the sex value
    Public Function GetSex(ByVal strSex As String, ByVal cn As OleDbConnection) As String


        ' There is no blank check, so an empty code is still queried. It returns "" unless SexTab
        ' holds a row whose value is empty.
        Dim command As OleDbCommand = New OleDbCommand( _
                    "SELECT " & My.Resources.LabelField & " FROM SexTab WHERE value = ?", cn)
        command.Parameters.AddWithValue("@value", If(strSex, ""))
        Dim reader As OleDbDataReader = command.ExecuteReader()
        Try

            If reader.Read Then
                Return " (" & reader(My.Resources.LabelField) & ")"
            End If

            Return ""

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.GetSex" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            reader.Close()
            command.Dispose()

        End Try

    End Function
    'Along with the GetLookup function below, is used to populate drop-down list in data entry.
    'Both the display types are similar so, we only need to bring in the un-duplicated sections
    Public Function GetDistinctSections(ByVal iDisplayType As Short, ByVal cn As OleDbConnection) As DataSet

        Dim ds As New DataSet
        Dim dt As New DataTable
        ' iDisplayType is a Short, so only a number is joined into this SQL. DISTINCT gives one
        ' row per section even when several fields share a section name.
        Dim command As OleDbCommand = New OleDbCommand( _
                    "SELECT DISTINCT sectionname FROM displayfields WHERE displayid = " & iDisplayType, cn)

        Dim da As OleDbDataAdapter = New OleDbDataAdapter(command)
        Try

            ' Fill opens cn if it is closed and restores its state afterwards, so the caller does
            ' not have to open it here.
            da.Fill(dt)
            ds.Tables.Add(dt)
            Return ds

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.GetDistinctSections" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            ds.Dispose()
            command.Dispose()

        End Try
    End Function
    'Returns the table for strTable to populate drop-down controls in data entry.
    'If no null value for label is found then add a blank entry to the beginning of the table,
    'otherwise assume it already has a null item.
    'The type of Sort is determined in tblcontrol.  CODE or DESC.  If the Sort is not found
    'then sort by the label for more than 13 items (except race tables), otherwise by the value.
    Public Function GetLookup(ByVal NAACCRItemNumber As Integer, ByVal strTable As String, ByVal cn1 As OleDbConnection, Optional ByVal cn2 As OleDbConnection = Nothing) As DataTable


        Dim cn As New OleDbConnection
        Dim dt As New DataTable
        Dim ds As New DataSet
        Dim command As OleDbCommand = New OleDbCommand
        Dim da As OleDbDataAdapter = Nothing
        ' A call with one connection reads everything, tblcontrol included, from it.
        If cn2 Is Nothing Then cn2 = cn1
        Try

            ' HOSPCODES and DOCTORQUERY (case and surrounding spaces ignored), and item numbers
            ' from 9000 to 9979, are read from cn2; everything else comes from cn1. For example,
            ' item 9500 uses cn2 and item 9980 uses cn1.
            If strTable.Trim.ToUpper = "HOSPCODES" Or strTable.Trim.ToUpper = "DOCTORQUERY" Or _
               (NAACCRItemNumber >= 9000 And NAACCRItemNumber < 9980) Then
                command.Connection = cn2
            Else
                command.Connection = cn1
            End If

            ' This first pass loads the whole table only so that its rows can be counted for the
            ' default sort rule below.
            command.CommandText = "SELECT * FROM " & strTable
            da = New OleDbDataAdapter(command)
            da.Fill(dt)

            Dim iCount As Integer = dt.Rows.Count
            ' The rows are cleared because dt is reused for the tblcontrol query and again for the
            ' final result.
            dt.Clear()

            'Determine a value for the sort type
            command.Connection = cn2
            ' tblcontrol is always read from cn2, which equals cn1 when only one connection was
            ' passed.
            command.CommandText = "SELECT sort FROM tblcontrol WHERE table_name = ?"
            command.Parameters.AddWithValue("@table_name", strTable)
            da.SelectCommand = command
            da.Fill(dt)
            ' The parameter is removed because the same command is reused for the final query,
            ' which has no placeholders.
            command.Parameters.Clear()
            Dim strSort As String
            If dt.Rows.Count > 0 Then
                ' If several tblcontrol rows exist for the table, only the first one's Sort is
                ' used.
                strSort = dt.Rows(0)("Sort")
            Else
                strSort = ""
            End If

            Dim strSortBy As String
            ' Example: CODE sorts by [value], DESC sorts by the label, and anything else falls
            ' back to the row count. A 20-row table whose name lacks "RACE" sorts by label, while
            ' a 10-row table, or any name containing "RACE", sorts by value.
            If strSort = "CODE" Then
                strSortBy = "[value]"
            ElseIf strSort = "DESC" Then
                strSortBy = My.Resources.LabelField
            Else
                ' IndexOf is case-sensitive here, so only the upper-case "RACE" in the table name
                ' triggers the code ordering.
                If iCount > 13 And strTable.IndexOf("RACE") < 0 Then
                    strSortBy = My.Resources.LabelField
                Else
                    strSortBy = "[value]"
                End If
            End If

            dt.Clear()

            ' The same connection choice as the first pass is applied again, because the command
            ' was switched to cn2 for the tblcontrol read.
            If strTable.Trim.ToUpper = "HOSPCODES" Or strTable.Trim.ToUpper = "DOCTORQUERY" Or _
               (NAACCRItemNumber >= 9000 And NAACCRItemNumber < 9980) Then
                command.Connection = cn2
            Else
                command.Connection = cn1
            End If
            ' A null value becomes a single space, and the label column is rebuilt as value, " -
            ' ", label, with a null label replaced by ''. For example, value 1 with label X yields
            ' "1 - X".
            command.CommandText = String.Format("SELECT IIF(ISNULL(Trim([value])), ' ', [value]) as [value], (IIF(ISNULL(Trim([value])), ' ', [value]) + ' - ' + IIF(ISNULL(Trim({0})), '', {0})) as {0}  FROM  {1}  ORDER BY {2}", My.Resources.LabelField, strTable, strSortBy)

            da.SelectCommand = command

            da.Fill(dt)

            Dim r As DataRow
            Dim bFound As Boolean = True
            ' A row counts as the blank entry only if its label is DBNull; the scan stops at the
            ' first such row.
            For Each r In dt.Rows
                If IsDBNull(r(My.Resources.LabelField)) Then
                    bFound = False
                    Exit For
                End If
            Next

            ' When no null-label row was found, a row with a single space in both columns is
            ' inserted at position 0, so the drop-down starts with an empty choice.
            If bFound Then
                r = dt.NewRow
                r("Value") = " "
                r(My.Resources.LabelField) = " "
                dt.Rows.InsertAt(r, 0)
            End If

            Return dt

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.GetLookup" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            ds.Dispose()
            da.Dispose()
            command.Dispose()

        End Try

    End Function
    'Returns the dataset used to populate the Grid Lookup form by text boxes with Grid-Lookup enabled
    Public Function GetGridLookup(ByVal strTable As String, ByVal MatchString As String, _
                                  ByVal IsCustomField As Boolean, ByVal cn1 As OleDbConnection, _
                                  ByVal cn2 As OleDbConnection) As DataSet
        Dim cn As New OleDbConnection
        Dim cn2_1 As New OleDbConnection
        Dim dt As New DataTable
        Dim dt1 As New DataTable
        Dim da As New OleDbDataAdapter
        Dim da2 As New OleDbDataAdapter
        Dim ds As New DataSet
        Dim command As OleDbCommand = New OleDbCommand

        Try

            ' In Visual Basic, a Nothing string compares equal to "", so a Nothing MatchString
            ' also lists the whole table.
            If MatchString = "" Then
                command.CommandText = String.Format("SELECT value as CODE, {0} as DESCRIPTION FROM {1}", My.Resources.LabelField, strTable)
            Else
                ' A non-empty MatchString is a prefix match on either the label or the code. For
                ' "12", "12%" is bound to both placeholders, so codes or labels starting with 12
                ' match.
                command.CommandText = String.Format("SELECT value as CODE, {0} as DESCRIPTION  FROM {1} WHERE ({0} like ? OR value like ?)", My.Resources.LabelField, strTable)
                command.Parameters.AddWithValue("@label", MatchString & "%")
                command.Parameters.AddWithValue("@value", MatchString & "%")
            End If

            ' HOSPCODES, DOCTORQUERY and custom fields read from cn2. Unlike GetLookup, no
            ' item-number range is involved.
            If strTable.Trim.ToUpper = "HOSPCODES" Or strTable.Trim.ToUpper = "DOCTORQUERY" Then
                command.Connection = cn2
            Else
                If IsCustomField Then
                    command.Connection = cn2
                Else
                    command.Connection = cn1
                End If
            End If
            da.SelectCommand = command
            ' This first fill, like GetLookup's, exists only to count the matching rows for the
            ' default sort rule.
            da.Fill(dt)
            Dim iCount As Integer = dt.Rows.Count
            dt.Clear()
            da.Dispose()

            'Determine a value for the sort type
            Dim strSort As String
            If IsCustomField Then cn = cn2 Else cn = cn1
            cn2_1 = cn2

            Dim command2 As New OleDbCommand
            ' tblcontrol is read from cn2 whatever IsCustomField says.
            command2.Connection = cn2_1
            command2.CommandText = "SELECT sort FROM tblcontrol WHERE table_name = ?"
            command2.Parameters.AddWithValue("@table_name", strTable)
            da2.SelectCommand = command2
            da2.Fill(dt1)

            If dt1.Rows.Count > 0 Then
                strSort = dt1.Rows(0)("Sort")
            Else
                strSort = ""
            End If

            cn = Nothing
            cn2_1 = Nothing
            command2.Dispose()

            Dim strSortBy As String
            ' Same rule as GetLookup: CODE, DESC, otherwise by label when there are more than 13
            ' rows and the name lacks "RACE". Here the value column is written unbracketed.
            If strSort = "CODE" Then
                strSortBy = "value"
            ElseIf strSort = "DESC" Then
                strSortBy = My.Resources.LabelField
            ElseIf iCount > 13 And (strTable.IndexOf("RACE") < 0) Then
                strSortBy = My.Resources.LabelField
            Else
                strSortBy = "value"
            End If

            dt1.Dispose()
            da2.Dispose()

            ' The command keeps its connection and its two bound prefix parameters, so the
            ' filtered query reuses the same "12%" values in the same placeholder order.
            If MatchString = "" Then
                command.CommandText = String.Format("SELECT value as CODE, {0} as DESCRIPTION  FROM {1} ORDER BY {2}", My.Resources.LabelField, strTable, strSortBy)
            Else
                command.CommandText = String.Format("SELECT value as CODE, {0} as DESCRIPTION  FROM {1} WHERE ({0} like ? OR value like ?) ORDER BY {2}", _
                                                    My.Resources.LabelField, strTable, strSortBy)
            End If

            da.SelectCommand = command
            da.Fill(dt)
            ' The result has the columns CODE and DESCRIPTION, the names the grid form reads.
            ds.Tables.Add(dt)

            Return ds

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.GetGridLookup" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            ds.Dispose()
            da.Dispose()
            da2.Dispose()
            command.Dispose()

        End Try
    End Function

    ''' <summary>
    ''' Returns only the label column of strTable, sorted by label, with a leading blank row added
    ''' unless one is not wanted or the table already has a null label.
    ''' </summary>
    Public Function GetAuditLookups(ByVal strTable As String, ByVal cn As OleDbConnection, _
                                    Optional bAddBlank As Boolean = True) As DataTable

        ' The table name and the label field are joined into the SQL, and the label serves as both
        ' the column and the sort key.
        Dim command As OleDbCommand = New OleDbCommand( _
                    String.Format("SELECT {0} FROM {1} ORDER BY {0}", My.Resources.LabelField, strTable), cn)

        Dim da As OleDbDataAdapter = New OleDbDataAdapter(command)
        Dim dt As DataTable = New DataTable

        Try
            da.Fill(dt)
            Dim r As DataRow

            For Each r In dt.Rows
                ' A null label already acts as the empty choice, so the blank row is cancelled.
                ' Passing bAddBlank as False skips the insertion in any case.
                If IsDBNull(r(My.Resources.LabelField)) Then
                    bAddBlank = False
                    Exit For
                End If
            Next

            If bAddBlank Then
                r = dt.NewRow
                r(My.Resources.LabelField) = " "
                ' Only the label column exists, so only that column of the inserted row is set.
                dt.Rows.InsertAt(r, 0)
            End If

            command.Dispose()
            Return dt

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.GetAuditLookups" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            da.Dispose()
            command.Dispose()

        End Try

    End Function
    'Validates if the data typed into Grid-Lookup entry form is present in the lookup table 
    Public Function ValidateGridLookup(ByVal strTable As String, ByVal MatchString As String, _
                                       ByVal IsCustomField As Boolean, ByVal cn1 As OleDbConnection, _
                                       ByVal cn2 As OleDbConnection) As Boolean
        Dim command As OleDbCommand = New OleDbCommand


        ' The adapter holds a reference to the command, so the text, parameter and connection set
        ' below are in effect when Fill runs.
        Dim da As OleDbDataAdapter = New OleDbDataAdapter(command)
        Dim dt As DataTable = New DataTable

        Try

            ' This is an exact match on the code only. Unlike the grid lookup, there is no prefix
            ' match and no preferred filter.
            command.CommandText = String.Format("SELECT value FROM {0} WHERE value = ?", strTable)
            command.Parameters.AddWithValue("@value", If(MatchString, ""))

            ' Connection choice matches GetGridLookup, so validation reads the same table that the
            ' grid listed.
            If strTable.Trim.ToUpper = "HOSPCODES" Or strTable.Trim.ToUpper = "DOCTORQUERY" Then
                command.Connection = cn2
            Else
                If IsCustomField Then
                    command.Connection = cn2
                Else
                    command.Connection = cn1
                End If
            End If

            da.Fill(dt)

            ' Any matching row makes the entry valid; duplicate codes still return True.
            If dt.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.ValidateGridLookup" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            dt.Dispose()
            da.Dispose()
            command.Dispose()

        End Try
    End Function
    ''' <summary>
    ''' Returns True when a county with this number exists under the given state. The aliases and
    ''' ORDER BY have no effect, because only the row count is checked.
    ''' </summary>
    Public Function ValidateCountyKeys(ByVal State As String, ByVal MatchString As String, ByVal cn As OleDbConnection) As Boolean
        Dim command As OleDbCommand = New OleDbCommand( _
                    "SELECT CountyNum as CODE, CountyName as DESCRIPTION FROM CountyTab WHERE CountyState = ? AND  CountyNum = ? ORDER BY CountyName", cn)
        command.Parameters.AddWithValue("@countystate", If(State, ""))
        ' Nothing arguments are bound as empty strings, which normally match no county.
        command.Parameters.AddWithValue("@countynum", If(MatchString, ""))

        Dim da As OleDbDataAdapter = New OleDbDataAdapter(command)
        Dim dt As DataTable = New DataTable

        Try
            da.Fill(dt)

            If dt.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.ValidateCountyKeys" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            dt.Dispose()
            da.Dispose()
            command.Dispose()
        End Try

    End Function
    'Validates if the doctor id entered is contained in the DoctorQuery table.
    Public Function ValidateDoctorRecords(ByVal sid As String, ByVal cn As OleDbConnection) As Boolean

        ' The query always runs on cn, so the caller must pass the connection that holds
        ' DoctorQuery; the lookup methods route that table to cn2.
        Dim command As OleDbCommand = New OleDbCommand( _
                    "SELECT DOCID FROM DoctorQuery WHERE DOCID = ?", cn)
        command.Parameters.AddWithValue("@docid", If(sid, ""))

        Dim da As OleDbDataAdapter = New OleDbDataAdapter(command)
        Dim dt As DataTable = New DataTable

        Try
            da.Fill(dt)

            If dt.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.ValidateDoctorRecords" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            dt.Dispose()
            da.Dispose()
            command.Dispose()

        End Try

    End Function
    'Validate if the numeric value entered, has a corresponding record in the RPSites lookup table.
    Public Function ValidatePSiteRecord(ByVal sPSite As String, ByVal cn As OleDbConnection) As Boolean

        ' The filter is the same as in GetPSite, so for non-blank input this returns True exactly
        ' when GetPSite would find a label.
        Dim command As OleDbCommand = New OleDbCommand( _
                    "SELECT value FROM RPSites WHERE value = ? AND preferred <> 0", cn)
        command.Parameters.AddWithValue("@value", If(sPSite, ""))

        Dim da As OleDbDataAdapter = New OleDbDataAdapter(command)
        Dim dt As DataTable = New DataTable

        Try
            da.Fill(dt)

            If dt.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.ValidatePSiteRecord" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            dt.Dispose()
            da.Dispose()
            command.Dispose()

        End Try

    End Function
    'Validate if the numeric value entered, has a corresponding record in the Histology2 lookup table.
    Public Function ValidateHistology2Record(ByVal strHistTypeICDO2 As String, ByVal cn As OleDbConnection) As Boolean


        ' Only the code is checked, not the behaviour. This can return True for a code whose
        ' GetHistTypeICDO2Desc call, given a particular behaviour, still falls back to the
        ' no-label text.
        Dim command As OleDbCommand = New OleDbCommand( _
                    "SELECT value FROM Histology2 WHERE value = ? AND preferred <> 0", cn)
        command.Parameters.AddWithValue("@value", If(strHistTypeICDO2, ""))

        Dim da As OleDbDataAdapter = New OleDbDataAdapter(command)
        Dim dt As DataTable = New DataTable

        Try
            da.Fill(dt)

            If dt.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.ValidateHistology2Record" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            dt.Dispose()
            da.Dispose()
            command.Dispose()

        End Try

    End Function
    'Validate if the numeric value entered, has a corresponding record in the Histology3 lookup table.
    Public Function ValidateHistology3Record(ByVal strHistTypeICDO3 As String, ByVal cn As OleDbConnection) As Boolean


        ' As with ICD-O-2, only the preferred code is checked here, and the behaviour is ignored.
        Dim command As OleDbCommand = New OleDbCommand( _
                    "SELECT value FROM Histology3 WHERE value = ? AND preferred <> 0", cn)
        command.Parameters.AddWithValue("@value", If(strHistTypeICDO3, ""))

        Dim da As OleDbDataAdapter = New OleDbDataAdapter(command)
        Dim dt As DataTable = New DataTable

        Try
            da.Fill(dt)

            If dt.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\LookupsHandler.ValidateHistology3Record" & vbNewLine & ex.Message, True, False)
            Throw

        Finally
            dt.Dispose()
            da.Dispose()
            command.Dispose()

        End Try

    End Function

End Class
