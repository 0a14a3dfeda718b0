' Copies rows between OleDb databases when building audit databases, creates audit tables from a
' DataTable's schema, and maintains the AuditDatabases table that links each audit database name
' to a display ID. CopySQLTablestoAccess fills a DataSet from the source query. For Preferences,
' Users and HospCodes queries it writes one literal INSERT per row; for any other query it hands
' added rows to a command builder. CreateAuditTable issues its DDL on _conAbsPlus rather than on a
' passed connection. InsertAuditDisplayType falls back to UpdateAuditDisplayType, and nothing here
' opens or closes a connection, so callers must open them before the methods that execute
' commands.
Imports System.Data.OleDb
Imports AbstractPlus.Entities
Imports AbstractPlus.Logger
Imports System.Windows.Forms

Partial Public Class DBManager

    ''' <summary>
    ''' The branch is chosen by case-sensitive substring tests on strSQL, checked in the order
    ''' Preferences, Users, HospCodes. A query that mentions both Preferences and Users takes the
    ''' Preferences branch. In those three branches cnTo must already be open, because objCmd
    ''' executes on it directly.
    ''' </summary>
    Public Sub CopySQLTablestoAccess(ByVal cnFrom As OleDbConnection, ByVal cnTo As OleDbConnection, ByVal strSQL As String)
        Dim objCmd As OleDbCommand = New OleDbCommand
        ' Built on the target with the same SELECT, so the command builder below can derive the
        ' target's INSERT command from it.
        Dim objDA As OleDbDataAdapter = New OleDbDataAdapter(strSQL, cnTo)
        Dim objDS As OleDbDataAdapter = New OleDbDataAdapter(strSQL, cnFrom)
        Dim tblFrom As DataSet = New DataSet
        Dim tblTo As DataSet = New DataSet
        Dim myRow As DataRow
        Dim strValues As String

        Try
            objDS.Fill(tblFrom)
            If strSQL.IndexOf("Preferences") >= 0 Or strSQL.IndexOf("Users") >= 0 Or strSQL.IndexOf("HospCodes") >= 0 Then
                objCmd.Connection = cnTo
                If strSQL.IndexOf("Preferences") >= 0 Then
                    ' strSQL is reused as the INSERT prefix once the source Fill has run. The row
                    ' values are appended to it for each row.
                    strSQL = "INSERT INTO Preferences (displayid, DisplayType, apdefault, DisplayName, [desc], cscalculation, editsetname, " & _
                        "ppdefault, runmulti, runonmove, runonopen, runonsave, runsingle, skipempty, skipfail, suppresswarn, SuppressInit, BlindAudit, BlindAuditText) VALUES ("

                    For Each drPref As DataRow In tblFrom.Tables(0).Rows
                        strValues = String.Empty
                        ' Numeric and flag columns are appended as their plain string form without
                        ' quotes. Text columns are wrapped in quotes with embedded quotes doubled,
                        ' so O'Brien is written as 'O''Brien'.
                        strValues = String.Format("{0}{1}, ", strValues, drPref("displayid"))
                        strValues = String.Format("{0}{1}, ", strValues, drPref("DisplayType"))
                        strValues = String.Format("{0}{1}, ", strValues, drPref("apdefault"))
                        strValues = String.Format("{0}'{1}', ", strValues, drPref("DisplayName").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drPref("desc").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}{1}, ", strValues, drPref("cscalculation"))
                        strValues = String.Format("{0}'{1}', ", strValues, drPref("editsetname").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}{1}, ", strValues, drPref("ppdefault"))
                        strValues = String.Format("{0}{1}, ", strValues, drPref("runmulti"))
                        strValues = String.Format("{0}{1}, ", strValues, drPref("runonmove"))
                        strValues = String.Format("{0}{1}, ", strValues, drPref("runonopen"))
                        strValues = String.Format("{0}{1}, ", strValues, drPref("runonsave"))
                        strValues = String.Format("{0}{1}, ", strValues, drPref("runsingle"))
                        strValues = String.Format("{0}{1}, ", strValues, drPref("skipempty"))
                        strValues = String.Format("{0}{1}, ", strValues, drPref("skipfail"))
                        strValues = String.Format("{0}{1}, ", strValues, drPref("suppresswarn"))
                        strValues = String.Format("{0}{1}, ", strValues, drPref("SuppressInit"))
                        strValues = String.Format("{0}{1}, ", strValues, drPref("BlindAudit"))
                        strValues = String.Format("{0}{1})", strValues, drPref("BlindAuditText"))
                        ' Each row runs as its own statement. If one fails, the rows already
                        ' inserted stay and the exception reaches the caller.
                        objCmd.CommandText = String.Format("{0}{1}", strSQL, strValues)
                        objCmd.ExecuteNonQuery()
                    Next drPref
                ElseIf strSQL.IndexOf("Users") >= 0 Then
                    strSQL = "INSERT INTO Users (Name, [Password], UserID, Initials, Salt, PasswordReset, ForceSetChallenge) VALUES ("

                    For Each drUser As DataRow In tblFrom.Tables(0).Rows
                        strValues = String.Empty
                        strValues = String.Format("{0}'{1}', ", strValues, drUser("Name").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drUser("Password").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drUser("UserID").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drUser("Initials").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drUser("Salt").ToString.Replace("'", "''"))
                        ' The # signs make an Access date literal. The date text is written in
                        ' the invariant yyyy-MM-dd form, so it does not depend on the current culture.
                        strValues = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}#{1:yyyy-MM-dd HH:mm:ss}#, ", strValues, drUser("PasswordReset"))
                        ' The last value closes the VALUES list.
                        strValues = String.Format("{0}{1})", strValues, drUser("ForceSetChallenge"))
                        objCmd.CommandText = String.Format("{0}{1}", strSQL, strValues)
                        objCmd.ExecuteNonQuery()
                    Next drUser
                ElseIf strSQL.IndexOf("HospCodes") >= 0 Then
                    ' The resource LabelField supplies a column name that is used both in this
                    ' INSERT and to read the source row, so both tables must have that column.
                    strSQL = String.Format("INSERT INTO HOSPCODES ([Value],[{0}], NPICode, ContactName, Phone, Etiqueta) VALUES (", My.Resources.LabelField)

                    For Each drHosp As DataRow In tblFrom.Tables(0).Rows
                        strValues = String.Empty
                        strValues = String.Format("{0}'{1}', ", strValues, drHosp("Value").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drHosp(My.Resources.LabelField).ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drHosp("NPICode").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drHosp("ContactName").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drHosp("Phone").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}')", strValues, drHosp("Etiqueta").ToString.Replace("'", "''"))
                        objCmd.CommandText = String.Format("{0}{1}", strSQL, strValues)
                        objCmd.ExecuteNonQuery()
                    Next drHosp
                End If
            Else
                ' Merge gives tblTo the source schema and rows, which keep their Unchanged state
                ' from Fill. The loop then appends copies as Added rows, which are the only ones
                ' Update sends. For example, 3 source rows leave 6 rows in tblTo and produce 3
                ' INSERTs.
                tblTo.Merge(tblFrom)
                For Each pRow As DataRow In tblFrom.Tables(0).Rows
                    myRow = tblTo.Tables(0).NewRow
                    myRow.ItemArray = pRow.ItemArray
                    tblTo.Tables(0).Rows.Add(myRow)
                Next pRow

                If tblTo.HasChanges Then
                    ' The builder must be alive while Update runs, because it supplies objDA's
                    ' InsertCommand. Using disposes it afterwards.
                    Using objCB As OleDbCommandBuilder = New OleDbCommandBuilder(objDA)
                        objDA.Update(tblTo.Tables(0))
                    End Using
                End If
            End If


        Catch ex As Exception
            ' Rethrowing keeps the original stack trace, and Finally still disposes the DataSets
            ' and adapters.
            Throw
        Finally
            If tblFrom IsNot Nothing Then
                tblFrom.Dispose()
            End If

            If tblTo IsNot Nothing Then
                tblTo.Dispose()
            End If

            If objDA IsNot Nothing Then
                objDA.Dispose()
            End If

            If objDS IsNot Nothing Then
                objDS.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns one row per AuditDBName in AuditDatabases, or an empty table if there are none. Fill
    ''' opens cn itself if it is closed and restores it afterwards.
    ''' </summary>
    Public Function AuditDBsInUse(ByRef cn As OleDbConnection) As DataTable
        Dim objCmd As OleDbCommand = New OleDbCommand("SELECT AuditDBName FROM AuditDatabases", cn)
        Dim dtAuditDBs As DataTable = New DataTable
        Dim objDA As OleDbDataAdapter = New OleDbDataAdapter(objCmd)

        Try
            objDA.Fill(dtAuditDBs)
            Return dtAuditDBs
        Catch ex As Exception
            Throw
        Finally
            dtAuditDBs.Dispose()
            objDA.Dispose()
            objCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Replaces the target CaseSource contents with the source's rows. The delete runs first, so a
    ''' failed insert leaves the target table empty.
    ''' </summary>
    Public Sub CopyCaseSourceTableToAudit(ByVal cnFrom As OleDbConnection, ByVal cnTo As OleDbConnection)
        Dim objCmd As OleDbCommand = New OleDbCommand("DELETE FROM CaseSource", cnTo)
        Dim strFilter As String = String.Empty

        Try
            objCmd.ExecuteNonQuery()
            ' The IN clause names the source file path, so the engine behind cnTo reads the source
            ' table itself. SELECT * requires matching column order in both tables, and strFilter
            ' is empty, so every row is copied.
            objCmd.CommandText = String.Format("INSERT INTO [CaseSource] SELECT * FROM [CaseSource] IN '{0}' {1}",
                                               cnFrom.DataSource, strFilter)
            objCmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            objCmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Maps each column's .NET type to an Access column type, creates the table, then adds a
    ''' primary index from tbl.PrimaryKey. Errors are shown to the user and not thrown, so callers
    ''' cannot detect a failure.
    ''' </summary>
    Public Sub CreateAuditTable(ByVal tbl As DataTable, ByVal strTableName As String)
        Try
            Dim strSQL As String = String.Format("CREATE TABLE [{0}] (", strTableName)
            Dim intCount As Int32
            Dim cmd As OleDbCommand
            Dim typType As Type
            Dim col() As DataColumn

            For intCount = 0 To tbl.Columns.Count - 1
                typType = tbl.Columns(intCount).DataType
                If typType.Equals(GetType(String)) Then
                    ' For example, MaxLength 50 gives Text(50), and MaxLength 300 gives Memo.
                    If tbl.Columns(intCount).MaxLength > 255 Then
                        strSQL = String.Format("{0}[{1}] Memo,", strSQL, tbl.Columns(intCount).ColumnName)
                    Else
                        strSQL = String.Format("{0}[{1}] Text({2}),", strSQL, tbl.Columns(intCount).ColumnName, tbl.Columns(intCount).MaxLength)
                    End If
                ElseIf typType.Equals(GetType(Short)) Then
                    strSQL = String.Format("{0}[{1}] SmallInt,", strSQL, tbl.Columns(intCount).ColumnName)
                ElseIf typType.Equals(GetType(Boolean)) Then
                    strSQL = String.Format("{0}[{1}] YesNo,", strSQL, tbl.Columns(intCount).ColumnName)
                ElseIf typType.Equals(GetType(DateTime)) Then
                    strSQL = String.Format("{0}[{1}] DateTime,", strSQL, tbl.Columns(intCount).ColumnName)
                ElseIf typType.Equals(GetType(Int32)) Then
                    ' An auto-increment Int32 column becomes an Access counter column, and any
                    ' other Int32 becomes Integer.
                    If tbl.Columns(intCount).AutoIncrement Then
                        strSQL = String.Format("{0}[{1}] AutoIncrement,", strSQL, tbl.Columns(intCount).ColumnName)
                    Else
                        strSQL = String.Format("{0}[{1}] Integer,", strSQL, tbl.Columns(intCount).ColumnName)
                    End If
                ElseIf typType.Equals(GetType(Int64)) Then
                    strSQL = String.Format("{0}[{1}] Long,", strSQL, tbl.Columns(intCount).ColumnName)
                ElseIf typType.Equals(GetType(Single)) Then
                    strSQL = String.Format("{0}[{1}] Single,", strSQL, tbl.Columns(intCount).ColumnName)
                ElseIf typType.Equals(GetType(Double)) Then
                    strSQL = String.Format("{0}[{1}] Double,", strSQL, tbl.Columns(intCount).ColumnName)
                Else
                    ' A column of an unmapped type gets only this warning. It is left out of the
                    ' DDL, and the table is still created without it.
                    MessageBox.Show(String.Format("{0} {1}", My.Resources.UnknownType, typType), My.Resources.TypeUnknown,
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Next intCount
            ' Replaces the trailing comma with the closing bracket, so "CREATE TABLE [T] ([A]
            ' Integer," becomes "CREATE TABLE [T] ([A] Integer);". If no column was mapped, this
            ' removes the "(" instead, and the invalid statement ends in the Catch.
            strSQL = String.Format("{0});", strSQL.Substring(0, strSQL.Length - 1))
            cmd = _conAbsPlus.CreateCommand
            cmd.CommandText = strSQL
            cmd.ExecuteNonQuery()

            'Create the primary key for the table
            strSQL = String.Format("CREATE INDEX PrimaryKey ON [{0}] (", strTableName)
            ' When the table has no key columns, no index is created.
            col = tbl.PrimaryKey.Clone

            If col.Length > 0 Then
                For intCount = 0 To col.Length - 1
                    strSQL = String.Format("{0}[{1}],", strSQL, col(intCount).ColumnName)
                Next intCount
                ' Key columns ID and Seq give "CREATE INDEX PrimaryKey ON [T] ([ID],[Seq]) With
                ' PRIMARY". WITH PRIMARY makes the index the table's primary key.
                strSQL = String.Format("{0}) With PRIMARY", strSQL.Substring(0, strSQL.Length - 1))
                cmd = _conAbsPlus.CreateCommand
                cmd.CommandText = strSQL
                cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            ' The exception is swallowed here. If the CREATE TABLE succeeded but the index failed,
            ' the table remains without a key.
            MessageBox.Show(My.Resources.CreateAuditTable & strTableName & My.Resources.CreateAuditTableFailed & vbCrLf &
                            ex.Message, My.Resources.CreateAuditTable, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' The display ID is formatted into the SQL as a Long, while the name goes in as the positional
    ''' ? parameter, with Nothing sent as an empty string. Any exception from the insert turns the
    ''' call into an update of the row with that name, and exceptions from the update propagate.
    ''' </summary>
    Public Sub InsertAuditDisplayType(ByVal sDatabaseName As String, ByVal lDisplayID As Long, ByRef cn As OleDbConnection)
        Dim objCmd As OleDbCommand = New OleDbCommand(String.Format("INSERT INTO AuditDatabases (AuditDBName, DisplayID) VALUES(?, {0})",
                                                      lDisplayID), cn)
        objCmd.Parameters.AddWithValue("AuditDBName", If(sDatabaseName, String.Empty))

        Try
            objCmd.ExecuteNonQuery()
        Catch ex As Exception
            UpdateAuditDisplayType(sDatabaseName, lDisplayID, cn)
        Finally
            objCmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sets the display ID for the named audit database. If no row has that name, nothing changes
    ''' and no error is raised.
    ''' </summary>
    Public Sub UpdateAuditDisplayType(ByVal sDatabaseName As String, ByVal lDisplayID As Long, ByRef cn As OleDbConnection)
        Dim objCmd As OleDbCommand = New OleDbCommand(String.Format("UPDATE AuditDatabases SET DisplayID = {0} WHERE AuditDBName = ?",
                                                      lDisplayID), cn)
        objCmd.Parameters.AddWithValue("AuditDBName", If(sDatabaseName, String.Empty))

        Try
            objCmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            objCmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Removes the row for the named audit database. A null name matches only an empty name.
    ''' </summary>
    Public Sub DeleteAuditDisplayType(ByVal sDatabaseName As String, ByRef cn As OleDbConnection)
        Dim objCmd As OleDbCommand = New OleDbCommand("DELETE FROM AuditDatabases WHERE AuditDBName = ?", cn)
        objCmd.Parameters.AddWithValue("AuditDBName", If(sDatabaseName, String.Empty))

        Try
            objCmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            objCmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Lists the audit databases that use the given display ID. The table is empty when the ID is
    ''' unused.
    ''' </summary>
    Public Function AuditDisplayTypeInUse(ByVal lDisplayID As Long, ByRef cn As OleDbConnection) As DataTable
        Dim objCmd As OleDbCommand = New OleDbCommand(String.Format("SELECT AuditDBName FROM AuditDatabases WHERE DisplayID = {0}", lDisplayID), cn)
        Dim dtAuditDBs As DataTable = New DataTable
        Dim objDA As OleDbDataAdapter = New OleDbDataAdapter(objCmd)

        Try
            objDA.Fill(dtAuditDBs)
            Return dtAuditDBs
        Catch ex As Exception
            Throw
        Finally
            dtAuditDBs.Dispose()
            objDA.Dispose()
            objCmd.Dispose()
        End Try
    End Function

End Class
