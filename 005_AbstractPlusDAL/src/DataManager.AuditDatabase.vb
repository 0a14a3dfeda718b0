' Copies reference and case-source data between OleDb databases, builds Access tables from a
' DataTable's schema, and maintains the AuditDatabases rows that pair an audit database name with
' a display ID. CopySQLTablestoAccess writes three known tables through hand-built INSERT
' statements and copies any other table through a DataAdapter with a CommandBuilder.
' CopyCaseSourceTableToAudit empties the destination CaseSource and refills it through an Access
' IN clause. CreateAuditTable runs its DDL on the class's shared _conAbsPlus connection, while the
' other methods use the connections passed to them, and any that call ExecuteNonQuery need those
' connections already open. InsertAuditDisplayType falls back to UpdateAuditDisplayType when its
' insert throws.
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Math
Imports AbstractPlus.Utility
Imports AbstractPlus.Entities
Imports AbstractPlus.InterOp

Partial Public Class DataManager

#Region " Variables "

    ''' <summary>
    ''' strSQL does two jobs: first it is the SELECT run against both connections, then in the three
    ''' special branches it is overwritten with an INSERT prefix. A query such as "SELECT * FROM
    ''' Users" therefore reads the source rows and then writes each one as a literal INSERT into
    ''' cnTo.
    ''' </summary>
    Public Sub CopySQLTablestoAccess(ByVal cnFrom As OleDbConnection, ByVal cnTo As OleDbConnection, ByVal strSQL As String)
        Dim dsSource As DataSet = Nothing
        Dim dsDest As DataSet = Nothing
        Dim olecmd As New OleDbCommand
        ' The destination adapter shares the source SELECT, so in the generic path the
        ' CommandBuilder derives its INSERT from that query. This means strSQL must name a single
        ' table that has the same shape in both databases.
        Dim daDest As New OleDbDataAdapter(strSQL, cnTo)
        Dim daSource As New OleDbDataAdapter(strSQL, cnFrom)
        Dim drNew As DataRow

        Try
            dsSource = New DataSet
            dsDest = New DataSet

            ' Fill loads the rows into Tables(0), and only that first table is used below.
            daSource.Fill(dsSource)

            ' The branch is chosen by substring search, tested in the order Preferences, Users,
            ' HospCodes. A query that mentions "Preferences" anywhere, even in a column name,
            ' takes the Preferences path.
            If strSQL.IndexOf("Preferences") >= 0 Or strSQL.IndexOf("Users") >= 0 Or strSQL.IndexOf("HospCodes") >= 0 Then
                ' These branches call ExecuteNonQuery directly, which does not open cnTo itself.
                olecmd.Connection = cnTo
                If strSQL.IndexOf("Preferences") >= 0 Then
                    ' One INSERT is issued per source row. The column order in this prefix must
                    ' match the order in which the values are appended below.
                    strSQL = "INSERT INTO Preferences (displayid, DisplayType, apdefault, DisplayName, [desc], cscalculation, editsetname, ppdefault, runmulti, runonmove, runonopen, runonsave, runsingle, skipempty, skipfail, suppresswarn, SuppressInit, BlindAudit, BlindAuditText) VALUES ("
                    For Each drNew In dsSource.Tables(0).Rows
                        Dim strValues As String = String.Empty

                        'displayid, DisplayType, apdefault, DisplayName, [desc], cscalculation, editsetname, ppdefault, 
                        'runmulti, runonmove, runonopen, runonsave, runsingle, skipempty, skipfail, suppresswarn, SuppressInit, BlindAudit, BlindAuditText
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("displayid"))
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("DisplayType"))
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("apdefault"))
                        ' Text values are wrapped in single quotes, with embedded quotes doubled,
                        ' so a value like it's becomes 'it''s'. Numeric and flag columns are
                        ' appended unquoted, using their default string form.
                        strValues = String.Format("{0}'{1}', ", strValues, drNew.Item("DisplayName").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drNew.Item("desc").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("cscalculation"))
                        strValues = String.Format("{0}'{1}', ", strValues, drNew.Item("editsetname").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("ppdefault"))
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("runmulti"))
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("runonmove"))
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("runonopen"))
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("runonsave"))
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("runsingle"))
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("skipempty"))
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("skipfail"))
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("suppresswarn"))
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("SuppressInit"))
                        strValues = String.Format("{0}{1}, ", strValues, drNew.Item("BlindAudit"))
                        ' The last value closes the VALUES list with ")" instead of a trailing
                        ' comma.
                        strValues = String.Format("{0}{1})", strValues, drNew.Item("BlindAuditText"))

                        ' strValues is declared inside the loop, so it starts empty for each row
                        ' and holds only that row's values.
                        olecmd.CommandText = String.Format("{0}{1}", strSQL, strValues)
                        olecmd.ExecuteNonQuery()
                    Next
                ElseIf strSQL.IndexOf("Users") >= 0 Then

                    ' In this table every column except PasswordReset and ForceSetChallenge is
                    ' quoted as text, including the stored password and salt values.
                    strSQL = "INSERT INTO Users (Name, [Password], UserID, Initials, Salt, PasswordReset, ForceSetChallenge) VALUES ("
                    For Each drNew In dsSource.Tables(0).Rows
                        Dim strValues As String = String.Empty

                        strValues = String.Format("{0}'{1}', ", strValues, drNew.Item("Name").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drNew.Item("Password").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drNew.Item("UserID").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drNew.Item("Initials").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drNew.Item("Salt").ToString.Replace("'", "''"))
                        ' PasswordReset is wrapped in # so Access reads it as a date literal. The
                        ' text inside is the invariant yyyy-MM-dd form, whatever the culture.
                        strValues = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}#{1:yyyy-MM-dd HH:mm:ss}#, ", strValues, drNew.Item("PasswordReset"))
                        ' ForceSetChallenge is appended unquoted and closes the list.
                        strValues = String.Format("{0}{1})", strValues, drNew.Item("ForceSetChallenge"))

                        olecmd.CommandText = String.Format("{0}{1}", strSQL, strValues)
                        olecmd.ExecuteNonQuery()
                    Next

                ElseIf strSQL.IndexOf("HospCodes") >= 0 Then

                    ' The label column's name comes from My.Resources.LabelField. It is used here
                    ' as the destination column and again at the read below, so both databases
                    ' must have a column with that name.
                    strSQL = String.Format("INSERT INTO HOSPCODES ([Value],[{0}], NPICode, ContactName, Phone, Etiqueta) VALUES (", My.Resources.LabelField)
                    For Each drNew In dsSource.Tables(0).Rows
                        Dim strValues As String = String.Empty

                        strValues = String.Format("{0}'{1}', ", strValues, drNew.Item("Value").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drNew.Item(My.Resources.LabelField).ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drNew.Item("NPICode").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drNew.Item("ContactName").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}', ", strValues, drNew.Item("Phone").ToString.Replace("'", "''"))
                        strValues = String.Format("{0}'{1}')", strValues, drNew.Item("Etiqueta").ToString.Replace("'", "''"))

                        olecmd.CommandText = String.Format("{0}{1}", strSQL, strValues)
                        olecmd.ExecuteNonQuery()
                    Next

                End If
            Else
                ' Merge copies the source schema and rows into dsDest, but those rows keep the
                ' Unchanged state that Fill gives them, so Update would skip them. The loop then
                ' adds a copy of each source row as an Added row, and these copies are what
                ' HasChanges detects and what Update inserts.
                dsDest.Merge(dsSource)

                For Each drNew In dsSource.Tables(0).Rows
                    Dim drDest As DataRow = dsDest.Tables(0).NewRow
                    drDest.ItemArray = drNew.ItemArray
                    dsDest.Tables(0).Rows.Add(drDest)
                Next

                If dsDest.HasChanges Then
                    ' The builder attaches to daDest and supplies the insert command that Update
                    ' needs. Disposing it afterwards detaches it from the adapter.
                    Using cbDest As New OleDbCommandBuilder(daDest)
                        daDest.Update(dsDest.Tables(0))
                    End Using
                End If
            End If

        Finally
            ' The datasets and adapters are released whether or not any step throws. The
            ' connections are not closed here; they remain the caller's to manage.
            If Not dsSource Is Nothing Then dsSource.Dispose()
            If Not dsDest Is Nothing Then dsDest.Dispose()
            If Not daDest Is Nothing Then daDest.Dispose()
            If Not daSource Is Nothing Then daSource.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns a one-column table with the AuditDBName of every row in AuditDatabases, and no rows
    ''' when none are registered. Fill opens and closes cn itself if it is closed.
    ''' </summary>
    Public Function AuditDBsInUse(ByRef cn As OleDbConnection) As DataTable
        Dim cm As New OleDbCommand("SELECT AuditDBName FROM AuditDatabases", cn)
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter(cm)

        Try
            da.Fill(dt)

            Return dt
        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
            da.Dispose()
            cm.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Replaces the whole CaseSource table in cnTo with the one in the database file named by
    ''' cnFrom.DataSource. The method returns True on success and rethrows on any failure, so
    ''' callers never see False.
    ''' </summary>
    Public Function CopyCaseSourceTableToAudit(ByVal cnFrom As OleDbConnection, ByVal cnTo As OleDbConnection) As Boolean
        Dim cmd As New OleDbCommand("DELETE FROM CaseSource", cnTo)
        ' whereClause stays empty, so every source row is copied.
        Dim whereClause As String = String.Empty

        Try
            ' The delete runs first so the destination ends up as an exact copy. If the insert
            ' then fails, the rows are already gone and the exception still reaches the caller.
            cmd.ExecuteNonQuery()

            ' The IN clause lets Access read a table from another file, so only the path in
            ' cnFrom.DataSource is used, not the cnFrom connection itself. SELECT * feeds an
            ' INSERT with no column list, so both tables must have matching column order and
            ' types.
            cmd.CommandText = String.Format("INSERT INTO [CaseSource] SELECT * FROM [CaseSource] IN '{0}' {1}",
                                            cnFrom.DataSource, whereClause)
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Throw
        Finally
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Each column's .NET type maps to an Access type; for example, a String column with MaxLength
    ''' 50 becomes [Name] Text(50), and one with MaxLength 300 becomes Memo. A column of an unlisted
    ''' type only raises a message box and is left out of the statement, while the table is still
    ''' created with the remaining columns.
    ''' </summary>
    Public Sub CreateAuditTable(ByVal tbl As DataTable, ByVal strTableName As String)
        Try
            Dim tp As Type
            Dim strSQL As String = String.Format("CREATE TABLE [{0}] (", strTableName)
            Dim i As Integer
            Dim pks() As DataColumn
            Dim cmd As OleDbCommand

            For i = 0 To tbl.Columns.Count - 1
                tp = tbl.Columns(i).DataType

                If tp.Equals(GetType(String)) Then
                    If tbl.Columns(i).MaxLength > 255 Then
                        strSQL = String.Format("{0}[{1}] Memo,", strSQL, tbl.Columns(i).ColumnName)
                    Else
                        strSQL = String.Format("{0}[{1}] Text({2}),", strSQL, tbl.Columns(i).ColumnName, tbl.Columns(i).MaxLength)
                    End If
                ElseIf tp.Equals(GetType(Short)) Then
                    strSQL = String.Format("{0}[{1}] SmallInt,", strSQL, tbl.Columns(i).ColumnName)
                ElseIf tp.Equals(GetType(Boolean)) Then
                    strSQL = String.Format("{0}[{1}] YesNo,", strSQL, tbl.Columns(i).ColumnName)
                ElseIf tp.Equals(GetType(Date)) Then
                    strSQL = String.Format("{0}[{1}] DateTime,", strSQL, tbl.Columns(i).ColumnName)
                ElseIf tp.Equals(GetType(Integer)) Then
                    If tbl.Columns(i).AutoIncrement Then
                        strSQL = String.Format("{0}[{1}] AutoIncrement,", strSQL, tbl.Columns(i).ColumnName)
                    Else
                        strSQL = String.Format("{0}[{1}] Integer,", strSQL, tbl.Columns(i).ColumnName)
                    End If
                ElseIf tp.Equals(GetType(Long)) Then
                    strSQL = String.Format("{0}[{1}] Long,", strSQL, tbl.Columns(i).ColumnName)
                ElseIf tp.Equals(GetType(Single)) Then
                    strSQL = String.Format("{0}[{1}] Single,", strSQL, tbl.Columns(i).ColumnName)
                ElseIf tp.Equals(GetType(Double)) Then
                    strSQL = String.Format("{0}[{1}] Double,", strSQL, tbl.Columns(i).ColumnName)
                Else
                    System.Windows.Forms.MessageBox.Show(String.Format("{0} {1}", My.Resources.UnknownType, tp), My.Resources.TypeUnknown, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                End If
            Next

            ' Drops the trailing comma left by the last column and closes the column list.
            strSQL = String.Format("{0});", strSQL.Substring(0, strSQL.Length - 1))

            ' The table is created in the database behind _conAbsPlus, whatever connection the
            ' source DataTable came from.
            cmd = _conAbsPlus.CreateCommand
            cmd.CommandText = strSQL

            cmd.ExecuteNonQuery()

            ' A table with no primary key columns gets no index at all.
            strSQL = String.Format("CREATE INDEX PrimaryKey ON [{0}] (", strTableName)

            pks = CType(tbl.PrimaryKey.Clone(), DataColumn())

            If pks.Length > 0 Then
                For i = 0 To pks.Length - 1
                    strSQL = String.Format("{0}[{1}],", strSQL, pks(i).ColumnName)
                Next

                ' With key columns ID and Seq, this produces "CREATE INDEX PrimaryKey ON [T]
                ' ([ID],[Seq]) With PRIMARY", which makes the index the table's primary key in the
                ' order tbl.PrimaryKey lists them.
                strSQL = String.Format("{0}) With PRIMARY", strSQL.Substring(0, strSQL.Length - 1))

                cmd = _conAbsPlus.CreateCommand
                cmd.CommandText = strSQL

                cmd.ExecuteNonQuery()
            End If

        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so a caller cannot tell whether the
            ' table was created.
            System.Windows.Forms.MessageBox.Show(My.Resources.CreateAuditTable & strTableName & My.Resources.CreateAuditTableFailed & vbNewLine & ex.Message, My.Resources.CreateAuditTable, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Acts as an insert-or-update. Any exception from the insert, not only a duplicate name, leads
    ''' to an update of that name's DisplayID, and only an error from the update reaches the caller.
    ''' A Nothing name is stored as an empty string.
    ''' </summary>
    Public Sub InsertAuditDisplayType(ByVal sDatabaseName As String, ByVal lDisplayID As Long, ByRef cn As OleDbConnection)
        ' OleDb binds ? markers by position, so the parameter name does not matter. The Long
        ' display ID is formatted straight into the SQL text rather than passed as a parameter.
        Dim cm As New OleDbCommand(String.Format("INSERT INTO AuditDatabases (AuditDBName, DisplayID) VALUES(?, {0})", lDisplayID), cn)
        cm.Parameters.AddWithValue("AuditDBName", If(sDatabaseName, String.Empty))

        Try
            cm.ExecuteNonQuery()
        Catch ex As Exception
            UpdateAuditDisplayType(sDatabaseName, lDisplayID, cn)
        Finally
            cm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Matching no row is not an error; the statement simply affects nothing.
    ''' </summary>
    Public Sub UpdateAuditDisplayType(ByVal sDatabaseName As String, ByVal lDisplayID As Long, ByRef cn As OleDbConnection)
        Dim cm As New OleDbCommand(String.Format("UPDATE AuditDatabases SET DisplayID = {0} WHERE AuditDBName = ?", lDisplayID), cn)
        cm.Parameters.AddWithValue("AuditDBName", If(sDatabaseName, String.Empty))

        Try
            cm.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Removes every row with the given name, and a name that is not present leaves the table
    ''' unchanged.
    ''' </summary>
    Public Sub DeleteAuditDisplayType(ByVal sDatabaseName As String, ByRef cn As OleDbConnection)
        Dim cm As New OleDbCommand("DELETE FROM AuditDatabases WHERE AuditDBName = ?", cn)
        cm.Parameters.AddWithValue("AuditDBName", If(sDatabaseName, String.Empty))

        Try
            cm.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally
            cm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Lists the audit databases assigned to lDisplayID, so an empty result means no database uses
    ''' that display ID.
    ''' </summary>
    Public Function AuditDisplayTypeInUse(ByVal lDisplayID As Long, ByRef cn As OleDbConnection) As DataTable
        Dim cm As New OleDbCommand(String.Format("SELECT AuditDBName FROM AuditDatabases WHERE DisplayID = {0}", lDisplayID), cn)
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter(cm)

        Try
            da.Fill(dt)

            Return dt
        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
            da.Dispose()
            cm.Dispose()
        End Try
    End Function
End Class
