#Region "Imports..."
Imports System.Data.OleDb
Imports AbstractPlus.Utility
Imports AbstractPlus.Entities
Imports AbstractPlus.InterOp
Imports System.Text
Imports AbstractPlus.EditHelper
Imports XMLExchangePlus.Extract.Records

#End Region
''' <summary>
''' Moves abstract data between OleDb databases: it reads layout, display, control and configuration
''' tables from the custom and master databases, and writes converted abstract records into the six
''' linked tables Abstracts and Abstracts_2 through Abstracts_6 of the application database. Callers
''' assign the connection properties first; most readers open their connection when it is closed,
''' but the save and update paths begin a transaction on the application connection directly, so it
''' must already be open. Control-table rows carry each NAACCR item's number, width, justification
''' and a numeric table code (1, 2, 4, 8, 16, 32, or 31 for all six), which the save and update
''' methods use to route every buffered item. Failures are logged and rethrown, and the write paths
''' also show a message box and roll back their transaction. The remaining members compact a Jet
''' database, change its password and read or write application configuration.
''' </summary>
Public Class DataAccessLayer

#Region "Public Constants"
    ''' <summary>
    ''' The letter matches the Justification code that the save and update paths treat as
    ''' right-justify with spaces, where a value is padded on the left up to the field length.
    ''' </summary>
    Const PAD_SPACES_FORMAT As String = "R"

#End Region

#Region "Declarations"

