' Reads and writes the application's Jet/Access databases through OleDb. It loads data-dictionary,
' display and critical-field tables, help, configuration and preference tables, and the current
' record-layout lengths. It also saves single configuration values, changes the database password
' and compacts a database file in place. The three connections supplied to the constructor are
' shared by the instance methods; most methods open a connection only when it is closed. Some
' methods instead take a connection from the caller and leave it open. The App settings must be
' filled in before GetDictionary_Conversion_Old runs, because it reads RecordVersion and
' AutoFillAbstractor from them.
Imports System.Data.OleDb
Imports System.Globalization
Imports AbstractPlus.Entities
Imports AbstractPlus.Utility
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices


Partial Public Class DataManager

    ''' <summary>
    ''' Settings read by GetDictionary_Conversion_Old when it fills defaults; GetAppSetting returns
    ''' a separate new object and does not update this property.
    ''' </summary>
    Public Property App As New ApplicationSetting

    ''' <summary>
    ''' Loaded from ConfigFileLocation only inside CompressDatabases, which reads just its Provider
    ''' option.
    ''' </summary>
    Private Config As New AbstractPlus.Utility.Configuration
    ''' <summary>
    ''' Shared by all instances and resolved once against the application's base directory, not the
    ''' current working directory.
    ''' </summary>
    Private Shared ConfigFileLocation As String = System.AppDomain.CurrentDomain.BaseDirectory & "MyConfig.cfg"
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only stores the connections without opening them; conLocal is used only by GetAppConfig,
    ''' conMaster only by GetAppSetting, and conCustom by the dictionary, preference and parameter
    ''' queries.
    ''' </summary>
    Public Sub New(ByVal conLocal As OleDbConnection, ByVal conCustom As OleDbConnection, ByVal conMaster As OleDbConnection)
        _conAbsPlus = conLocal
        _conCustom = conCustom
        _conMaster = conMaster
    End Sub

#Region "Dictionaru Information"
    Public Function GetDictionary(ByVal strDictionaryTable As String) As DataTable

        ' The table name is formatted straight into the SQL, so it must be a plain table name.
        ' Rows whose ctl_array_ap is zero are left out. Fill opens the closed connection itself
        ' and closes it again.
        Dim cmdDictionary As New OleDbCommand(String.Format("SELECT * FROM {0} WHERE ctl_array_ap <> 0", strDictionaryTable), _conCustom)
        Dim dtDictionary As New DataTable(strDictionaryTable)
        Dim daDictionary As New OleDbDataAdapter
        Try
            daDictionary.SelectCommand = cmdDictionary
            daDictionary.Fill(dtDictionary)

            Return dtDictionary
        Catch ex As Exception
            AbstractPlus.Logger.Log.Write("AbstractPlus.Conversion\DataManager.GetDictionary", ex.Message, True)
            ' A bare Throw keeps the original stack trace for the caller.
            Throw
        Finally
            dtDictionary.Dispose()
            cmdDictionary.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Builds a table named after the display ID with one row per dictionary field. It merges the
    ''' dictionary table with that display's DisplayFields and CriticalFields rows.
    ''' </summary>
    Public Function GetDictionary_Conversion_Old(ByVal strDictionaryTable As String, ByVal iDisplayID As Integer, ByVal User As String) As DataTable

        Dim i As Integer
        Dim dtDictionary As New DataTable(CStr(iDisplayID))
        ' These columns are created without a type, so they hold strings: the False written to
        ' FieldInvisible is stored as "False", and -1 as "-1".
        Dim FieldName As New DataColumn("FieldName")
        Dim FieldNumber As New DataColumn("FieldNumber")
        Dim FieldDescription As New DataColumn("FieldDescription")
        Dim FieldStart As New DataColumn("FieldStart")
        Dim FieldLength As New DataColumn("FieldLength")
        Dim FieldStop As New DataColumn("FieldStop")
        Dim FieldGridRow As New DataColumn("FieldGridRow")
        Dim FieldJustify As New DataColumn("FieldJustify")
        Dim FieldPromptType As New DataColumn("FieldPromptType")
        Dim FieldPromptIndex As New DataColumn("FieldPromptIndex")
        Dim AuditPromptValue As New DataColumn("AuditPromptValue")
        Dim FieldAbstractTable As New DataColumn("FieldAbstractTable")
        Dim FieldInvisible As New DataColumn("FieldInvisible")
        Dim FieldProtected As New DataColumn("FieldProtected")
        Dim FieldValue As New DataColumn("FieldValue")
        Dim FieldAlias As New DataColumn("FieldAlias")
        Dim FieldEditHandle As New DataColumn("FieldEditHandle")
        Dim FieldCritical As New DataColumn("FieldCritical")
        Dim FieldDefault As New DataColumn("FieldDefault")
        Dim drDictionary As DataRow
        Dim cmdDictionary As OleDbCommand
        ' The result table is the only table added to this dataset, so Tables(0) at the end
        ' returns it.
        Dim DictionaryDataset As New DataSet("NAACCRDataset")
        Dim DictionaryTable As New DataTable("DictionaryTable")
        Dim DisplayFields As New DataTable("DisplayFields")
        Dim CriticalFields As New DataTable("CriticalFields")
        Try

            ' Opened explicitly here, so the three Fill calls below leave the connection open
            ' instead of opening and closing it for each query.
            If _conCustom.State = ConnectionState.Closed Then
                _conCustom.Open()
            End If
            cmdDictionary = New OleDbCommand("SELECT * FROM " & strDictionaryTable.Trim & " WHERE  ctl_array_ap <> 0", _conCustom)
            Dim daDictionary As New OleDbDataAdapter(cmdDictionary)
            daDictionary.Fill(DictionaryTable)

            If _conCustom.State = ConnectionState.Closed Then
                _conCustom.Open()
            End If
            cmdDictionary.Connection = _conCustom
            ' The display ID is an Integer, so it is concatenated without quotes; for example,
            ' display 3 gives "... displayID = 3".
            cmdDictionary = New OleDbCommand("SELECT * FROM DisplayFields WHERE displayfields.displayID = " & iDisplayID, _conCustom)
            Dim daDisplayFields As New OleDbDataAdapter(cmdDictionary)
            daDisplayFields.Fill(DisplayFields)

            If _conCustom.State = ConnectionState.Closed Then
                _conCustom.Open()
            End If
            cmdDictionary.Connection = _conCustom
            cmdDictionary = New OleDbCommand("SELECT * FROM CriticalFields WHERE displayid = " & iDisplayID, _conCustom)
            Dim daCriticalFields As New OleDbDataAdapter(cmdDictionary)
            daCriticalFields.Fill(CriticalFields)

            dtDictionary.Columns.Add(FieldName)
            dtDictionary.Columns.Add(FieldNumber)
            dtDictionary.Columns.Add(FieldDescription)
            dtDictionary.Columns.Add(FieldStart)
            dtDictionary.Columns.Add(FieldLength)
            dtDictionary.Columns.Add(FieldStop)
            dtDictionary.Columns.Add(FieldGridRow)
            dtDictionary.Columns.Add(FieldJustify)
            dtDictionary.Columns.Add(FieldPromptType)
            dtDictionary.Columns.Add(FieldPromptIndex)
            dtDictionary.Columns.Add(AuditPromptValue)
            dtDictionary.Columns.Add(FieldAbstractTable)
            dtDictionary.Columns.Add(FieldInvisible)
            dtDictionary.Columns.Add(FieldProtected)
            dtDictionary.Columns.Add(FieldValue)
            dtDictionary.Columns.Add(FieldAlias)
            dtDictionary.Columns.Add(FieldEditHandle)
            dtDictionary.Columns.Add(FieldCritical)
            dtDictionary.Columns.Add(FieldDefault)

            DictionaryDataset.Tables.Add(dtDictionary)
            ' Renames source columns into the common layout, for example NAACCR_Item_No to
            ' FieldNumber and ColumnStart to FieldStart. APAbsTable and Alias turn DBNull into an
            ' empty string, and FieldValue always starts empty.
            For Each DictionaryRow As DataRow In DictionaryTable.Rows
                drDictionary = dtDictionary.NewRow
                drDictionary("FieldName") = DictionaryRow("FieldName")
                drDictionary("FieldNumber") = DictionaryRow("NAACCR_Item_No")
                drDictionary("FieldDescription") = DictionaryRow("Description")
                drDictionary("FieldValue") = String.Empty
                drDictionary("FieldLength") = DictionaryRow("FieldLength")
                drDictionary("FieldStart") = DictionaryRow("ColumnStart")
                drDictionary("FieldStop") = DictionaryRow("ColumnStop")
                drDictionary("FieldJustify") = DictionaryRow("Justification")
                drDictionary("FieldPromptType") = DictionaryRow("Prompting")
                drDictionary("FieldPromptIndex") = DictionaryRow("PromptingValue")
                drDictionary("AuditPromptValue") = DictionaryRow("AuditPromptValue")
                drDictionary("FieldAbstractTable") = IIf(IsDBNull(DictionaryRow("APAbsTable")), String.Empty, DictionaryRow("APAbsTable"))
                drDictionary("FieldInvisible") = False
                drDictionary("FieldProtected") = DictionaryRow("Protected")
                drDictionary("FieldGridRow") = -1
                drDictionary("FieldAlias") = IIf(IsDBNull(DictionaryRow("Alias")), String.Empty, DictionaryRow("Alias"))
                drDictionary("FieldEditHandle") = -1
                dtDictionary.Rows.Add(drDictionary)

            Next

            For Each Row As DataRow In dtDictionary.Rows
                ' Select returns the matching DisplayFields rows, and a nonzero array length
                ' converts to True, so only fields shown on this display get a default.
                If DisplayFields.Select("DisplayID = " & iDisplayID & " AND Naaccr_Item_No= " & dtDictionary.Rows(i)("fieldnumber").ToString.Trim).Length Then
                    dtDictionary.Rows(i)("FieldDefault") = IIf(IsDBNull(Row("FieldDefault")), String.Empty, Row("FieldDefault").ToString)
                    If String.IsNullOrEmpty(Row("FieldDefault").ToString) Then
                        ' Defaults chosen by item number: "10" gets "A", "50" the configured
                        ' record version, and "570" the user only when auto-fill is on. "2100"
                        ' gets today's date as eight digits in year-month-day order, "10011" the
                        ' current date and time, and "10012" zero.
                        Select Case CStr(Row("fieldnumber"))
                            Case "10"   'RECORD TYPE
                                dtDictionary.Rows(i)("FieldDefault") = "A"
                            Case "50"   'RECORD VERSION NO.
                                dtDictionary.Rows(i)("FieldDefault") = App.RecordVersion
                            Case "570"  'ABSTRACTED BY
                                If App.AutoFillAbstractor = True Then
                                    dtDictionary.Rows(i)("FieldDefault") = User
                                End If
                            Case "2100" 'DATE CASE MODIFIED
                                dtDictionary.Rows(i)("FieldDefault") = Format(Today(), "yyyyMMdd")
                            Case "2170" 'SOFTWARE VERSION USED
                                If String.Format("{0}", dtDictionary.Rows(i)("FieldDefault")) = String.Empty Then
                                    ' The text is "AP " followed by the four assembly version
                                    ' parts joined with dots: major, minor, build and minor
                                    ' revision.
                                    dtDictionary.Rows(i)("FieldDefault") = "AP " & String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)
                                End If
                            Case "10011" 'DATE OF DATA EXTRACTION
                                dtDictionary.Rows(i)("FieldDefault") = Date.Now
                            Case "10012"
                                dtDictionary.Rows(i)("FieldDefault") = 0
                        End Select
                        ' The chosen default is also copied into FieldValue as text, so the field
                        ' shows it before anyone edits it.
                        dtDictionary.Rows(i)("FieldValue") = String.Format("{0}", Row("FieldDefault"))
                    End If

                End If

            Next
            ' Every dictionary row gets a 0/1 flag: an item number such as 390 with a
            ' CriticalFields row for this display gets 1, and any other gets 0.
            For i = 0 To dtDictionary.Rows.Count - 1
                If CriticalFields.Select("displayID = " & iDisplayID & " AND naaccr_item_no= " & dtDictionary.Rows(i)("fieldnumber")).Length > 0 Then
                    dtDictionary.Rows(i)("FieldCritical") = 1
                Else
                    dtDictionary.Rows(i)("FieldCritical") = 0
                End If
            Next
            Return DictionaryDataset.Tables(0)
        Catch ex As Exception
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.GetDictionary", ex.Message, True)
            ' Logged under the GetDictionary name before being rethrown.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Uses the caller's connection, opening it if it is closed; it is left open afterwards.
    ''' </summary>
    Public Function GetHelpFileInfo(ByVal objConn As OleDbConnection) As DataTable
        Dim dtHelpFile As New DataTable
        Dim cmdHelpFile As New OleDbCommand
        Dim daHelpFile As New OleDbDataAdapter
        Try
            If objConn.State = ConnectionState.Closed Then objConn.Open()
            cmdHelpFile.Connection = objConn
            cmdHelpFile.CommandText = "SELECT * FROM HelpFile"
            daHelpFile.SelectCommand = cmdHelpFile
            daHelpFile.Fill(dtHelpFile)
            Return dtHelpFile
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Conversion\DataManager.GetHelpFile" & vbCrLf & ex.Message)

            Throw ex
        Finally
            dtHelpFile.Dispose()
            daHelpFile.Dispose()
            cmdHelpFile.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads every AppConfiguration row through the caller's connection, which stays open after the
    ''' call.
    ''' </summary>
    Public Function GetAppConfiguration(ByVal objConn As OleDbConnection) As DataTable
        Dim dtCfg As New DataTable
        Dim cmdCfg As New OleDbCommand
        Dim daCfg As New OleDbDataAdapter
        Try
            If objConn.State = ConnectionState.Closed Then objConn.Open()
            cmdCfg.Connection = objConn
            cmdCfg.CommandText = "SELECT * FROM AppConfiguration"
            daCfg.SelectCommand = cmdCfg
            daCfg.Fill(dtCfg)
            Return dtCfg
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Conversion\DataManager.GetAppConfiguration" & vbCrLf & ex.Message)

            Throw ex
        Finally
            dtCfg.Dispose()
            daCfg.Dispose()
            cmdCfg.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Updates one AppConfiguration column. The column name is bracket-quoted with any "]" doubled,
    ''' so it cannot close the brackets early. The value is sent as a positional ? parameter
    ''' converted by fieldType.
    ''' </summary>
    Public Function SaveAppConfiguration(ByVal objConn As OleDbConnection, ByVal fieldName As String, ByVal fieldValue As String, ByVal fieldType As String) As Boolean
        Dim dtCfg As New DataTable
        Dim cmdCfg As New OleDbCommand
        Dim sqlStr As String = String.Empty

        Try
            ' Only "string", "date", "number" and "boolean" set a command; any other fieldType
            ' leaves the command text empty, so the execute fails and the error is logged and
            ' rethrown.
            If fieldType = "string" Then
                sqlStr = "UPDATE AppConfiguration SET [" & Replace(fieldName, "]", "]]") & "] = ?"
                cmdCfg.Parameters.AddWithValue("@fieldValue", If(fieldValue, String.Empty))
            End If
            If fieldType = "date" Then
                sqlStr = "UPDATE AppConfiguration SET [" & Replace(fieldName, "]", "]]") & "] = ?"
                cmdCfg.Parameters.AddWithValue("@fieldValue", If(fieldValue, String.Empty))
            End If
            If fieldType = "number" Then
                sqlStr = "UPDATE AppConfiguration SET [" & Replace(fieldName, "]", "]]") & "] = ?"
                ' Parsed with the invariant culture, so "1.5" means one and a half on any machine;
                ' non-numeric text throws.
                cmdCfg.Parameters.AddWithValue("@fieldValue", Double.Parse(fieldValue, CultureInfo.InvariantCulture))
            End If
            If fieldType = "boolean" Then
                sqlStr = "UPDATE AppConfiguration SET [" & Replace(fieldName, "]", "]]") & "] = ?"
                cmdCfg.Parameters.AddWithValue("@fieldValue", CBool(fieldValue))
            End If

            If objConn.State = ConnectionState.Closed Then objConn.Open()
            cmdCfg.Connection = objConn
            cmdCfg.CommandText = sqlStr
            ' True only when exactly one row changed; an empty table gives 0 and a table with two
            ' rows gives 2, and both return False.
            If cmdCfg.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Conversion\DataManager.UpdateAppConfiguration" & vbCrLf & ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Opening proves the connection string works, but the Finally block closes the connection
    ''' before the caller gets it, so callers must open it again. An invalid string is logged and
    ''' rethrown.
    ''' </summary>
    Public Function OpenDatabaseConnection(ByVal ConnectionString As String) As OleDbConnection
        Dim cn As New OleDbConnection
        Try
            cn.ConnectionString = ConnectionString.Trim
            If cn.State <> ConnectionState.Open Then
                cn.Open()
            End If
            Return cn
        Catch ex As Exception
            Logger.Log.Write("Problem occurred  in OpenDatabaseConnection " & vbCrLf & ex.Message)
            Throw ex
        Finally
            cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Compacts the database behind cn into a temporary file, then puts the compacted file in place
    ''' of the original.
    ''' </summary>
    Sub CompressDatabases(ByVal strPassword As String, ByVal cn As OleDbConnection)
        Dim JetEng As JRO.JetEngine = New JRO.JetEngine()
        ' Drops the last four characters of the file path and adds "temp.mdb", so
        ' "C:\Data\Abs.mdb" becomes "C:\Data\Abstemp.mdb".
        Dim sTempFileName As String = cn.DataSource.Substring(0, cn.DataSource.Length - 4) & "temp.mdb"
        Dim sCnTarget As String
        Dim cnString As String = cn.DataSource
        Dim PasswordCnstrng As String = cn.ConnectionString
        Dim cnBuilder As System.Text.StringBuilder = New System.Text.StringBuilder
        Try
            Config.Initialize(ConfigFileLocation)
            cnBuilder.Append(Config.GetOption("Provider") & ";")
            ' The compacted copy is written to the temporary file that replaces the original below.
            cnBuilder.Append("Data Source=" & sTempFileName & ";")
            cnBuilder.Append("Jet OLEDB:Database Password=YOUR_DB_PASSWORD;")
            sCnTarget = cnBuilder.ToString
            ' Closed before compacting, because JRO needs the source file not to be open.
            cn.Close()

            JetEng = New JRO.JetEngine()
            ' Uses the existing connection string as is when it already holds ";Password=";
            ' otherwise it appends strPassword as the password.
            If cn.ConnectionString.IndexOf(";Password=") > 0 Then
                JetEng.CompactDatabase(PasswordCnstrng, sCnTarget)
            Else
                JetEng.CompactDatabase(String.Format("{0}Password={1};", PasswordCnstrng, strPassword), sCnTarget)
            End If

            '========================================
            ' Remove the old data file and replace it
            ' with the newly compressed file
            '------------------------------------------
            System.IO.File.Delete(cnString)
            ' The original is deleted first because File.Copy without overwrite fails when the
            ' destination exists.
            System.IO.File.Copy(sTempFileName, cnString)

            '========================================
            ' Delete the temporary data file
            '------------------------------------------
            System.IO.File.Delete(sTempFileName)
        Catch ex As Exception
            Logger.Log.Write("Problem occurred  in  CompressDatabases" & ex.Message.ToString)
            Throw ex
        Finally
            If Not JetEng Is Nothing Then
                JetEng = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs Jet's ALTER DATABASE PASSWORD with the new password first and the old one second. An
    ''' empty or omitted old password is sent as NULL, which is the form for a database with no
    ''' password. A "]" in either password is doubled to stay inside its brackets.
    ''' </summary>
    Public Sub Set_UpdateDBPassword(ByVal cn As OleDbConnection, ByVal strNewPassword As String, Optional ByVal strPassword As String = "")
        Dim cmd As New OleDbCommand
        Try
            With cmd
                .Connection = cn
                If String.IsNullOrEmpty(strPassword) Then
                    .CommandText = String.Format("ALTER DATABASE PASSWORD [{0}] NULL", Replace(strNewPassword, "]", "]]"))
                    .ExecuteNonQuery()
                Else
                    .CommandText = String.Format("ALTER DATABASE PASSWORD [{0}] [{1}]", Replace(strNewPassword, "]", "]]"), Replace(strPassword, "]", "]]"))
                    .ExecuteNonQuery()
                End If
            End With

        Catch ex As Exception
            Logger.Log.Write("Problem occurred  in Set_UpdateDBPassword " & vbCrLf & ex.Message)
            Throw ex
        Finally
            If Not cmd Is Nothing Then
                cmd = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads AppConfiguration through the local connection given as conLocal, opening it when it is
    ''' not already open.
    ''' </summary>
    Public Function GetAppConfig() As DataTable
        Dim daConfig As New OleDbDataAdapter
        Dim cmdConfig As New OleDbCommand
        Dim dtConfig As New DataTable
        Try
            If _conAbsPlus.State <> ConnectionState.Open Then
                _conAbsPlus.Open()
            End If
            cmdConfig.Connection = _conAbsPlus
            cmdConfig.CommandText = "SELECT * FROM AppConfiguration"
            daConfig.SelectCommand = cmdConfig
            daConfig.Fill(dtConfig)

            Return dtConfig

        Catch ex As Exception
            Throw ex
        Finally
            If _conCustom.State <> ConnectionState.Closed Then
                _conCustom.Close()
            End If
            cmdConfig.Dispose()
            daConfig.Dispose()
            dtConfig.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Finds the current NAACCRParameters row in the custom database, then looks up that row's
    ''' NAACCRVersion in the master database's version table. It copies four column and record
    ''' lengths into a new settings object.
    ''' </summary>
    Public Function GetAppSetting() As ApplicationSetting
        Dim dtVersions As New DataTable
        Dim dtNaaccrParameters As New DataTable
        Dim cmdVersions As New OleDbCommand
        Dim daVersions As New OleDbDataAdapter
        Dim drNaaccrParameters As DataRow
        Dim cmdNaaccrParameters As New OleDbCommand
        Dim daNaaccrParameters As New OleDbDataAdapter
        Dim drVersions As DataRow

        Dim oAppSetting As New ApplicationSetting

        Try
            If _conCustom.State = ConnectionState.Closed Then
                _conCustom.Open()
            End If
            cmdVersions.Connection = _conCustom
            cmdVersions.CommandText = "SELECT * FROM NAACCRParameters WHERE [current] = 1"
            daVersions.SelectCommand = cmdVersions
            daVersions.Fill(dtNaaccrParameters)


            ' Takes the first row with [current] = 1; if there is none, Rows(0) throws, and the
            ' error is logged and rethrown.
            drNaaccrParameters = dtNaaccrParameters.Rows(0)
            If _conMaster.State = ConnectionState.Closed Then
                _conMaster.Open()
            End If
            cmdNaaccrParameters.Connection = _conMaster
            cmdNaaccrParameters.CommandText = "SELECT * FROM [NAACCR Versions]  WHERE VersionID = ?"
            ' The version is passed as a positional parameter, so its text needs no quoting.
            cmdNaaccrParameters.Parameters.AddWithValue("@VersionID", drNaaccrParameters("NAACCRVersion").ToString)
            daNaaccrParameters.SelectCommand = cmdNaaccrParameters
            daNaaccrParameters.Fill(dtVersions)
            drVersions = dtVersions.Rows(0)

            ' Each value goes through CInt, so a DBNull or non-numeric value in these columns
            ' throws instead of yielding zero.
            oAppSetting.VersionIDColumn = CInt(drVersions("ColVersionID"))
            oAppSetting.RecordLength = CInt(drVersions("LenAbstract"))
            oAppSetting.ConfidentialRecordLength = CInt(drVersions("LenConfidential"))
            oAppSetting.IncidenceRecordLength = CInt(drVersions("LenIncidence"))

            Return oAppSetting

        Catch ex As Exception
            Logger.Log.Write("Problem occurred  in GetAppSetting " & vbCrLf & ex.Message)
            Throw ex
        Finally
            cmdVersions.Dispose()
            cmdNaaccrParameters.Dispose()
            ' Both connections are disposed on every exit, whether the lookup succeeds or
            ' fails.
            _conMaster.Dispose()
            _conCustom.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns only the preference rows marked as default; Jet stores a Boolean True as -1, which
    ''' is why the filter compares with -1.
    ''' </summary>
    Public Function GetPreferences() As DataTable
        Dim cmdPreferences As New OleDbCommand
        Dim dtPreferences As New DataTable("Preferences")
        Dim daPreferences As New OleDbDataAdapter
        Try
            If _conCustom.State = ConnectionState.Closed Then
                _conCustom.Open()
            End If
            cmdPreferences.CommandText = "SELECT * FROM PREFERENCES WHERE APDefault=-1"
            cmdPreferences.Connection = _conCustom
            daPreferences.SelectCommand = cmdPreferences
            daPreferences.Fill(dtPreferences)
            Return dtPreferences
        Catch ex As Exception
            ' Logged under the GetExtractDictionary name before being rethrown.
            Logger.Log.Write("AbstractPlus.Conversion\DataManager.GetExtractDictionary" & vbCrLf & ex.Message)
            Throw ex
        Finally

            dtPreferences.Dispose()
            cmdPreferences.Dispose()

        End Try
    End Function

#End Region

End Class