#Region "Objects"
    ''' <summary>
    ''' Each DataAccessLayer gets its own ApplicationSetting; the display-based GetDictionary reads
    ''' RecordVersion and AutoFillAbstractor from it, and SaveV210Abstract reads AutoFillAbstractor,
    ''' to fill default values.
    ''' </summary>
    Private App As New ApplicationSetting

#End Region

#Region "Fields"

    ''' <summary>
    ''' Application Database Connection
    ''' </summary>
    ''' <remarks></remarks>
    Private _conAbsPlus As OleDbConnection

    ''' <summary>
    ''' Custom Database Connection
    ''' </summary>
    ''' <remarks></remarks>
    Private _conCustom As OleDbConnection

    ''' <summary>
    ''' Master database connection
    ''' </summary>
    ''' <remarks></remarks>
    Private _conMaster As OleDbConnection

    ''' <summary>
    ''' Local Data base Connection
    ''' </summary>
    ''' <remarks></remarks>
    Private _conLocal As OleDbConnection
    ''' <summary>
    ''' Supplies the "Provider" option that CompressDatabases places at the start of the connection
    ''' string for the compacted copy.
    ''' </summary>
    Private Config As New Configuration

    ''' <summary>
    ''' Shared, so it is computed once per application domain from the base directory of the running
    ''' application rather than from the current working directory.
    ''' </summary>
    Private Shared ConfigFileLocation As String = System.AppDomain.CurrentDomain.BaseDirectory + "MyConfig.cfg"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Application Database Connection
    ''' </summary>
    ''' <remarks></remarks>
    Property ConAbsPlus As OleDbConnection
        Set(value As OleDbConnection)
            ' No check or Open happens on assignment; UpdateV210Abstract, SaveV210Abstract and
            ' UpdateNAACCRVersion all run their commands on whatever connection is stored here,
            ' and the first two start a transaction on it without opening it.
            _conAbsPlus = value
        End Set
        Get
            Return _conAbsPlus
        End Get
    End Property

    ''' <summary>
    ''' Custom Database Connection
    ''' </summary>
    ''' <remarks></remarks>
    Property ConCustom As OleDbConnection
        Set(value As OleDbConnection)
            ' Every dictionary, control-table, preference and parameter query runs on this
            ' connection; most of them open it when closed, but the two-argument GetDictionary
            ' executes its reader without opening it.
            _conCustom = value
        End Set
        Get
            Return _conCustom
        End Get
    End Property

    ''' <summary>
    ''' Master database connection
    ''' </summary>
    ''' <remarks></remarks>
    Property ConMaster As OleDbConnection
        Set(value As OleDbConnection)
            ' GetAppSetting and GetHelpFileConfiguration open this connection on demand when they
            ' find it closed.
            _conMaster = value
        End Set
        Get
            Return _conMaster
        End Get
    End Property

    ''' <summary>
    ''' Local Data base Connection
    ''' </summary>
    ''' <remarks></remarks>
    Property ConLocal As OleDbConnection
        Set(value As OleDbConnection)
            _conLocal = value
        End Set
        Get
            Return _conLocal
        End Get
    End Property

#End Region

#End Region

#Region "Models"

    ''' <summary>
    ''' Returns every NAACCRParameters row whose [current] column equals the given integer, which is
    ''' concatenated straight into the SQL text; GetAppSetting runs the same query with the value 1
    ''' and then uses only the first row.
    ''' </summary>
    Public Function GetNAACCRParameters(ByVal current As Integer) As DataTable
        Dim cmd As New OleDbCommand("SELECT * FROM NAACCRParameters WHERE [current] = " & current, _conCustom)
        Dim da As New OleDbDataAdapter(cmd)
        Dim dt As New DataTable()
        Try

            ' The open happens only for the Closed state; a connection in any other state is used
            ' as it is by the fill below.
            If _conCustom.State = ConnectionState.Closed Then _conCustom.Open()
            cmd.CommandText = "SELECT * FROM NAACCRParameters WHERE [current] = " & current
            cmd.Connection = _conCustom
            ' The adapter opens nothing itself here because the connection is already open, and it
            ' leaves that connection open after filling.
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            ' The exception message is logged under this method's name before the same exception
            ' is passed on to the caller.
            log.Write("AbstractPlus.Conversion\DataAccessLayer.GetNAACCRParameters", ex.Message, True)
            Throw ex
        Finally
            dt.Dispose()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns a dictionary table from the underlying database.
    ''' </summary>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Function GetDictionary(ByVal strDictionaryTable As String) As DataTable
        ' Returns the raw rows of the named table, whose name is spliced directly into the SQL,
        ' and names the returned DataTable after that table; the column names are those of the
        ' source table, not the Field* names the other overloads produce.
        Dim cmd As New OleDbCommand
        Dim dt As New DataTable(strDictionaryTable)
        Dim da As New OleDbDataAdapter

        Try
            ' Opens the custom connection for any state other than Open, so a broken connection is
            ' also reopened, unlike the Closed-only checks elsewhere.
            If _conCustom.State <> ConnectionState.Open Then _conCustom.Open()

            ' Rows whose ctl_array_ap is NULL drop out as well as rows equal to zero, because NULL
            ' <> 0 does not evaluate to true in SQL.
            cmd.CommandText = String.Format("SELECT * FROM {0} WHERE ctl_array_ap <> 0", strDictionaryTable)
            cmd.Connection = _conCustom
            da.SelectCommand = cmd
            da.Fill(dt)

            Return dt
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\DataAccessLayer.GetDictionary", ex.Message, True)
            ' A bare Throw passes the original exception on with its stack trace intact.
            Throw
        Finally
            dt.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' used for legacy conversion.
    ''' </summary>
    ''' <param name="strDictionaryTable"></param>
    ''' <param name="iDisplayID"></param>
    ''' <param name="User"></param>
    ''' <returns></returns>
    ''' <remarks>Not in use for Qt version</remarks>
    Public Function GetDictionary(ByVal strDictionaryTable As String, ByVal iDisplayID As Integer, ByVal User As String) As DataTable
        'Construct the data table used here
        Dim dtDictionary As New DataTable(iDisplayID)

        ' A DataColumn created with only a name has the String data type, so every value stored in
        ' this table, including lengths, -1 markers and Boolean flags, is kept as text; for
        ' example FieldGridRow holds "-1" and FieldInvisible holds "False".
        Dim dcFieldName As New DataColumn("FieldName")
        Dim dcFieldNumber As New DataColumn("FieldNumber")
        Dim dcFieldDescription As New DataColumn("FieldDescription")
        Dim dcFieldStart As New DataColumn("FieldStart")
        Dim dcFieldLength As New DataColumn("FieldLength")
        Dim dcFieldStop As New DataColumn("FieldStop")
        Dim dcFieldGridRow As New DataColumn("FieldGridRow")
        Dim dcFieldJustify As New DataColumn("FieldJustify")
        Dim dcFieldPromptType As New DataColumn("FieldPromptType")
        Dim dcFieldPromptIndex As New DataColumn("FieldPromptIndex")
        Dim dcAuditPromptValue As New DataColumn("AuditPromptValue")
        Dim dcFieldAbstractTable As New DataColumn("FieldAbstractTable")
        Dim dcFieldInvisible As New DataColumn("FieldInvisible")
        Dim dcFieldProtected As New DataColumn("FieldProtected")
        Dim dcFieldValue As New DataColumn("FieldValue")
        Dim dcFieldAlias As New DataColumn("FieldAlias")
        Dim dcFieldEditHandle As New DataColumn("FieldEditHandle")
        Dim dcFieldCritical As New DataColumn("FieldCritical")
        Dim dcFieldDefault As New DataColumn("FieldDefault")

        Dim drDictionary As DataRow

        ' The dictionary table is added to this DataSet, so the table handed back to the caller
        ' belongs to a DataSet named NAACCRDataset.
        Dim dsNAACCR As New DataSet("NAACCRDataset")
        ' Working copy of the custom layout table; its rows are copied into the dictionary under
        ' the Field* column names and the table itself is not returned.
        Dim dtNAACCRLayout As New DataTable("DictionaryTable")
        ' Holds only the DisplayFields rows for the requested display id; it decides which
        ' dictionary rows receive default values.
        Dim dtDisplayFields As New DataTable("DisplayFields")
        ' Holds only the CriticalFields rows for the requested display id; it decides the 1 or 0
        ' value of FieldCritical.
        Dim dtCriticalFields As New DataTable("CriticalFields")
        ' Row index kept in step with the For Each over the dictionary rows, because the
        ' default-setting loop addresses rows both through the loop variable and through Rows(i).
        Dim i As Integer = 0
        Dim cmd As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim drSourceRow As DataRow
        Dim drDisplayRow As DataRow()
        Dim sFieldName As String


        ' All three source tables are read before the output columns are built, so a failure in
        ' any query stops the method before any dictionary row exists.
        Try

            'get the content of the Custom NAACCR layout and the Display fields
            If _conCustom.State = ConnectionState.Closed Then _conCustom.Open()
            ' Same filter as the one-argument overload, but the table name is trimmed first, so
            ' surrounding spaces in the argument do not break the SQL.
            cmd = New OleDbCommand("SELECT * FROM " & strDictionaryTable.Trim & " WHERE  ctl_array_ap <> 0", _conCustom)
            da = New OleDbDataAdapter(cmd)
            da.Fill(dtNAACCRLayout)

            If _conCustom.State = ConnectionState.Closed Then _conCustom.Open()
            cmd.Connection = _conCustom
            ' The display id is concatenated into the SQL; only display fields for this display
            ' are loaded, which keeps the later in-memory Select small.
            cmd = New OleDbCommand("SELECT * FROM DisplayFields WHERE displayfields.displayID = " & iDisplayID, _conCustom)
            da = New OleDbDataAdapter(cmd)
            da.Fill(dtDisplayFields)

            If _conCustom.State = ConnectionState.Closed Then _conCustom.Open()
            cmd.Connection = _conCustom

            ' Critical fields are filtered by the same display id, so an item can be critical on
            ' one display and not on another.
            cmd = New OleDbCommand("SELECT * FROM CriticalFields WHERE displayid = " & iDisplayID, _conCustom)
            da = New OleDbDataAdapter(cmd)
            da.Fill(dtCriticalFields)

            'Spend a little time and construct the appropriate data table fields
            dtDictionary.Columns.Add(dcFieldName)
            ' The order of these Add calls fixes the column order of the returned table, starting
            ' with FieldName and ending with FieldDefault.
            dtDictionary.Columns.Add(dcFieldNumber)
            dtDictionary.Columns.Add(dcFieldDescription)
            dtDictionary.Columns.Add(dcFieldStart)
            dtDictionary.Columns.Add(dcFieldLength)
            dtDictionary.Columns.Add(dcFieldStop)
            dtDictionary.Columns.Add(dcFieldGridRow)
            dtDictionary.Columns.Add(dcFieldJustify)
            dtDictionary.Columns.Add(dcFieldPromptType)
            dtDictionary.Columns.Add(dcFieldPromptIndex)
            dtDictionary.Columns.Add(dcAuditPromptValue)
            dtDictionary.Columns.Add(dcFieldAbstractTable)
            dtDictionary.Columns.Add(dcFieldInvisible)
            dtDictionary.Columns.Add(dcFieldProtected)
            dtDictionary.Columns.Add(dcFieldValue)
            dtDictionary.Columns.Add(dcFieldAlias)
            dtDictionary.Columns.Add(dcFieldEditHandle)
            dtDictionary.Columns.Add(dcFieldCritical)
            dtDictionary.Columns.Add(dcFieldDefault)

            ' Adding the table to the DataSet here makes it Tables(0), which is what the method
            ' returns at the end.
            dsNAACCR.Tables.Add(dtDictionary)

            'Import data from the NAACCR dictionary
            For Each drSourceRow In dtNAACCRLayout.Rows
                ' One dictionary row is created for each layout row that passed the ctl_array_ap
                ' filter, in the order the query returned them.
                drDictionary = dtDictionary.NewRow
                drDictionary("FieldName") = drSourceRow("FieldName")
                ' The NAACCR item number becomes FieldNumber, the key that both the display-field
                ' and critical-field lookups below match against.
                drDictionary("FieldNumber") = drSourceRow("NAACCR_Item_No")
                drDictionary("FieldDescription") = drSourceRow("Description")
                ' FieldValue starts empty and is only filled later for displayed fields, from
                ' their default.
                drDictionary("FieldValue") = String.Empty
                drDictionary("FieldLength") = drSourceRow("FieldLength")
                drDictionary("FieldStart") = drSourceRow("ColumnStart")
                drDictionary("FieldStop") = drSourceRow("ColumnStop")
                drDictionary("FieldJustify") = drSourceRow("Justification")
                drDictionary("FieldPromptType") = drSourceRow("Prompting")
                drDictionary("FieldPromptIndex") = drSourceRow("PromptingValue")
                drDictionary("AuditPromptValue") = drSourceRow("AuditPromptValue")
                ' IIf evaluates both branches before choosing, which is harmless here because both
                ' only read the same column; a DBNull table mapping becomes an empty string.
                drDictionary("FieldAbstractTable") = IIf(IsDBNull(drSourceRow("APAbsTable")), String.Empty, drSourceRow("APAbsTable"))
                drDictionary("FieldInvisible") = False
                drDictionary("FieldProtected") = drSourceRow("Protected")
                ' FieldGridRow and FieldEditHandle both start at -1 as a marker that no grid row
                ' or edit handle has been assigned yet.
                drDictionary("FieldGridRow") = -1
                drDictionary("FieldAlias") = IIf(IsDBNull(drSourceRow("Alias")), String.Empty, drSourceRow("Alias"))
                drDictionary("FieldEditHandle") = -1
                ' Rows are added immediately, so the default and critical loops below see every
                ' copied layout row.
                dtDictionary.Rows.Add(drDictionary)
            Next

            'set the fieldDefaults
            For Each row As DataRow In dtDictionary.Rows
                ' Builds a filter such as "DisplayID = 7 AND Naaccr_Item_No= 390" from the display
                ' id and the trimmed item number of the row at index i, which is the same row the
                ' For Each is visiting.
                drDisplayRow = dtDisplayFields.Select("DisplayID = " & iDisplayID & " AND Naaccr_Item_No= " & dtDictionary.Rows(i)("fieldnumber").ToString.Trim)
                ' Only items that appear on this display get a default and a starting value; every
                ' other row keeps FieldDefault as DBNull and FieldValue empty.
                If drDisplayRow.Length <> 0 Then
                    ' FieldDefault was never copied from the source, so it is DBNull at this point
                    ' and becomes an empty string; as a result the empty test that follows is true
                    ' for every displayed field.
                    dtDictionary.Rows(i)("FieldDefault") = IIf(IsDBNull(row("FieldDefault")), String.Empty, row("FieldDefault").ToString)
                    If String.IsNullOrEmpty(row("FieldDefault").ToString) Then
                        ' The item number is read back as text, so the cases below compare against
                        ' strings such as "10" and "50".
                        sFieldName = row("fieldnumber")
                        Select Case sFieldName
                            Case "10"
                                ' Item 10 always defaults to the single letter A when it is on the
                                ' display.
                                dtDictionary.Rows(i)("FieldDefault") = "A"
                            Case "50"
                                ' Item 50 takes the record version held by the ApplicationSetting
                                ' object of this class.
                                dtDictionary.Rows(i)("FieldDefault") = App.RecordVersion
                            Case "570"
                                ' Item 570 is filled with the User argument only when
                                ' AutoFillAbstractor is on; otherwise it keeps the empty default.
                                If App.AutoFillAbstractor = True Then
                                    dtDictionary.Rows(i)("FieldDefault") = User
                                End If
                            Case "2100"
                                ' Item 2100 gets the current date as eight digits, year then month
                                ' then day, with no separators.
                                dtDictionary.Rows(i)("FieldDefault") = Format(Today, "yyyyMMdd")
                            Case "2170"
                                ' Item 2170 becomes "AP " followed by the running assembly's
                                ' major, minor, build and minor-revision numbers joined by dots;
                                ' the check for an empty default is always true here because of
                                ' the earlier assignment.
                                If String.Format("{0}", dtDictionary.Rows(i)("FieldDefault")) = String.Empty Then dtDictionary.Rows(i)("FieldDefault") = "AP " & String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)
                            Case "10011"
                                ' Item 10011 stores the current date and time; because the column
                                ' is text, it is kept as the date's string form in the current
                                ' culture.
                                dtDictionary.Rows(i)("FieldDefault") = Date.Now
                            Case "10012"
                                ' Item 10012 defaults to zero, stored as the text "0".
                                dtDictionary.Rows(i)("FieldDefault") = 0
                        End Select
                        ' The chosen default, or an empty string for any other item number, is
                        ' copied into FieldValue so the displayed field starts with its default.
                        dtDictionary.Rows(i)("FieldValue") = String.Format("{0}", row("FieldDefault"))
                    End If
                End If
                ' Advances the index by hand so Rows(i) stays on the row the For Each is currently
                ' visiting.
                i += 1
            Next

            'set critical field values
            For i = 0 To dtDictionary.Rows.Count - 1
                ' Looks up the item in the already filtered critical-field rows; the item number
                ' is inserted without quotes, so the filter compares it as a number.
                Dim arr() As DataRow = dtCriticalFields.Select("displayID = " & iDisplayID & " AND naaccr_item_no= " & dtDictionary.Rows(i)("fieldnumber"))
                ' A nonzero array length converts to True, so any matching critical row marks the
                ' field critical.
                If arr.Length Then
                    ' FieldCritical is stored as the text "1" for critical and "0" otherwise
                    ' because the column is a string column.
                    dtDictionary.Rows(i)("FieldCritical") = 1
                Else
                    dtDictionary.Rows(i)("FieldCritical") = 0
                End If
            Next
            ' Tables(0) is the dictionary table added earlier, so this returns the same object
            ' that was filled above.
            Return dsNAACCR.Tables(0)
        Catch ex As Exception
            ' Logged under the same name as the one-argument overload, so log entries from the two
            ' cannot be told apart by the method name alone.
            log.Write("AbstractPlus.Conversion\DataAccessLayer.GetDictionary", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sets NAACCRRecVer to the fixed value 210 in Abstracts_2 for the single abstract with this
    ''' AbsRefID; it runs outside any transaction, so the change is committed as soon as the command
    ''' completes.
    ''' </summary>
    Friend Sub UpdateNAACCRVersion(AbsRefID As Integer)
        Try
            Dim cmd As New OleDbCommand
            ' Opens the application connection for any state other than Open before assigning it
            ' to the command.
            If _conAbsPlus.State <> ConnectionState.Open Then _conAbsPlus.Open()
            cmd.CommandText = "UPDATE Abstracts_2 " &
                              "SET NAACCRRecVer=210 " &
                              "WHERE AbsRefID = " & AbsRefID
            cmd.Connection = _conAbsPlus
            ' No row count is checked, so an AbsRefID with no Abstracts_2 row finishes quietly
            ' with nothing changed.
            cmd.ExecuteNonQuery()
        Catch ex As Exception

            log.Write("AbstractPlus.Conversion\DataAccessLayer.UpdateNAACCRVersion", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds a dictionary from the named table with a data reader and no display or critical-field
    ''' processing; its columns (FieldNumber, FieldAbstractTable, FieldJustify, FieldLength,
    ''' FieldProtected, FieldName) are the ones SaveV210Abstract looks up in its control table.
    ''' </summary>
    Public Function GetDictionary(ByVal strDictionaryTable As String, ByVal User As String) As DataTable
        'Reads a dictionary table and creates a data table.
        Dim dsNAACCR As New DataSet("NAACCRDataset")
        ' The returned table has eighteen columns, including FieldPatientTable and
        ' FieldMedicalsumTable; FieldEditHandle, FieldCritical and FieldDefault are not added to
        ' it, unlike the display-based overload.
        Dim dtNAACCRLayout As New DataTable("Dictionary")
        Dim dcFieldName As New DataColumn("FieldName")
        Dim dcFieldNumber As New DataColumn("FieldNumber")
        Dim dcFieldDescription As New DataColumn("FieldDescription")
        Dim dcFieldStart As New DataColumn("FieldStart")
        Dim dcFieldLength As New DataColumn("FieldLength")
        Dim dcFieldStop As New DataColumn("FieldStop")
        Dim dcFieldGridRow As New DataColumn("FieldGridRow")
        Dim dcFieldJustify As New DataColumn("FieldJustify")
        Dim dcFieldPromptType As New DataColumn("FieldPromptType")
        Dim dcFieldPromptIndex As New DataColumn("FieldPromptIndex")
        Dim dcAuditPromptValue As New DataColumn("AuditPromptValue")
        Dim dcFieldPatientTable As New DataColumn("FieldPatientTable")
        Dim dcFieldMedicalsumTable As New DataColumn("FieldMedicalsumTable")
        Dim dcFieldAbstractTable As New DataColumn("FieldAbstractTable")
        Dim dcFieldInvisible As New DataColumn("FieldInvisible")
        Dim dcFieldProtected As New DataColumn("FieldProtected")
        Dim dcFieldValue As New DataColumn("FieldValue")
        Dim dcFieldAlias As New DataColumn("FieldAlias")
        Dim dcFieldEditHandle As New DataColumn("FieldEditHandle")
        Dim dcFieldCritical As New DataColumn("FieldCritical")
        Dim dcFieldDefault As New DataColumn("FieldDefault")
        Dim drNAACCRLayout As DataRow
        Dim LoopCount As Integer = 0
        ' Holds the name of the row currently being copied, so the error log can show which layout
        ' row was being read when the failure occurred.
        Dim fieldName As String = ""
        ' Starts as Nothing so the Catch block can tell whether the reader was ever opened before
        ' trying to close it.
        Dim rdr As OleDbDataReader = Nothing
        Try
            ' The custom connection is not opened here, so ExecuteReader throws unless the caller
            ' has already opened it.
            Dim cmd2 As New OleDbCommand(String.Format("SELECT * FROM {0} WHERE  ctl_array_ap <> 0",
                                                       strDictionaryTable), _conCustom)
            rdr = cmd2.ExecuteReader
            'Spend a little time and construct the appropriate data table fields
            dtNAACCRLayout.Columns.Add(dcFieldName)
            dtNAACCRLayout.Columns.Add(dcFieldNumber)
            dtNAACCRLayout.Columns.Add(dcFieldDescription)
            dtNAACCRLayout.Columns.Add(dcFieldStart)
            dtNAACCRLayout.Columns.Add(dcFieldLength)
            dtNAACCRLayout.Columns.Add(dcFieldStop)
            dtNAACCRLayout.Columns.Add(dcFieldGridRow)
            dtNAACCRLayout.Columns.Add(dcFieldJustify)
            dtNAACCRLayout.Columns.Add(dcFieldPromptType)
            dtNAACCRLayout.Columns.Add(dcFieldPromptIndex)
            dtNAACCRLayout.Columns.Add(dcAuditPromptValue)
            dtNAACCRLayout.Columns.Add(dcFieldAbstractTable)
            dtNAACCRLayout.Columns.Add(dcFieldPatientTable)
            dtNAACCRLayout.Columns.Add(dcFieldMedicalsumTable)
            dtNAACCRLayout.Columns.Add(dcFieldInvisible)
            dtNAACCRLayout.Columns.Add(dcFieldProtected)
            dtNAACCRLayout.Columns.Add(dcFieldValue)
            dtNAACCRLayout.Columns.Add(dcFieldAlias)
            ' Each reader row becomes one output row; the reader is forward-only, so rows come out
            ' in the order the query returned them.
            While rdr.Read
                drNAACCRLayout = dtNAACCRLayout.NewRow
                fieldName = rdr("FieldName").ToString
                drNAACCRLayout("FieldName") = rdr("FieldName")
                ' Writes each item number and field name to the debug output, which only listeners
                ' attached in debug runs will see.
                System.Diagnostics.Debug.WriteLine(" NAACCR #: " & rdr("NAACCR_Item_No") & "  Field Name: " & rdr("FieldName"))
                drNAACCRLayout("FieldNumber") = rdr("NAACCR_Item_No")
                drNAACCRLayout("FieldDescription") = rdr("Description")
                drNAACCRLayout("FieldValue") = String.Empty
                drNAACCRLayout("FieldLength") = rdr("FieldLength")
                drNAACCRLayout("FieldStart") = rdr("ColumnStart")
                drNAACCRLayout("FieldStop") = rdr("ColumnStop")
                ' Justification, prompting and prompting value replace DBNull with an empty
                ' string, so later string comparisons on these columns do not meet DBNull.
                drNAACCRLayout("FieldJustify") = IIf(IsDBNull(rdr("Justification")), "", rdr("Justification"))
                drNAACCRLayout("FieldPromptType") = IIf(IsDBNull(rdr("Prompting")), "", rdr("Prompting"))
                drNAACCRLayout("FieldPromptIndex") = IIf(IsDBNull(rdr("PromptingValue")), "", rdr("PromptingValue"))
                drNAACCRLayout("AuditPromptValue") = IIf(IsDBNull(rdr("AuditPromptValue")), String.Empty,
                                                         rdr("AuditPromptValue"))


                drNAACCRLayout("FieldAbstractTable") = IIf(IsDBNull(rdr("APAbsTable")), String.Empty,
                                                           rdr("APAbsTable"))
                drNAACCRLayout("FieldInvisible") = False
                ' Protected is copied as it is; a DBNull here is stored as DBNull, and
                ' SaveV210Abstract later converts this column to Boolean for the CSSSF flags.
                drNAACCRLayout("FieldProtected") = rdr("Protected")
                drNAACCRLayout("FieldGridRow") = -1
                drNAACCRLayout("FieldAlias") = IIf(IsDBNull(rdr("Alias")), String.Empty, rdr("Alias"))
                ' Patient and medical-summary table markers are fixed at zero, stored as the text
                ' "0".
                drNAACCRLayout("FieldPatientTable") = 0
                drNAACCRLayout("FieldMedicalsumTable") = 0

                dtNAACCRLayout.Rows.Add(drNAACCRLayout)
            End While
            ' The reader must be closed before the connection can run another command, so it is
            ' closed before the table is returned.
            rdr.Close()


            Return dtNAACCRLayout
        Catch ex As Exception

            ' Appends the last field name read to the message, which narrows the failure to one
            ' layout row.
            log.Write("AbstractPlus.DAL\DataAccessLayer.GetDictionary", ex.Message + ControlChars.NewLine + fieldName,
                      True)
            ' Closes the reader on the failure path as well, so the connection is not left with an
            ' open reader when the exception is rethrown.
            If rdr IsNot Nothing Then rdr.Close()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the raw rows of the named control table, with the name spliced into the SQL;
    ''' UpdateV210Abstract reads columns such as NAACCR_Item_No, APAbsTable, Justification,
    ''' FieldLength and Protected from a table of this shape.
    ''' </summary>
    Public Function GetControlTable(ByVal ControlTableName As String) As DataTable

        Dim cmd As New OleDbCommand
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter

        Try
            If _conCustom.State <> ConnectionState.Open Then _conCustom.Open()

            ' The two conditions are joined by OR, so any row with a non-null ctl_array_ap is
            ' returned, zero included; for example 0 passes the second test, while NULL fails both
            ' and is left out.
            cmd.CommandText =
                String.Format("SELECT * FROM {0} WHERE ctl_array_ap <> 0 OR  ctl_array_ap Is Not Null",
                              ControlTableName)
            cmd.Connection = _conCustom
            da.SelectCommand = cmd
            da.Fill(dt)

            Return dt
        Catch ex As Exception
            log.Write("AbstractPlus.DAL\DataAccessLayer.GetControlTable",
                      ex.Message + ControlChars.NewLine + da.SelectCommand.CommandText, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Used to Save or Update an Abstract from the V 2.1 XML
    ''' </summary>
    ''' <param name="buffer"></param>
    ''' <remarks></remarks>
    Public Function UpdateV210Abstract(AbsRefID As Int64, buffer As Dictionary(Of Int32, XMLExchangePlus.NAACCRItem), controlTable As DataTable, iStatus As Integer, Optional bOffLoad As Boolean = False) As Int64

        ' Across the loop this variable holds the value currently stored in the database for the
        ' field being processed, quote-escaped and padded, and it is compared with the incoming
        ' value to decide whether a SET clause is needed.
        Dim sHistTypeICD03 As String = String.Empty
        Dim sDataValue As String = String.Empty
        Dim sProtectedValue As String = String.Empty
        Dim sFieldAttributes As String = String.Empty
        ' Table code taken from the control table's APAbsTable column: 1, 2, 4, 8, 16 and 32
        ' choose Abstracts through Abstracts_6, 31 writes to all six, and any other code leaves
        ' the item unwritten.
        Dim iTableID As Integer
        ' Collects the ICD-O-3 histology, which together with the ICD-O-2 histology and the
        ' primary site feeds the site recode computed after the loop.
        Dim sRecType As String = String.Empty
        Dim sHistTypeICDO2 As String = String.Empty
        Dim sPrimarySite As String = String.Empty
        Dim PatientFirstname As String = String.Empty
        Dim PatientLastname As String = String.Empty
        Dim sFieldName As String
        Dim itemCount As Integer

        ' Runs before the Try, so the application connection must already be open; an exception
        ' here bypasses the logging and rollback in the Catch block below.
        Dim dtrans As OleDbTransaction = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)
        ' The six readers below fetch the current row of each abstract table for this AbsRefID
        ' inside the same transaction, so comparisons see the data as the transaction sees it.
        Dim cmd1 As New OleDbCommand(String.Format("SELECT * FROM Abstracts WHERE AbsRefID = {0}", AbsRefID),
                                     _conAbsPlus, dtrans)
        Dim cmd2 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_2 WHERE AbsRefID = {0}", AbsRefID),
                                     _conAbsPlus, dtrans)
        Dim cmd3 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_3 WHERE AbsRefID = {0}", AbsRefID),
                                     _conAbsPlus, dtrans)
        Dim cmd4 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_4 WHERE AbsRefID = {0}", AbsRefID),
                                     _conAbsPlus, dtrans)
        Dim cmd5 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_5 WHERE AbsRefID = {0}", AbsRefID),
                                     _conAbsPlus, dtrans)
        Dim cmd6 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_6 WHERE AbsRefID = {0}", AbsRefID),
                                     _conAbsPlus, dtrans)

        Dim drControlTable As DataRow
        ' One SET-clause list per table; each clause is appended as "COLUMN = 'value', " and the
        ' final two characters are cut off when the UPDATE is built.
        Dim sSQL1 As String = String.Empty
        Dim sSQL2 As String = String.Empty
        Dim sSQL3 As String = String.Empty
        Dim sSQL4 As String = String.Empty
        Dim sSQL5 As String = String.Empty
        Dim sSQL6 As String = String.Empty
        ' A single command, enlisted in the same transaction, runs all six UPDATE statements one
        ' after another.
        Dim cmd7 As New OleDbCommand()
        cmd7.Connection = _conAbsPlus
        cmd7.Transaction = dtrans
        Dim rdr1, rdr2, rdr3, rdr4, rdr5, rdr6 As OleDbDataReader
        ' All six readers are opened before the Try, so a failure while opening one skips the
        ' Finally that closes the others.
        rdr1 = cmd1.ExecuteReader
        rdr2 = cmd2.ExecuteReader
        rdr3 = cmd3.ExecuteReader
        rdr4 = cmd4.ExecuteReader
        rdr5 = cmd5.ExecuteReader
        rdr6 = cmd6.ExecuteReader
        'Abstracts1 table
        Try
            ' Stage marker raised as execution goes deeper through the reads, the loop and the
            ' updates, from 1 up to 25.
            Dim loopcount As Integer = 1
            ' The nested reads require a row in every one of the six tables; if Abstracts has no
            ' row the Else branch returns without any change, while if a later table lacks its row
            ' the method reaches the commit with no UPDATE having been run.
            If rdr1.Read Then
                loopcount = 2
                If rdr2.Read Then
                    loopcount = 3
                    If rdr3.Read Then
                        loopcount = 4
                        If rdr4.Read Then
                            loopcount = 5
                            If rdr5.Read Then
                                loopcount = 6
                                If rdr6.Read Then
                                    loopcount = 7

                                    ' Every buffered item, keyed by NAACCR item number, is
                                    ' compared with the stored row and contributes at most one
                                    ' clause to a table's list, except the table 31 case, which
                                    ' can contribute to all six.
                                    For Each keyValuePair As KeyValuePair(Of Int32, XMLExchangePlus.NAACCRItem) In _
                                        buffer
                                        Try

                                            ' The control table is searched by NAACCR_Item_No as
                                            ' quoted text; when nothing matches, indexing the
                                            ' empty result with (0) throws and the handler below
                                            ' skips this item.
                                            drControlTable =
                                                controlTable.Select("NAACCR_Item_No='" + keyValuePair.Key.ToString + "'")(0)
                                        Catch ex As Exception
                                            ' The report includes the SET clauses built so far,
                                            ' which show how far the update had progressed before
                                            ' the unmatched item was met.
                                            Dim sb As New StringBuilder
                                            sb.AppendLine(ex.Message)
                                            sb.AppendLine("NAACCR Item " + keyValuePair.Key.ToString +
                                                          " not found in control Table")
                                            sb.AppendLine("SQL1: " + sSQL1)
                                            sb.AppendLine("SQL2: " + sSQL2)
                                            sb.AppendLine("SQL3: " + sSQL3)
                                            sb.AppendLine("SQL4: " + sSQL4)
                                            sb.AppendLine("SQL5: " + sSQL5)
                                            sb.AppendLine("SQL6: " + sSQL6)
                                            log.Write("AbstractPlus.Conversion\DataAccessLayer.UpdateV210Abstract",
                                                      sb.ToString(), True)
                                            MessageBox.Show(sb.ToString)
                                            ' A missing control row does not stop the save: after
                                            ' logging and showing the message, the loop moves on
                                            ' to the next item.
                                            Continue For
                                        End Try


                                        sFieldName = drControlTable("FieldName").ToString
                                        ' The APAbsTable value is converted to an Integer on
                                        ' assignment; a DBNull or non-numeric value throws here
                                        ' and rolls back the whole update.
                                        iTableID = drControlTable("APAbsTable")
                                        loopcount = 7
                                        ' The upper-cased field name is used both as the reader
                                        ' column key and as the column name written into the SET
                                        ' clauses.
                                        sFieldAttributes = drControlTable("FieldName").ToString.ToUpper
                                        sDataValue = keyValuePair.Value.DataValue ' Cell Value 
                                        ' A blank incoming value becomes spaces of the field
                                        ' length, for example three spaces for a length of 3, so
                                        ' it compares equal to a stored blank padded the same way;
                                        ' item 2090 is the exception and becomes an empty string.
                                        If sDataValue.Trim = "" Then
                                            If drControlTable("NAACCR_Item_No") = "2090" Then
                                                sDataValue = sDataValue.Trim
                                            Else
                                                sDataValue = Space(CType(drControlTable("FieldLength"), Integer))
                                            End If
                                        End If
                                        ' Quotes are doubled before padding, so the padded width
                                        ' counts the doubled quote: O'NEIL with a length of 10
                                        ' becomes O''NEIL plus three leading spaces under R
                                        ' justification, not four.
                                        sDataValue = sDataValue.Replace("'", "''")
                                        loopcount = 8
                                        'Clean up the value by enforcing lengths
                                        If IsDBNull(drControlTable("Justification")) = False Then
                                            loopcount = 9
                                            ' For example "12" with a field length of 5 becomes "
                                            ' 12"; a blank value becomes five spaces, the same as
                                            ' the earlier blank padding.
                                            If drControlTable("Justification") = "R" Then  'Right Justified
                                                sDataValue =
                                                    Space(drControlTable("FieldLength") - sDataValue.Trim.Length) +
                                                    sDataValue.Trim
                                            End If
                                            If drControlTable("Justification") = "Y" Then  'Numeric Right Justified
                                                loopcount = 10
                                                If sDataValue.Trim.Length > 0 Then
                                                    ' For example "7" with a field length of 3 becomes
                                                    ' "007"; blank values are skipped so they stay as
                                                    ' spaces rather than turning into zeros.
                                                    sDataValue =
                                                        StrDup(drControlTable("FieldLength") - sDataValue.Trim.Length,
                                                               "0") + sDataValue.Trim
                                                End If
                                            End If
                                            If drControlTable("Justification") = "B" Then
                                                If sDataValue.Trim.Length > 0 Then
                                                    sDataValue =
                                                        StrDup(drControlTable("FieldLength") - sDataValue.Trim.Length,
                                                               " ") + sDataValue.Trim
                                                End If
                                            End If
                                        End If
                                        'Determine the field attributes
                                        Select Case sFieldAttributes.ToUpper
                                            ' First and last names are kept from the raw
                                            ' DataValue, before escaping and padding, and are
                                            ' escaped only when the NameX clause is built after
                                            ' the loop.
                                            Case "FIRSTNAME"
                                                PatientFirstname = keyValuePair.Value.DataValue
                                            Case "LASTNAME"
                                                PatientLastname = keyValuePair.Value.DataValue


                                            Case "DTCASECOMP"
                                                ' Runs only when a slash appears after the first
                                                ' character; the value is split into three parts and
                                                ' the second and third are zero-padded to two
                                                ' digits, so "x/5/9" becomes "x0509"; fewer than
                                                ' three parts throws and rolls back the update.
                                                If sDataValue.Trim <> String.Empty And sDataValue.IndexOf("/") > 0 Then
                                                    Dim sArr = sDataValue.Split("/"c)
                                                    Dim a = sArr(0)
                                                    Dim b = sArr(1)
                                                    Dim c = sArr(2)

                                                    If b.Length < 2 Then
                                                        b = "0" & b
                                                    End If
                                                    If c.Length < 2 Then
                                                        c = "0" & c
                                                    End If
                                                    sDataValue = a & b & c
                                                End If
                                            Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED" 'Convert date fields
                                                ' Turns an eight-character yyyyMMdd value into
                                                ' MM/dd/yyyy by position, so ABCDEFGH becomes
                                                ' EF/GH/ABCD; because blanks were padded to the
                                                ' field length, a blank eight-wide value becomes "
                                                ' /  /    " rather than being skipped.
                                                If sDataValue <> String.Empty Then sDataValue =
                                                    String.Format("{0}/{1}/{2}", sDataValue.Substring(4, 2),
                                                                  sDataValue.Substring(6, 2),
                                                                  sDataValue.Substring(0, 4))
                                        End Select
                                        loopcount = 11
                                        ' Dispatches on the table code; each branch reads the
                                        ' stored value from its own reader and appends to its own
                                        ' clause list, while codes outside the listed cases add
                                        ' nothing.
                                        Select Case iTableID
                                            Case 1
                                                loopcount = 12

                                                ' Reads the stored Abstracts value by column name
                                                ' and turns DBNull into an empty string before the
                                                ' comparisons below.
                                                sHistTypeICD03 = IIf(IsDBNull(rdr1(sFieldAttributes)), String.Empty,
                                                                     rdr1(sFieldAttributes))
                                                'Added to ensure that the size of the data is not larger than the fields
                                                If sHistTypeICD03.Trim = "" Then
                                                    sHistTypeICD03 = Space(drControlTable("FieldLength"))
                                                End If
                                                ' Quotes are doubled in the stored value as well, so
                                                ' it is compared on the same escaped terms as the
                                                ' incoming value.
                                                sHistTypeICD03 = sHistTypeICD03.Replace("'", "''")

                                                ' A stored value wider than the control table's
                                                ' field length only raises a message box; processing
                                                ' continues with the comparison.
                                                If sHistTypeICD03.Length > drControlTable("FieldLength") Then
                                                    MessageBox.Show("Field Size is too small for " & drControlTable("FieldName") & vbCrLf &
                                                                    "Expected length " & drControlTable("FieldLength") & " Found " &
                                                                    sHistTypeICD03.Length)
                                                End If

                                                Select Case sFieldAttributes
                                                    Case "HISTTYPEICDO3"
                                                        ' The ICD-O-3 histology is kept for the recode
                                                        ' whether or not it changed, and a clause is written
                                                        ' only when it differs from the stored value,
                                                        ' ignoring case.
                                                        sRecType = sDataValue
                                                        If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                            sSQL1 = String.Format("{0} {1} = '{2}', ", sSQL1, sFieldAttributes,
                                                                                  sDataValue.TrimEnd(" "c))
                                                        End If
                                                    Case "HISTTYPEICDO2"
                                                        ' Same rule as the ICD-O-3 case, but the value is
                                                        ' kept as the ICD-O-2 histology input of the recode.
                                                        sHistTypeICDO2 = sDataValue
                                                        If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                            sSQL1 = String.Format("{0} {1} = '{2}', ", sSQL1, sFieldAttributes,
                                                                                  sDataValue.TrimEnd(" "c))
                                                        End If
                                                    Case "PSITE" 'Changed to PSITE not Primary Site
                                                        ' The primary site is kept as the site input of the
                                                        ' recode; it is written only when it differs from
                                                        ' the stored value.
                                                        sPrimarySite = sDataValue
                                                        If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                            sSQL1 = String.Format("{0} {1} = '{2}', ", sSQL1, sFieldAttributes,
                                                                                  sDataValue.TrimEnd(" "c))
                                                        End If
                                                    Case "SOCSEC"
                                                        ' Written only when it differs from the stored value
                                                        ' ignoring case, with trailing spaces removed, like
                                                        ' the general text case.
                                                        If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                            sSQL1 = String.Format("{0} {1} = '{2}', ", sSQL1, sFieldAttributes,
                                                                                  sDataValue.TrimEnd(" "c))
                                                        End If

                                                    Case "DATEOFFLOADED" 'If this is an offloaded record
                                                        ' When the save is an offload, the clause uses the
                                                        ' current system date from DateString in place of
                                                        ' the incoming value; otherwise this column is never
                                                        ' written here.
                                                        If bOffLoad = True Then
                                                            ' This clause and the PROJECT clauses end in a bare
                                                            ' comma; the recode and NameX clauses are always
                                                            ' appended after them, so the two characters cut off
                                                            ' at the end are always the ", " of the last clause.
                                                            sSQL1 = String.Format("{0} DateOffloaded = #{1}#,", sSQL1,
                                                                                  DateString)
                                                        End If
                                                    Case Else
                                                        ' Any column whose name contains PROJECT is written
                                                        ' as an unquoted integer every time, with no
                                                        ' comparison against the stored value; blank becomes
                                                        ' 0, and non-numeric text throws and rolls back the
                                                        ' update.
                                                        If sFieldAttributes.IndexOf("PROJECT") >= 0 Then

                                                            If sDataValue.Trim = String.Empty Then
                                                                sSQL1 = String.Format("{0} {1} = 0,", sSQL1, sFieldAttributes)

                                                            Else
                                                                sSQL1 = String.Format("{0} {1} = {2},", sSQL1, sFieldAttributes,
                                                                                      CType(sDataValue.Trim, Integer))
                                                            End If
                                                        Else
                                                            ' Non-blank values are written with trailing spaces
                                                            ' removed, and only when they differ from the stored
                                                            ' value ignoring case.
                                                            If sDataValue.Trim <> "" Then
                                                                If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 _
                                                                    Then
                                                                    sSQL1 = String.Format("{0} {1} = '{2}', ", sSQL1,
                                                                                          sFieldAttributes,
                                                                                          sDataValue.TrimEnd(" "c))
                                                                End If
                                                            Else
                                                                ' Blank incoming values are padded again to the
                                                                ' field length and written with their spaces, so a
                                                                ' stored non-blank value is overwritten by spaces
                                                                ' rather than left as it was.
                                                                If sDataValue.Trim = "" Then
                                                                    sDataValue =
                                                                        Space(drControlTable("FieldLength"))
                                                                End If
                                                                If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 _
                                                                    Then
                                                                    sSQL1 = String.Format("{0} {1} = '{2}', ", sSQL1,
                                                                                          sFieldAttributes,
                                                                                          sDataValue)
                                                                End If

                                                            End If
                                                        End If
                                                End Select

                                            Case 2
                                                loopcount = 13
                                                ' Same stored-value handling as Abstracts, but read
                                                ' from the Abstracts_2 reader and collected into the
                                                ' second clause list.
                                                sHistTypeICD03 = IIf(IsDBNull(rdr2(sFieldAttributes)), String.Empty,
                                                                     rdr2(sFieldAttributes))
                                                'Added to ensure that the size of the data is not larger than the fields
                                                If sHistTypeICD03.Trim = "" Then
                                                    sHistTypeICD03 = Space(drControlTable("FieldLength"))
                                                End If
                                                sHistTypeICD03 = sHistTypeICD03.Replace("'", "''")

                                                If sHistTypeICD03.Length > drControlTable("FieldLength") Then
                                                    MessageBox.Show("Field Size is too small for " & drControlTable("FieldName") & vbCrLf &
                                                                    "Expected length " & drControlTable("FieldLength") & " Found " &
                                                                    sHistTypeICD03.Length)
                                                End If

                                                If sDataValue.Trim <> "" Then
                                                    If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, sFieldAttributes,
                                                                              sDataValue.TrimEnd(" "c))
                                                    End If
                                                Else
                                                    If sDataValue.Trim = "" Then
                                                        sDataValue =
                                                            Space(drControlTable("FieldLength"))
                                                    End If
                                                    If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, sFieldAttributes,
                                                                              sDataValue)
                                                    End If
                                                End If

                                                ' The control table's Protected value drives the
                                                ' CSSSF flag columns below; DBNull and blanks become
                                                ' spaces, which Boolean.TryParse reads as False.
                                                sProtectedValue = IIf(IsDBNull(drControlTable("Protected")),
                                                                      String.Empty, drControlTable("Protected"))

                                                If sProtectedValue.Trim = "" Then
                                                    sProtectedValue = Space(drControlTable("FieldLength"))
                                                End If
                                                Select Case sFieldAttributes.ToUpper
                                                    Case "CSSSF1"
                                                        ' For each of the twenty-five CSSSF fields the
                                                        ' stored flag is compared with the parsed Protected
                                                        ' value; only the text True or False, ignoring case
                                                        ' and surrounding spaces, parses as a Boolean, so
                                                        ' any other text counts as False.
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF1Flag")), False,
                                                                      rdr2("CSSSF1Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            ' When the flags differ the flag column is set from
                                                            ' CInt of the Boolean, which gives -1 for True and 0
                                                            ' for False, written as the quoted text '-1' or '0'.
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF1Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF2"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF2Flag")), False,
                                                                      rdr2("CSSSF2Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF2Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF3"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF3Flag")), False,
                                                                      rdr2("CSSSF3Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF3Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF4"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF4Flag")), False,
                                                                      rdr2("CSSSF4Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF4Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If

                                                    Case "CSSSF5"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF5Flag")), False,
                                                                      rdr2("CSSSF5Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF5Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF6"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF6Flag")), False,
                                                                      rdr2("CSSSF6Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF6Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF7"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF7Flag")), False,
                                                                      rdr2("CSSSF7Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF7Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If

                                                    Case "CSSSF8"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF8Flag")), False,
                                                                      rdr2("CSSSF8Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF8Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF9"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF9Flag")), False,
                                                                      rdr2("CSSSF9Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF9Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF10"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF10Flag")), False,
                                                                      rdr2("CSSSF10Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF10Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF11"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF11Flag")), False,
                                                                      rdr2("CSSSF11Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF11Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF12"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF12Flag")), False,
                                                                      rdr2("CSSSF12Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF12Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF13"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF13Flag")), False,
                                                                      rdr2("CSSSF13Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF13Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF14"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF14Flag")), False,
                                                                      rdr2("CSSSF14Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF14Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF15"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF15Flag")), False,
                                                                      rdr2("CSSSF15Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF15Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF16"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF16Flag")), False,
                                                                      rdr2("CSSSF16Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF16Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF17"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF17Flag")), False,
                                                                      rdr2("CSSSF17Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF17Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF18"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF18Flag")), False,
                                                                      rdr2("CSSSF18Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF18Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF19"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF19Flag")), False,
                                                                      rdr2("CSSSF19Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF19Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF20"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF20Flag")), False,
                                                                      rdr2("CSSSF20Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF20Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF21"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF21Flag")), False,
                                                                      rdr2("CSSSF21Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF21Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF22"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF22Flag")), False,
                                                                      rdr2("CSSSF22Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF22Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF23"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF23Flag")), False,
                                                                      rdr2("CSSSF23Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF23Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF24"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF24Flag")), False,
                                                                      rdr2("CSSSF24Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF24Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                    Case "CSSSF25"
                                                        sHistTypeICD03 =
                                                            CType(IIf(IsDBNull(rdr2("CSSSF25Flag")), False,
                                                                      rdr2("CSSSF25Flag")), Boolean)
                                                        Dim tempProtectedValue As Boolean
                                                        Boolean.TryParse(sProtectedValue, tempProtectedValue)
                                                        If CBool(sHistTypeICD03) <> tempProtectedValue Then
                                                            sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF25Flag",
                                                                                  CInt(tempProtectedValue))
                                                        End If
                                                End Select
                                            Case 4
                                                loopcount = 14
                                                ' Table code 4 is Abstracts_3, read through the
                                                ' third reader and collected into the third clause
                                                ' list.
                                                sHistTypeICD03 = IIf(IsDBNull(rdr3(sFieldAttributes)), String.Empty,
                                                                     rdr3(sFieldAttributes))
                                                'Added to ensure that the size of the data is not larger than the fields
                                                If sHistTypeICD03.Trim = "" Then
                                                    sHistTypeICD03 = Space(drControlTable("FieldLength"))
                                                End If
                                                sHistTypeICD03 = sHistTypeICD03.Replace("'", "''")

                                                If sHistTypeICD03.Length > drControlTable("FieldLength") Then
                                                    MessageBox.Show("Field Size is too small for " & drControlTable("FieldName") & vbCrLf &
                                                                    "Expected length " & drControlTable("FieldLength") & " Found " &
                                                                    sHistTypeICD03.Length)
                                                End If
                                                Select Case sFieldAttributes
                                                    ' DateLastChgd is set to today's date as eight
                                                    ' digits, year then month then day, whenever this
                                                    ' item is in the buffer, whatever value it carries.
                                                    Case "DATELASTCHGD"
                                                        sSQL3 = String.Format("{0} {1} = '{2}', ", sSQL3, sFieldAttributes,
                                                                              Format(Today, "yyyyMMdd"))
                                                    Case Else
                                                        If sDataValue.Trim <> "" Then
                                                            If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                                sSQL3 = String.Format("{0} {1} = '{2}', ", sSQL3, sFieldAttributes,
                                                                                      sDataValue.TrimEnd(" "c))
                                                            End If

                                                        Else
                                                            If sDataValue.Trim = "" Then
                                                                sDataValue =
                                                                    Space(drControlTable("FieldLength"))
                                                            End If
                                                            If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                                sSQL3 = String.Format("{0} {1} = '{2}', ", sSQL3, sFieldAttributes,
                                                                                      sDataValue)
                                                            End If
                                                        End If
                                                End Select
                                            Case 8
                                                loopcount = 15
                                                ' Table code 8 is Abstracts_4; a blank incoming
                                                ' value is already padded to the field length at
                                                ' this point, except for item 2090, so no extra
                                                ' padding is needed before the comparison.
                                                sHistTypeICD03 = IIf(IsDBNull(rdr4(sFieldAttributes)), String.Empty,
                                                                     rdr4(sFieldAttributes))
                                                'Added to ensure that the size of the data is not larger than the fields
                                                If sHistTypeICD03.Trim = "" Then
                                                    sHistTypeICD03 = Space(drControlTable("FieldLength"))
                                                End If
                                                sHistTypeICD03 = sHistTypeICD03.Replace("'", "''")

                                                If sHistTypeICD03.Length > drControlTable("FieldLength") Then
                                                    MessageBox.Show("Field Size is too small for " & drControlTable("FieldName") & vbCrLf &
                                                                    "Expected length " & drControlTable("FieldLength") & " Found " &
                                                                    sHistTypeICD03.Length)
                                                End If
                                                If sDataValue.Trim <> "" Then
                                                    If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                        sSQL4 = String.Format("{0} {1} = '{2}', ", sSQL4, sFieldAttributes,
                                                                              sDataValue.TrimEnd(" "c))
                                                    End If

                                                Else
                                                    If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                        sSQL4 = String.Format("{0} {1} = '{2}', ", sSQL4, sFieldAttributes,
                                                                              sDataValue)
                                                    End If
                                                End If
                                            Case 16
                                                loopcount = 16
                                                ' Table code 16 is Abstracts_5, handled the same way
                                                ' as Abstracts_4 but through the fifth reader and
                                                ' clause list.
                                                sHistTypeICD03 = IIf(IsDBNull(rdr5(sFieldAttributes)), String.Empty,
                                                                     rdr5(sFieldAttributes))
                                                'Added to ensure that the size of the data is not larger than the fields
                                                If sHistTypeICD03.Trim = "" Then
                                                    sHistTypeICD03 = Space(drControlTable("FieldLength"))
                                                End If
                                                sHistTypeICD03 = sHistTypeICD03.Replace("'", "''")

                                                If sHistTypeICD03.Length > drControlTable("FieldLength") Then
                                                    MessageBox.Show("Field Size is too small for " & drControlTable("FieldName") & vbCrLf &
                                                                    "Expected length " & drControlTable("FieldLength") & " Found " &
                                                                    sHistTypeICD03.Length)
                                                End If
                                                If sDataValue.Trim <> "" Then
                                                    If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                        sSQL5 = String.Format("{0} {1} = '{2}', ", sSQL5, sFieldAttributes,
                                                                              sDataValue.TrimEnd(" "c))
                                                    End If

                                                Else
                                                    If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                        sSQL5 = String.Format("{0} {1} = '{2}', ", sSQL5, sFieldAttributes,
                                                                              sDataValue)
                                                    End If
                                                End If
                                            Case 32
                                                loopcount = 17

                                                ' Table code 32 is Abstracts_6; stored blanks are
                                                ' padded only when the control row names a table,
                                                ' which is always true on this branch.
                                                sHistTypeICD03 = IIf(IsDBNull(rdr6(sFieldAttributes)), String.Empty,
                                                                     rdr6(sFieldAttributes))
                                                'Added to ensure that the size of the data is not larger than the fields
                                                If sHistTypeICD03.Trim = "" And drControlTable("APAbstable").ToString.Trim <> "" Then
                                                    sHistTypeICD03 = Space(drControlTable("FieldLength"))
                                                End If
                                                sHistTypeICD03 = sHistTypeICD03.Replace("'", "''")

                                                If sHistTypeICD03.Length > drControlTable("FieldLength").ToString Then
                                                    MessageBox.Show("Field Size is too small for " & drControlTable("FieldName") & vbCrLf &
                                                                    "Expected length " & drControlTable("FieldLength") & " Found " &
                                                                    sHistTypeICD03.Length)
                                                End If
                                                If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                    If sDataValue.Trim <> "" Then
                                                        If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 _
                                                            Then
                                                            sSQL6 = String.Format("{0} {1} = '{2}', ", sSQL6, sFieldAttributes,
                                                                                  sDataValue.TrimEnd(" "c))
                                                        End If

                                                    Else
                                                        If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                            sSQL6 = String.Format("{0} {1} = '{2}', ", sSQL6, sFieldAttributes,
                                                                                  sDataValue)
                                                        End If
                                                    End If

                                                End If
                                            Case 31
                                                loopcount = 18
                                                ' Table code 31 compares against the Abstracts value
                                                ' only and, when it differs, writes the value as an
                                                ' unquoted integer to all six clause lists; a blank
                                                ' or non-numeric value throws and rolls back the
                                                ' update.
                                                sHistTypeICD03 = IIf(IsDBNull(rdr1(sFieldAttributes)), String.Empty,
                                                                     rdr1(sFieldAttributes))
                                                If sHistTypeICD03.Trim = "" Then
                                                    sHistTypeICD03 = Space(drControlTable("FieldLength"))

                                                End If
                                                If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                    sSQL1 = String.Format("{0} {1} = {2}, ", sSQL1, sFieldAttributes,
                                                                          CType(sDataValue, Integer))
                                                End If

                                                If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                    sSQL2 = String.Format("{0} {1} = {2}, ", sSQL2, sFieldAttributes,
                                                                          CType(sDataValue, Integer))
                                                End If

                                                If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                    sSQL3 = String.Format("{0} {1} = {2}, ", sSQL3, sFieldAttributes,
                                                                          CType(sDataValue, Integer))
                                                End If

                                                If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                    sSQL4 = String.Format("{0} {1} = {2}, ", sSQL4, sFieldAttributes,
                                                                          CType(sDataValue, Integer))
                                                End If

                                                If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                    sSQL5 = String.Format("{0} {1} = {2}, ", sSQL5, sFieldAttributes,
                                                                          CType(sDataValue, Integer))
                                                End If

                                                If String.Compare(sHistTypeICD03, sDataValue, True) <> 0 Then
                                                    sSQL6 = String.Format("{0} {1} = {2}, ", sSQL6, sFieldAttributes,
                                                                          CType(sDataValue, Integer))
                                                End If
                                        End Select
                                        ' Counts the items that reached the table dispatch and
                                        ' writes the running total to the debug output.
                                        itemCount += 1
                                        System.Diagnostics.Debug.WriteLine("Loop Count " & itemCount)
                                    Next
                                    loopcount = 18
                                    ' The recode runs on whatever histology and site values were
                                    ' seen; items missing from the buffer leave their input empty.
                                    Dim siteRecodes As New Recodes
                                    siteRecodes.HistologyICDO3 = sRecType
                                    siteRecodes.HistologyICDO2 = sHistTypeICDO2
                                    siteRecodes.Site = sPrimarySite
                                    siteRecodes.Compute()
                                    ' The three site-group columns and NameX are appended on every
                                    ' update, so the Abstracts clause list is never empty and the
                                    ' Abstracts UPDATE always runs.
                                    sSQL1 = String.Format("{0} grpSite3 = '{1}', ", sSQL1, siteRecodes.Recode)
                                    sSQL1 = String.Format("{0} grpSite2 = '{1}', ", sSQL1, siteRecodes.SubAggregateRecode)
                                    sSQL1 = String.Format("{0} grpSite1 = '{1}', ", sSQL1, siteRecodes.AggregateRecode)
                                    ' NameX is "Last, First" from the trimmed names with quotes
                                    ' doubled; if both names are absent it becomes a lone comma
                                    ' and space.
                                    sSQL1 = String.Format("{0} NameX = '{1}, {2}', ", sSQL1,
                                                          PatientLastname.Trim.Replace("'", "''"),
                                                          PatientFirstname.Trim.Replace("'", "''"))
                                    loopcount = 19
                                    cmd7.Connection = _conAbsPlus


                                    If sSQL1.Length > 0 Then
                                        ' Cutting the last two characters removes the trailing ",
                                        ' " of the final clause before the list is placed after
                                        ' SET.
                                        sSQL1 = String.Format("UPDATE ABSTRACTS SET {0} WHERE AbsRefID = {1}",
                                                              sSQL1.Substring(0, sSQL1.Length - 2), AbsRefID)
                                        cmd7.CommandText = sSQL1
                                        loopcount = 20
                                        cmd7.ExecuteNonQuery()
                                    End If
                                    ' Abstracts_2 is updated only when at least one of its
                                    ' columns, or a CSSSF flag, changed.
                                    If sSQL2.Length > 0 Then
                                        sSQL2 = String.Format("UPDATE ABSTRACTS_2 SET {0} WHERE AbsRefID = {1}",
                                                              sSQL2.Substring(0, sSQL2.Length - 2), AbsRefID)
                                        cmd7.CommandText = sSQL2
                                        loopcount = 21
                                        cmd7.ExecuteNonQuery()

                                    End If

                                    ' Abstracts_3 is updated only when it received a clause, such
                                    ' as the DateLastChgd clause whenever that item is present.
                                    If sSQL3.Length > 0 Then
                                        sSQL3 = String.Format("UPDATE ABSTRACTS_3 SET {0} WHERE AbsRefID = {1}",
                                                              sSQL3.Substring(0, sSQL3.Length - 2), AbsRefID)
                                        cmd7.CommandText = sSQL3
                                        loopcount = 22
                                        cmd7.ExecuteNonQuery()

                                    End If

                                    ' Abstracts_4 is updated only when one of its columns differed
                                    ' from the stored row.
                                    If sSQL4.Length > 0 Then
                                        sSQL4 = String.Format("UPDATE ABSTRACTS_4 SET {0} WHERE AbsRefID = {1}",
                                                              sSQL4.Substring(0, sSQL4.Length - 2), AbsRefID)
                                        cmd7.CommandText = sSQL4
                                        loopcount = 23
                                        cmd7.ExecuteNonQuery()

                                    End If

                                    ' Abstracts_5 is updated only when one of its columns differed
                                    ' from the stored row.
                                    If sSQL5.Length > 0 Then
                                        sSQL5 = String.Format("UPDATE ABSTRACTS_5 SET {0} WHERE AbsRefID = {1}",
                                                              sSQL5.Substring(0, sSQL5.Length - 2), AbsRefID)
                                        cmd7.CommandText = sSQL5
                                        loopcount = 24
                                        cmd7.ExecuteNonQuery()

                                    End If

                                    ' Abstracts_6 runs last; all six statements share the
                                    ' transaction, so a failure in any of them rolls back the ones
                                    ' before it too.
                                    If sSQL6.Length > 0 Then
                                        sSQL6 = String.Format("UPDATE ABSTRACTS_6 SET {0} WHERE AbsRefID = {1}",
                                                              sSQL6.Substring(0, sSQL6.Length - 2), AbsRefID)
                                        cmd7.CommandText = sSQL6
                                        loopcount = 25
                                        cmd7.ExecuteNonQuery()

                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' Reached when Abstracts has no row for this AbsRefID; disposing the transaction
                ' without committing it rolls it back, and the unchanged id is returned.
                dtrans.Dispose()
                Return AbsRefID
            End If
            ' Commits every UPDATE that ran, or nothing when a later table had no row and the loop
            ' was never entered.
            dtrans.Commit()
            Return AbsRefID
        Catch ex As Exception
            ' The failure report includes every clause list as it stood, so the log shows which
            ' columns had already been gathered for each table.
            Dim sb As New StringBuilder
            sb.AppendLine(ex.Message)
            sb.AppendLine("AbstractPlus.Conversion\DataAccessLayer.UpdateV210Abstract")
            sb.AppendLine("Transaction Rolledback")
            sb.AppendLine("SQL1: " + sSQL1)
            sb.AppendLine("SQL2: " + sSQL2)
            sb.AppendLine("SQL3: " + sSQL3)
            sb.AppendLine("SQL4: " + sSQL4)
            sb.AppendLine("SQL5: " + sSQL5)
            sb.AppendLine("SQL6: " + sSQL6)
            log.Write("AbstractPlus.Conversion\DataAccessLayer.UpdateV210Abstract", sb.ToString, True)

            MessageBox.Show(ex.Message, "Saving converted record", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' The rollback happens after the message box is dismissed, so the transaction stays
            ' open while the message is on screen.
            dtrans.Rollback()
            Throw ex
        Finally
            ' The readers are closed and the commands disposed on every path that enters the Try,
            ' including the early return when no Abstracts row exists.
            rdr1.Close()
            rdr2.Close()
            rdr3.Close()
            rdr4.Close()
            rdr5.Close()
            rdr6.Close()

            cmd1.Dispose()
            cmd2.Dispose()
            cmd3.Dispose()
            cmd4.Dispose()
            cmd5.Dispose()
            cmd6.Dispose()
            cmd7.Dispose()

        End Try
    End Function

    ''' <summary>
    ''' Save converted Abstract
    ''' </summary>
    ''' <param name="buffer"></param>
    ''' <param name="controlTable"></param>
    ''' <param name="UserID"></param>
    ''' <param name="iStatus"></param>
    ''' <param name="sNAACCRVer"></param>
    ''' <remarks></remarks>
    Public Function SaveV210Abstract(buffer As Dictionary(Of Int32, XMLExchangePlus.NAACCRItem),
                                     controlTable As DataTable,
                                     UserID As String, iStatus As Integer, sNAACCRVer As String) _
        As Int64
        ' Inserts a brand-new abstract: it takes the next id from AbsBaseID, builds one new row
        ' per abstract table from the buffered items, fills the derived columns and inserts all
        ' six rows inside one transaction, returning the new id.
        Dim AbsRefID As Long
        Dim iTableID As Integer
        Dim sDataValue As String
        Dim sFieldName As String
        Dim NAACCRItem As String = ""
        Dim PatientFirstname As String = String.Empty
        Dim PatientLastname As String = String.Empty
        Dim sRecType As String = String.Empty
        Dim sHistTypeICDO2 As String = String.Empty
        Dim sPrimarySite As String = String.Empty

        'create and initialize the transaction
        Dim dtrans As OleDbTransaction = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)
        'connect to the baseid
        Dim cmd1 As New OleDbCommand("SELECT baseid FROM AbsBaseID", _conAbsPlus, dtrans)
        ' The WHERE 1=2 condition returns no rows, so each Fill only gives an empty table with the
        ' target table's columns, ready for a new row.
        Dim cmd2 As New OleDbDataAdapter("SELECT * FROM Abstracts WHERE 1=2", _conAbsPlus)
        Dim cmd3 As New OleDbDataAdapter("SELECT * FROM Abstracts_2 WHERE 1=2", _conAbsPlus)
        Dim cmd4 As New OleDbDataAdapter("SELECT * FROM Abstracts_3 WHERE 1=2", _conAbsPlus)
        Dim cmd5 As New OleDbDataAdapter("SELECT * FROM Abstracts_4 WHERE 1=2", _conAbsPlus)
        Dim cmd6 As New OleDbDataAdapter("SELECT * FROM Abstracts_5 WHERE 1=2", _conAbsPlus)
        Dim cmd7 As New OleDbDataAdapter("SELECT * FROM Abstracts_6 WHERE 1=2", _conAbsPlus)
        'command builders generate the insert commands for the adapters
        Dim cb2 As New OleDbCommandBuilder(cmd2)
        ' Each command builder generates the INSERT statement its adapter uses when Update is
        ' called on the new rows.
        Dim cb3 As New OleDbCommandBuilder(cmd3)
        Dim cb4 As New OleDbCommandBuilder(cmd4)
        Dim cb5 As New OleDbCommandBuilder(cmd5)
        Dim cb6 As New OleDbCommandBuilder(cmd6)
        Dim cb7 As New OleDbCommandBuilder(cmd7)

        Dim dtAbstracts1 As New DataTable
        Dim dtAbstracts2 As New DataTable
        Dim dtAbstracts3 As New DataTable
        Dim dtAbstracts4 As New DataTable
        Dim dtAbstracts5 As New DataTable
        Dim dtAbstracts6 As New DataTable

        Try
            log.Write("AbstractPlus.DAL\DataAccessLayer.SaveV210Abstract", "Saving Abstract", True)
            ' Reads the stored base id; the value is then incremented, and that incremented value
            ' becomes both the new stored base id and this abstract's AbsRefID, so a stored 500
            ' gives a new abstract numbered 501.
            AbsRefID = CType(cmd1.ExecuteScalar, Int64)

            'Add the AbsRefID to this a retry Control Table
            If Not controlTable.Columns.Contains("AbsRefID") Then
                ' Adds an Integer AbsRefID column with a default of 0 to the caller's control
                ' table, so that table is changed for later use; the Contains check keeps a second
                ' call from adding it again.
                Dim dcAbsRefID As New DataColumn("AbsRefID", GetType(Integer))
                dcAbsRefID.DefaultValue = 0
                controlTable.Columns.Add(dcAbsRefID)
            End If

            ' Logs the value read from AbsBaseID before it is incremented, so the logged number is
            ' one less than the id actually given to the new abstract.
            log.Write("AbstractPlus.DAL\DataAccessLayer.SaveV210Abstract", "New AbsRefID " + AbsRefID.ToString, True)
            AbsRefID += 1
            ' The counter update runs inside the transaction, so a rollback later also restores
            ' the previous base id.
            cmd1.CommandText = String.Format("UPDATE absbaseid SET baseid = {0}", AbsRefID)
            cmd1.ExecuteNonQuery()
            log.Write("AbstractPlus.DAL\DataAccessLayer.SaveV210Abstract",
                      "Updated AbsRefID " + AbsRefID.ToString + cmd1.CommandText, True)
            'build the data table to be used in the update.

            cmd2.SelectCommand.Transaction = dtrans
            ' A command on a connection with a pending local transaction must name that
            ' transaction, so every select command is enlisted before Fill runs.
            cmd3.SelectCommand.Transaction = dtrans
            cmd4.SelectCommand.Transaction = dtrans
            cmd5.SelectCommand.Transaction = dtrans
            cmd6.SelectCommand.Transaction = dtrans
            cmd7.SelectCommand.Transaction = dtrans
            ' Enlists each generated INSERT command, so the inserts issued by the adapters' Update
            ' calls take part in the same transaction as the counter update.
            cb2.GetInsertCommand.Transaction = dtrans
            cb3.GetInsertCommand.Transaction = dtrans
            cb4.GetInsertCommand.Transaction = dtrans
            cb5.GetInsertCommand.Transaction = dtrans
            cb6.GetInsertCommand.Transaction = dtrans
            cb7.GetInsertCommand.Transaction = dtrans
            ' Filling the empty result gives each DataTable the target table's columns, which the
            ' new rows below are built from.
            cmd2.Fill(dtAbstracts1)
            cmd3.Fill(dtAbstracts2)
            cmd4.Fill(dtAbstracts3)
            cmd5.Fill(dtAbstracts4)
            cmd6.Fill(dtAbstracts5)
            cmd7.Fill(dtAbstracts6)

            ' The rows are created now but added to their tables only after every value is set, so
            ' each table gets exactly one new row per save.
            Dim drTable1 As DataRow = dtAbstracts1.NewRow
            Dim drTable2 As DataRow = dtAbstracts2.NewRow
            Dim drTable3 As DataRow = dtAbstracts3.NewRow
            Dim drTable4 As DataRow = dtAbstracts4.NewRow
            Dim drTable5 As DataRow = dtAbstracts5.NewRow
            Dim drTable6 As DataRow = dtAbstracts6.NewRow
            ' Editing is held open on each row until all buffered items and derived columns have
            ' been written.
            drTable1.BeginEdit()
            drTable2.BeginEdit()
            drTable3.BeginEdit()
            drTable4.BeginEdit()
            drTable5.BeginEdit()
            drTable6.BeginEdit()


            For Each keyValuePair As KeyValuePair(Of Int32, XMLExchangePlus.NAACCRItem) In buffer
                Dim itemNbr As Int32 = keyValuePair.Key
                ' The XML item id is kept only so the log can name an item that has no entry in
                ' the control table.
                NAACCRItem = keyValuePair.Value.NaaccrId

                Dim drControlTableItems() As DataRow
                ' Matches on the FieldNumber column as quoted text, the string column produced by
                ' the two-argument GetDictionary.
                drControlTableItems =
                    controlTable.Select("FieldNumber= '" + CStr(itemNbr) + "'")
                ' Items with no control row are logged and skipped; the save carries on with the
                ' rest of the buffer.
                If drControlTableItems.Length > 0 Then
                    sFieldName = drControlTableItems(0)("FieldName").ToString.ToUpper

                    ' An item with no target table stops the whole save: the exception reaches the
                    ' Catch block, which rolls back the transaction, base id included.
                    If drControlTableItems(0)("FieldAbstractTable").ToString.Trim = "" Then
                        MessageBox.Show(sFieldName + " is Not mapped to Abstract Table")
                        Throw New Exception(sFieldName + " is Not mapped to Abstract Table")
                    End If
                    iTableID = drControlTableItems(0)("FieldAbstractTable")
                    ' A missing DataValue becomes an empty string; values are not quote-escaped
                    ' here because the generated INSERT passes them as parameters.
                    sDataValue = IIf(CType(keyValuePair.Value.DataValue, Object) Is Nothing, String.Empty,
                                     keyValuePair.Value.DataValue)
                    ' Only R (spaces) and Y (zeros) justification are applied on insert; any other
                    ' code leaves the value as received.
                    If Not IsDBNull(drControlTableItems(0)("FieldJustify")) Then
                        If drControlTableItems(0)("FieldJustify").ToString = "R" Then  'Right Justified
                            sDataValue =
                                Space(drControlTableItems(0)("FieldLength") - sDataValue.Trim.Length) +
                                sDataValue.Trim
                        End If
                        If drControlTableItems(0)("FieldJustify").ToString = "Y" Then  'Numeric Right Justified
                            If sDataValue.Trim.Length > 0 Then
                                sDataValue =
                                    StrDup(drControlTableItems(0)("FieldLength") - sDataValue.Trim.Length, "0") +
                                    sDataValue.Trim
                            End If
                        End If
                    End If
                    Select Case sFieldName.ToUpper
                        Case "FIRSTNAME"
                            ' Concatenating an empty string turns a missing DataValue into an
                            ' empty string, so building NameX later does not fail on Nothing.
                            PatientFirstname = keyValuePair.Value.DataValue & String.Empty
                        Case "LASTNAME"
                            PatientLastname = keyValuePair.Value.DataValue & String.Empty
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED" 'Convert date fields
                            ' Same positional conversion as in the update path: an eight-character
                            ' value ABCDEFGH becomes EF/GH/ABCD before it is stored in the column.
                            If sDataValue <> String.Empty Then sDataValue =
                                String.Format("{0}/{1}/{2}", sDataValue.Substring(4, 2), sDataValue.Substring(6, 2),
                                              sDataValue.Substring(0, 4))

                    End Select
                    Select Case iTableID
                        Case 1
                            ' Keeps the histology and site values for the recode computed after
                            ' the loop; they are also written to their columns below like any
                            ' other item.
                            Select Case sFieldName
                                Case "HISTTYPEICDO3"
                                    sRecType = sDataValue
                                Case "HISTTYPEICDO2"
                                    sHistTypeICDO2 = sDataValue
                                Case "PSITE"
                                    sPrimarySite = sDataValue
                            End Select

                            ' Columns whose name contains PROJECT take integers: blank becomes 0,
                            ' and any other value is converted, so non-numeric text throws and
                            ' rolls back the save.
                            If sFieldName.IndexOf("PROJECT") >= 0 And sDataValue.Trim = String.Empty Then
                                drTable1(sFieldName) = CType(0, Integer)
                            ElseIf sFieldName.IndexOf("PROJECT") >= 0 Then
                                drTable1(sFieldName) = CType(sDataValue, Integer)
                            Else
                                ' Trailing spaces are removed before storing, so a blank or
                                ' space-padded value is stored as an empty string.
                                drTable1(sFieldName) = sDataValue.TrimEnd(" "c)
                            End If

                        Case 2
                            ' After the value is stored, a CSSSF field also sets its matching flag
                            ' column from the control row's FieldProtected, converted to Boolean
                            ' and then to -1 for True or 0 for False.
                            drTable2(sFieldName) = sDataValue.TrimEnd(" "c)

                            Select Case sFieldName.ToUpper
                                Case "CSSSF1"
                                    drTable2("CSSSF1Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"), Boolean))
                                Case "CSSSF2"
                                    drTable2("CSSSF2Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"), Boolean))
                                Case "CSSSF3"
                                    drTable2("CSSSF3Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"), Boolean))
                                Case "CSSSF4"
                                    drTable2("CSSSF4Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"), Boolean))
                                Case "CSSSF5"
                                    drTable2("CSSSF5Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"), Boolean))
                                Case "CSSSF6"
                                    drTable2("CSSSF6Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"), Boolean))
                                Case "CSSSF7"
                                    drTable2("CSSSF7Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"), Boolean))
                                Case "CSSSF8"
                                    drTable2("CSSSF8Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"), Boolean))
                                Case "CSSSF9"
                                    drTable2("CSSSF9Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"), Boolean))
                                Case "CSSSF10"
                                    drTable2("CSSSF10Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF11"
                                    drTable2("CSSSF11Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF12"
                                    drTable2("CSSSF12Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF13"
                                    drTable2("CSSSF13Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF14"
                                    drTable2("CSSSF14Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF15"
                                    drTable2("CSSSF15Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF16"
                                    drTable2("CSSSF16Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF17"
                                    drTable2("CSSSF17Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF18"
                                    drTable2("CSSSF18Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF19"
                                    drTable2("CSSSF19Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF20"
                                    drTable2("CSSSF20Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF21"
                                    drTable2("CSSSF21Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF22"
                                    drTable2("CSSSF22Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF23"
                                    drTable2("CSSSF23Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF24"
                                    drTable2("CSSSF24Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))
                                Case "CSSSF25"
                                    drTable2("CSSSF25Flag") = CInt(CType(drControlTableItems(0)("FieldProtected"),
                                                                    Boolean))


                            End Select
                        Case 4
                            ' Table codes 4, 8, 16 and 32 store the value, with trailing spaces
                            ' removed, in Abstracts_3 through Abstracts_6 respectively.
                            drTable3(sFieldName) = sDataValue.TrimEnd(" "c)

                        Case 8
                            drTable4(sFieldName) = sDataValue.TrimEnd(" "c)

                        Case 16
                            drTable5(sFieldName) = sDataValue.TrimEnd(" "c)
                        Case 32
                            drTable6(sFieldName) = sDataValue.TrimEnd(" "c)
                        Case 31
                            ' Table code 31 puts the new AbsRefID, not the incoming value, into
                            ' that column of every one of the six rows.
                            drTable1(sFieldName) = AbsRefID
                            drTable2(sFieldName) = AbsRefID
                            drTable3(sFieldName) = AbsRefID
                            drTable4(sFieldName) = AbsRefID
                            drTable5(sFieldName) = AbsRefID
                            drTable6(sFieldName) = AbsRefID

                    End Select
                Else
                    ' Logged under the name SaveNewAbstract, which is the name to search the log
                    ' for when tracing skipped items.
                    log.Write("AbstractPlus.DAL\DataAccessLayer.DBManager.SaveNewAbstract",
                              "NAACCR Item " & itemNbr & " xml Naaccr ID " + NAACCRItem +
                              " is not selected for Abstracts Plus in Control Table ", True)
                End If
                ' Set again on every pass so each row carries the new id, replacing any value a
                ' buffer item may have placed in an AbsRefID column.
                drTable1("AbsRefID") = AbsRefID
                drTable2("AbsRefID") = AbsRefID
                drTable3("AbsRefID") = AbsRefID
                drTable4("AbsRefID") = AbsRefID
                drTable5("AbsRefID") = AbsRefID
                drTable6("AbsRefID") = AbsRefID
            Next
            ' DateLastChgd always gets today's date as eight digits, year then month then day,
            ' whatever the buffer held.
            drTable3("DateLastChgd") = Format(Today, "yyyyMMdd")
            ' NameX is "Last, First" from the trimmed names; with both names absent it is just ",
            ' ".
            drTable1("NameX") = String.Format("{0}, {1}", PatientLastname.Trim, PatientFirstname.Trim)

            drTable1("Completed") = iStatus
            ' Status 1 or 3 stamps today's date as the case completion date; any other status
            ' keeps whatever value the buffer supplied.
            Select Case iStatus
                Case 3, 1
                    drTable1("DtCaseComp") = Format(Today, "yyyyMMdd")
            End Select

            ' RecType, NAACCRRecVer, DateCreated and VendorName are set here, after the loop, so
            ' they replace any buffered values; VendorName is "AP " plus the four assembly version
            ' parts.
            drTable2("RecType") = "A"
            drTable2("NAACCRRecVer") = sNAACCRVer
            drTable1("DateCreated") = DateTime.Now
            drTable2("VendorName") = "AP " &
                                     String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major,
                                                   My.Application.Info.Version.Minor, My.Application.Info.Version.Build,
                                                   My.Application.Info.Version.MinorRevision)

            ' Abstractor is filled from UserID only when the buffer left it empty and
            ' AutoFillAbstractor is on.
            If String.IsNullOrEmpty(drTable1("abstractor") & String.Empty) Then
                If App.AutoFillAbstractor = True Then
                    drTable1("abstractor") = String.Format("{0}", UserID)
                End If
            End If
            ' DateCaseInitiated defaults to today's date as eight digits when the buffer did not
            ' supply it.
            If String.IsNullOrEmpty(drTable1("DateCaseInitiated") & String.Empty) Then
                drTable1("DateCaseInitiated") = String.Format("{0}", Format(Today, "yyyyMMdd"))
            End If

            ' The recode works from the histology and site captured in the loop, and its three
            ' results become the grpSite3, grpSite2 and grpSite1 columns.
            Dim x As New Recodes
            x.HistologyICDO3 = sRecType
            x.HistologyICDO2 = sHistTypeICDO2
            x.Site = sPrimarySite
            x.Compute()
            drTable1("grpSite3") = x.Recode
            drTable1("grpSite2") = x.SubAggregateRecode
            drTable1("grpSite1") = x.AggregateRecode
            drTable1.EndEdit()
            drTable2.EndEdit()
            drTable3.EndEdit()
            drTable4.EndEdit()
            drTable5.EndEdit()
            drTable6.EndEdit()


            ' Adding the edited rows marks them as new, so each adapter's Update issues one INSERT
            ' for its table.
            dtAbstracts1.Rows.Add(drTable1)
            dtAbstracts2.Rows.Add(drTable2)
            dtAbstracts3.Rows.Add(drTable3)
            dtAbstracts4.Rows.Add(drTable4)
            dtAbstracts5.Rows.Add(drTable5)
            dtAbstracts6.Rows.Add(drTable6)

            ' Inserts run in table order from Abstracts to Abstracts_6; a failure in any of them
            ' rolls back the earlier inserts and the base id change.
            cmd2.Update(dtAbstracts1)
            cmd3.Update(dtAbstracts2)
            cmd4.Update(dtAbstracts3)
            cmd5.Update(dtAbstracts4)
            cmd6.Update(dtAbstracts5)
            cmd7.Update(dtAbstracts6)
            ' Commits the counter update and all six inserts together, then returns the new
            ' AbsRefID.
            dtrans.Commit()
            Return AbsRefID

        Catch ex As Exception
            ' Rolls back first, undoing the base id increment and any inserts, before the table
            ' name is worked out for the message.
            dtrans.Rollback()

            Dim tableName As String = String.Empty
            ' iTableID holds the table code of the last item processed, so after a failure during
            ' the inserts it names that item's table rather than the table whose insert failed.
            Select Case iTableID
                Case 1
                    tableName = "Abstracts"
                Case 2
                    tableName = "Abstracts_2"
                Case 4
                    tableName = "Abstracts_3"
                Case 8
                    tableName = "Abstracts_4"
                Case 16
                    tableName = "Abstracts_5"
                Case 32
                    tableName = "Abstracts_6"
                Case 31
                    tableName = "All Abstracts Table"
            End Select

            ' The logged command text is the base id UPDATE, which shows the id that was being
            ' assigned when the save failed.
            log.Write("AbstractPlus.DAL\DataAccessLayer.DBManager.SaveNewAbstract",
                      ex.Message + ControlChars.NewLine + cmd1.CommandText, True)
            MessageBox.Show(ex.Message + ControlChars.NewLine + "Table Name " + tableName,
                            "Saving Abstracts Record",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Throw ex
        Finally
            ' The adapters, tables and base id command are disposed on every path; the command
            ' builders are not disposed here.
            dtAbstracts1.Dispose()
            dtAbstracts2.Dispose()
            dtAbstracts3.Dispose()
            dtAbstracts4.Dispose()
            dtAbstracts5.Dispose()
            dtAbstracts6.Dispose()
            cmd2.Dispose()
            cmd3.Dispose()
            cmd4.Dispose()
            cmd5.Dispose()
            cmd6.Dispose()
            cmd7.Dispose()
            cmd1.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole HelpFile table through the connection the caller passes in, opening it only
    ''' when it is closed and leaving it open afterwards.
    ''' </summary>
    Public Function GetHelpFileInfo(ByVal objConn As OleDbConnection) As DataTable
        Dim dt As New DataTable
        Dim cmd As New OleDbCommand
        Dim da As New OleDbDataAdapter

        Try
            If objConn.State = ConnectionState.Closed Then objConn.Open()
            cmd.Connection = objConn
            cmd.CommandText = "SELECT * FROM HelpFile"
            da.SelectCommand = cmd
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\DataAccessLayer.GetHelpFile", ex.Message, True)
            Throw ex
        Finally
            dt.Dispose()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as the help file reader, but returns every row of AppConfiguration from the
    ''' caller's connection.
    ''' </summary>
    Public Function GetAppConfiguration(ByVal objConn As OleDbConnection) As DataTable
        Dim dt As New DataTable
        Dim cmd As New OleDbCommand
        Dim da As New OleDbDataAdapter

        Try
            If objConn.State = ConnectionState.Closed Then objConn.Open()
            cmd.Connection = objConn
            cmd.CommandText = "SELECT * FROM AppConfiguration"
            da.SelectCommand = cmd
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\DataAccessLayer.GetAppConfiguration", ex.Message, True)
            Throw ex
        Finally
            dt.Dispose()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Saves Application configuration information on the database
    ''' </summary>
    ''' <param name="objConn">database connection</param>
    ''' <param name="fieldName">Config field name</param>
    ''' <param name="fieldValue">Config field value</param>
    ''' <param name="fieldType">The field data type</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveAppConfiguration(ByVal objConn As OleDbConnection, ByVal fieldName As String, ByVal fieldValue As String, ByVal fieldType As String) As Boolean
        ' Updates one named column on every row of AppConfiguration, since the statement has no
        ' WHERE clause; the field name is inserted into the SQL text as given.
        Dim dt As New DataTable
        Dim cmd As New OleDbCommand
        Dim SQLStatement As String = String.Empty

        Try
            ' String and date values are sent as a positional parameter, while number and boolean
            ' values are concatenated into the SQL text; any other fieldType leaves the command
            ' text empty, so ExecuteNonQuery throws.
            If fieldType = "string" Then SQLStatement = "UPDATE AppConfiguration SET " & fieldName & " = ?"
            If fieldType = "date" Then SQLStatement = "UPDATE AppConfiguration SET " & fieldName & " = ?"
            If fieldType = "number" Then SQLStatement = "UPDATE AppConfiguration SET " & fieldName & " = " & fieldValue
            If fieldType = "boolean" Then SQLStatement = "UPDATE AppConfiguration SET " & fieldName & " = " & fieldValue

            If objConn.State = ConnectionState.Closed Then objConn.Open()
            cmd.Connection = objConn
            cmd.CommandText = SQLStatement
            If fieldType = "string" OrElse fieldType = "date" Then cmd.Parameters.AddWithValue("?", fieldValue)
            Dim iResult As Object = cmd.ExecuteNonQuery()
            ' Returns True only when exactly one row changed; a table with two configuration rows
            ' gives 2 and therefore False even though both rows were updated.
            If iResult = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\DataAccessLayer.UpdateAppConfiguration", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Creates, opens and returns a new connection from the trimmed connection string; the caller
    ''' owns the returned connection and is responsible for closing it.
    ''' </summary>
    Public Function OpenDatabaseConnection(ByVal ConnectionString As String) As OleDbConnection
        Dim objConn As New OleDbConnection
        Try
            objConn.ConnectionString = ConnectionString.Trim
            ' A new connection always starts Closed, so Open runs on every call.
            If objConn.State <> ConnectionState.Open Then objConn.Open()
            Return objConn
        Catch ex As Exception
            log.Write("AbstractPlus.DAL\DataAccessLayer.OpenDatabaseConnection", ex.Message, True)
            ' Closes the unopened connection on failure before the exception is rethrown.
            objConn.Close()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Compacts the Jet database behind the given connection into a temporary file next to it, then
    ''' replaces the original file with the compacted copy; the connection is closed by this method
    ''' and stays closed afterwards.
    ''' </summary>
    Public Sub CompressDatabases(ByVal strPassword As String, ByVal cn As OleDbConnection)
        Dim jro As JRO.JetEngine = New JRO.JetEngine()
        ' The temporary name replaces the last four characters of the data source, so X.mdb
        ' becomes Xtemp.mdb in the same folder.
        Dim stemp = cn.DataSource.Substring(0, cn.DataSource.Length - 4) & "temp.mdb"
        Dim strDestinationConn As String
        Dim sPath As String = cn.DataSource
        Dim sConn As String = cn.ConnectionString
        Dim strConBuilder As New StringBuilder

        Try
            ' The destination connection string starts with the provider from the configuration
            ' file, followed by the temporary data source and a database password entry.
            strConBuilder.Append(Config.GetOption("Provider") & ";")
            'Compact into the temp file
            If sPath.IndexOf("Master.mdb") < 0 Then
                strConBuilder.Append("Data Source=" & stemp & ";")
            ElseIf sPath.IndexOf("Absplus.mdb") < 0 Then
                strConBuilder.Append("Data Source=" & stemp & ";")
            End If
            strConBuilder.Append("Jet OLEDB:Database Password=" & "YOUR_DB_PASSWORD" &
                                 ";")

            strDestinationConn = strConBuilder.ToString
            ' The source connection is closed before compaction, because the compaction works on
            ' the file itself rather than through an open connection.
            cn.Close()
            jro = New JRO.JetEngine()

            ' When the saved connection string has no ";Password=" entry, the given password is
            ' appended to it; the append relies on that string already ending with a semicolon.
            If cn.ConnectionString.IndexOf(";Password=") <= 0 Then
                jro.CompactDatabase(String.Format("{0}Password={1};", sConn, strPassword), strDestinationConn)
            Else
                jro.CompactDatabase(sConn, strDestinationConn)
            End If

            ' The compacted copy replaces the original by deleting the original, copying the
            ' temporary file into its place, then deleting the temporary file.
            System.IO.File.Delete(sPath)
            System.IO.File.Copy(stemp, sPath)
            System.IO.File.Delete(stemp)

        Catch ex As Exception
            log.Write("AbstractPlus.DAL\DataAccessLayer.CompressDatabases", ex.Message.ToString, True)
            Throw ex
        Finally
            If Not jro Is Nothing Then jro = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Runs the Jet ALTER DATABASE PASSWORD statement on the given connection, which must already
    ''' be open; the new password comes first and the current one second.
    ''' </summary>
    Public Sub Set_UpdateDBPassword(ByVal cn As OleDbConnection, ByVal strNewPassword As String, Optional ByVal strPassword As String = "")
        Dim cmd As New OleDbCommand
        Try
            With cmd
                .Connection = cn
                If String.IsNullOrEmpty(strPassword) Then
                    ' An empty current password is sent as NULL, the form used when the database
                    ' has no password yet.
                    .CommandText = String.Format("ALTER DATABASE PASSWORD [{0}] NULL", strNewPassword)
                    .ExecuteNonQuery()
                Else
                    .CommandText = String.Format("ALTER DATABASE PASSWORD [{0}] [{1}]", strNewPassword, strPassword)
                    .ExecuteNonQuery()
                End If
            End With
        Catch ex As Exception
            log.Write("AbstractPlus.DAL\DataAccessLayer.Set_UpdateDBPassword ", ex.Message, True)
            Throw ex
        Finally
            If Not cmd Is Nothing Then cmd = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns every AppConfiguration row from the application connection, opening it when needed;
    ''' unlike GetAppConfiguration it writes nothing to the log before rethrowing.
    ''' </summary>
    Public Function GetAppConfig() As DataTable
        Dim objDA As New OleDbDataAdapter
        Dim cmd As New OleDbCommand
        Dim dt As New DataTable
        Try
            If ConAbsPlus.State <> ConnectionState.Open Then ConAbsPlus.Open()
            cmd.Connection = ConAbsPlus
            cmd.CommandText = "SELECT * FROM AppConfiguration"
            objDA.SelectCommand = cmd
            objDA.Fill(dt)
            Return dt
        Catch ex As Exception
            Throw ex
        Finally
            cmd.Dispose()
            objDA.Dispose()
            dt.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Builds an ApplicationSetting in two steps: the current NAACCRParameters row from the custom
    ''' database names a NAACCR version, and that version's row in the master database supplies four
    ''' record-layout values.
    ''' </summary>
    Public Function GetAppSetting() As ApplicationSetting
        Dim dtNAACCRParameters As New DataTable
        Dim dtNAACCRVer As New DataTable
        Dim cmd As New OleDbCommand
        Dim da As New OleDbDataAdapter
        Dim drNAACCRParameters As DataRow

        Dim cmd1 As New OleDbCommand
        Dim da1 As New OleDbDataAdapter
        Dim drNAACCRVer As DataRow
        Dim appSetting As New ApplicationSetting


        Try
            If ConCustom.State = ConnectionState.Closed Then ConCustom.Open()

            cmd.Connection = ConCustom
            cmd.CommandText = "SELECT * FROM NAACCRParameters WHERE [current] = 1"
            da.SelectCommand = cmd
            da.Fill(dtNAACCRParameters)
            ' Only the first current row is used; with no current row, Rows(0) throws and the
            ' failure is logged and rethrown.
            drNAACCRParameters = dtNAACCRParameters.Rows(0)

            If ConMaster.State = ConnectionState.Closed Then ConMaster.Open()
            cmd1.Connection = ConMaster
            cmd1.CommandText = "SELECT * FROM [NAACCR Versions]  WHERE VersionID = ?"
            ' The version id is passed as text through a positional parameter rather than
            ' concatenated into the SQL.
            cmd1.Parameters.AddWithValue("?", drNAACCRParameters("NAACCRVersion").ToString())
            da1.SelectCommand = cmd1
            da1.Fill(dtNAACCRVer)
            ' A version id missing from [NAACCR Versions] also makes Rows(0) throw.
            drNAACCRVer = dtNAACCRVer.Rows(0)

            With appSetting
                ' Only the version column, the abstract record length and the confidential and
                ' incidence record lengths are set; every other ApplicationSetting property keeps
                ' its default value.
                .VersionIDColumn = CType(drNAACCRVer("ColVersionID"), Integer)
                .RecordLength = CType(drNAACCRVer("LenAbstract"), Integer)
                .ConfidentialRecordLength = CType(drNAACCRVer("LenConfidential"), Integer)
                .IncidenceRecordLength = CType(drNAACCRVer("LenIncidence"), Integer)
            End With
            Return appSetting
        Catch ex As Exception
            log.Write("AbstractPlus.DAL\DataAccessLayer.GetAppSetting ", ex.Message, True)
            Throw ex
        Finally

            cmd.Dispose()
            cmd1.Dispose()

        End Try
    End Function


    ''' <summary>
    ''' Returns the preference rows flagged as default; in Jet a true Yes/No value is stored as -1,
    ''' which is the value this query tests for.
    ''' </summary>
    Public Function GetPreferences() As DataTable
        Dim cmd As New OleDbCommand
        Dim dt As New DataTable("Preferences")
        Dim da As New OleDbDataAdapter

        Try
            If ConCustom.State = ConnectionState.Closed Then ConCustom.Open()

            cmd.CommandText = "SELECT * FROM PREFERENCES WHERE APDefault=-1"
            cmd.Connection = ConCustom
            da.SelectCommand = cmd
            da.Fill(dt)

            Return dt
        Catch ex As Exception
            log.Write("AbstractPlus.DAL\DataAccessLayer.GetExtractDictionary", ex.Message, True)
            Throw ex
        Finally
            dt.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole HelpFile table from the master connection, opening it when closed;
    ''' GetHelpFileInfo runs the same query on a connection the caller supplies.
    ''' </summary>
    Public Function GetHelpFileConfiguration() As DataTable
        Dim cmd As New OleDbCommand
        Dim dt As New DataTable("Preferences")
        Dim da As New OleDbDataAdapter

        Try
            If ConMaster.State = ConnectionState.Closed Then ConMaster.Open()

            cmd.CommandText = "SELECT * FROM HelpFile"
            cmd.Connection = ConMaster
            da.SelectCommand = cmd
            da.Fill(dt)

            Return dt
        Catch ex As Exception
            log.Write("AbstractPlus.DAL\DataAccessLayer.GetHelpFileConfiguration", ex.Message, True)
            Throw ex
        Finally
            dt.Dispose()
            cmd.Dispose()
        End Try
    End Function


#End Region
End Class
