' Partial DBManager methods that read and change user accounts, password history, the options row
' and the field dictionary. User and password methods run against _conAbsPlus, while the options
' and dictionary methods use _conCustom. Only GetUserCount opens its connection, so every other
' method needs it already open. Each method logs failures through Log.Write and rethrows them.
' Readers, commands and adapters are released in Finally blocks. The first GetDictionary overload
' builds a per-display field table that depends on the DisplayFields and CriticalFields tables.
' The second overload builds only the base columns.
Imports AbstractPlus
Imports System.Data.OleDb
Imports AbstractPlus.Entities
Imports AbstractPlus.InterOp
Imports AbstractPlus.InterOp.AbstractWrapper
Imports AbstractPlus.Logger


Partial Public Class DBManager
#Region "DB Variables"
#End Region

#Region "User Maintenance"
    ''' <summary>
    ''' Loads one user by UserID. A missing user becomes an ApplicationException, where
    ''' GetUserAccount returns Nothing instead.
    ''' </summary>
    Public Function GetUser(ByVal UserID As String) As UserInformation
        ' OleDb binds "?" markers by position and ignores parameter names, so the order of the
        ' AddWithValue calls must match the order of the markers.
        Dim cmd As New OleDbCommand("SELECT * FROM Users WHERE UserID = ?", _conAbsPlus)
        ' A null UserID is sent as an empty string, so the parameter always has a value and simply
        ' matches no row.
        cmd.Parameters.AddWithValue("@UserID", If(UserID, String.Empty))
        ' The reader opens before Try, so a failure here is not logged and does not reach the
        ' Finally block.
        Dim dr As OleDbDataReader = cmd.ExecuteReader()

        Dim u As New UserInformation
        Try
            If dr.Read() Then
                u.UserID = UserID
                ' Each nullable column falls back to an empty string. IIf evaluates both branches,
                ' but reading dr("Name") on a null just yields DBNull, so this is harmless.
                u.Name = IIf(IsDBNull(dr("Name")), String.Empty, dr("Name"))
                u.Password = IIf(IsDBNull(dr("Password")), String.Empty, dr("Password"))
                u.Initials = IIf(IsDBNull(dr("Initials")), String.Empty, dr("Initials"))

                u.Salt = IIf(IsDBNull(dr("Salt")), String.Empty, dr("Salt"))
                ' A null PasswordReset maps to Date.MinValue, which callers see as the expiry
                ' date.
                u.PasswordExpires = IIf(IsDBNull(dr("PasswordReset")), Date.MinValue, dr("PasswordReset"))
                u.ForceSetChallengeQuestions = IIf(IsDBNull(dr("ForceSetChallenge")), False, dr("ForceSetChallenge"))


                dr.Close()
            Else
                dr.Close()
                ' The throw sits inside Try, so the Catch below logs "not found" before
                ' rethrowing.
                Throw New ApplicationException($"UserID:{UserID} not found.")
            End If
            Return u
        Catch ex As Exception
            Log.Write("Problem occurred in GetUser", ex.Message, True)
            Throw
        Finally
            dr.Close()
            cmd.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Looks a user up by initials and returns the first matching row. With no match it returns
    ''' Nothing rather than throwing.
    ''' </summary>
    Public Function GetUserAccount(ByVal sInitials As String) As UserInformation

        Dim cmd As New OleDbCommand("SELECT * FROM Users WHERE Initials = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@Initials", If(sInitials, String.Empty))
        Dim dr As OleDbDataReader = cmd.ExecuteReader()

        Dim u As New UserInformation
        Try
            If dr.Read() Then
                ' Initials come from the argument, not the row, so they keep the caller's casing
                ' even if the database comparison matched a different case.
                u.Initials = sInitials
                u.UserID = IIf(IsDBNull(dr("UserID")), String.Empty, dr("UserID"))
                u.Name = IIf(IsDBNull(dr("Name")), String.Empty, dr("Name"))
                u.Password = IIf(IsDBNull(dr("Password")), String.Empty, dr("Password"))
                u.Salt = IIf(IsDBNull(dr("Salt")), String.Empty, dr("Salt"))
                u.PasswordExpires = IIf(IsDBNull(dr("PasswordReset")), Date.MinValue, dr("PasswordReset"))
                u.ForceSetChallengeQuestions = IIf(IsDBNull(dr("ForceSetChallenge")), False, dr("ForceSetChallenge"))
            Else
                Return Nothing
            End If
            Return u
        Catch ex As Exception
            Log.Write("Problem occurred in GetUserAccount", ex.Message, True)
            Throw ex
        Finally
            dr.Close()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns every Users row and column as filled by the adapter. The Catch only logs and
    ''' rethrows.
    ''' </summary>
    Public Function GetUsers() As DataTable
        Dim cmd As New OleDbCommand("SELECT * FROM Users", _conAbsPlus)
        Dim da As New OleDbDataAdapter(cmd)
        Dim dt As New DataTable()
        Try
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            Log.Write("Problem occurred in GetUsers", ex.Message, True)
            Throw
        Finally
            dt.Dispose()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Returns True when this user/password pair is absent from PasswordHistory, meaning the
    ''' password has not been used before. It returns False when any row matches. The password is
    ''' compared exactly as held in user.Password, so the caller must pass it in the same form it
    ''' was stored.
    ''' </summary>
    Public Function GetUsersPasswordHistory(ByVal user As UserInformation) As Boolean

        Dim cmd As New OleDbCommand("SELECT * FROM PasswordHistory WHERE UserID = ? AND Passwordx = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@UserID", If(user.UserID, String.Empty))
        cmd.Parameters.AddWithValue("@Passwordx", If(user.Password, String.Empty))
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        Try
            If dr.Read() Then
                dr.Close()
                Return False
            Else
                dr.Close()
                Return True
            End If
        Catch ex As Exception
            Log.Write("Problem occurred in GetUsersPasswordHistory", ex.Message, True)
            Throw
        Finally
            dr.Close()
            cmd.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Counts all users. The scalar comes back as an Object and is converted implicitly to Integer
    ''' on return.
    ''' </summary>
    Public Function GetUserCount() As Integer
        Dim cmd As New OleDbCommand

        Try
            ' This is the only method here that opens the connection itself when it is closed.
            If _conAbsPlus.State = ConnectionState.Closed Then _conAbsPlus.Open()
            cmd.Connection = _conAbsPlus
            cmd.CommandText = "SELECT COUNT(*) FROM Users"
            Return cmd.ExecuteScalar()
        Catch ex As Exception
            Log.Write("Problem occurred in GetUserCount", ex.Message, True)
            Throw
        Finally
            cmd.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Deletes a user and that user's challenge answers and password history as one unit.
    ''' </summary>
    Public Sub DeleteUser(ByVal userID As String)
        ' BeginTransaction needs an open connection. All three deletes share this transaction, so
        ' they commit or roll back together.
        Dim trans As OleDbTransaction = _conAbsPlus.BeginTransaction()
        Dim cmd As New OleDbCommand("DELETE FROM Users WHERE UserID = ?", _conAbsPlus, trans)
        ' The single positional parameter stays attached while CommandText changes, so the same
        ' UserID binds to each of the three DELETE statements.
        cmd.Parameters.AddWithValue("@UserID", If(userID, String.Empty))
        Try
            cmd.ExecuteNonQuery()

            cmd.CommandText = "DELETE FROM ChallengeAnswers WHERE UserID = ?"
            cmd.ExecuteNonQuery()

            cmd.CommandText = "DELETE FROM PasswordHistory WHERE UserID = ?"
            cmd.ExecuteNonQuery()

            ' The commit comes only after all three statements succeed. Any exception reaches
            ' Rollback, which leaves none of the rows deleted.
            trans.Commit()

        Catch ex As Exception
            Log.Write("Problem occurred in DeleteUser", ex.Message, True)
            trans.Rollback()
            Throw ex
        Finally
            trans.Dispose()
            cmd.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Writes a new password and expiry date for one user, matched by UserID. If no row matches,
    ''' nothing changes and no error is raised.
    ''' </summary>
    Public Sub UpdatePassword(ByVal user As UserInformation)
        Dim cmd As New OleDbCommand("UPDATE Users SET [password] = ?, PasswordReset = ? WHERE UserID = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@password", If(user.Password, String.Empty))
        ' The expiry date is sent as its current-culture string text rather than a Date, so the
        ' provider must parse it back into the PasswordReset column.
        cmd.Parameters.AddWithValue("@PasswordReset", String.Format("{0}", user.PasswordExpires))
        ' UserID is added last because it fills the WHERE marker, which is third in the statement.
        cmd.Parameters.AddWithValue("@UserID", If(user.UserID, String.Empty))
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Log.Write("Problem occurred in UpdatePassword", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Sub
#End Region

#Region "Options"
    ''' <summary>
    ''' Copies an ApplicationSetting into the first row of DBOption and saves it inside a
    ''' read-committed transaction.
    ''' </summary>
    Public Sub UpdateDBOptions(ByVal App As ApplicationSetting)

        Dim tran As OleDbTransaction = _conCustom.BeginTransaction(IsolationLevel.ReadCommitted)
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter("SELECT * FROM DBOption  ", _conCustom)
        ' The command builder derives the UPDATE statement from the adapter's SELECT. da.Update
        ' therefore needs that SELECT to return a primary key or unique column.
        Dim cb As New OleDbCommandBuilder(da)
        Try
            ' Fill runs on this command, so it must join the transaction already opened on
            ' _conCustom.
            da.SelectCommand.Transaction = tran
            da.Fill(dt)
            ' Only the first row is edited. An empty DBOption table throws here, and the Catch
            ' rolls back and rethrows.
            Dim row As DataRow = dt.Rows(0)
            row.BeginEdit()
            With App
                row.Item("AutoFillAbstractor") = .AutoFillAbstractor
                row.Item("AutoFillAge") = .AutoFillAge
                row.Item("AutoFillVendor") = .AutoFillVendor
                ' Several column names differ from the property names: AutoUpgrade takes
                ' AutoDatabaseUpdate, PID takes PIDvsSSN and ExportAllAbstracts takes
                ' ExportPswProtect. A rename must keep these pairs aligned.
                row.Item("AutoUpgrade") = .AutoDatabaseUpdate
                row.Item("CopyDx") = .CopyDx
                row.Item("ChangeDtCaseCompleted") = .ChangeDtCaseCompleted
                row.Item("PID") = .PIDvsSSN
                row.Item("EnforceStrongPasswords") = .EnforceStgPswd
                row.Item("ExportAllAbstracts") = .ExportPswProtect
                row.Item("DefaultPolicyDesc") = .DfltPolicyDesc
                row.Item("DefaultExpression") = .DfltExpression
                row.Item("KeepPswdHistory") = .PasswordHistory
                row.Item("PasswordExpires") = .PswdExpires
                row.Item("PolicyDesc") = .PolicyDesc
                row.Item("RegularExpression") = .RegExpression
                row.Item("ChallengeQuestions") = .ChallengeQuestions
                row.Item("TotalChallengeQuestions") = .TotalChallengeQuestions
                row.Item("ShowEDITSErrors") = .ShowEDITErrors
                row.Item("ShowFieldMsg") = .ShowFieldMsg
                row.Item("ReportState") = .ReportState
                row.Item("ReportDateFormat") = .ReportDateFormat
            End With
            row.EndEdit()

            ' Update writes only the changed row through the builder's command. The commit
            ' follows, so a failed update is rolled back.
            da.Update(dt)
            tran.Commit()

        Catch ex As Exception
            Log.Write("Problem occurred in UpdateDBOptions", ex.Message, True)
            tran.Rollback()
            Throw ex
        Finally
            dt.Dispose()
            tran.Dispose()
            da.Dispose()
            cb.Dispose()
        End Try
    End Sub
#End Region

#Region "Dictionary"

    ''' <summary>
    ''' Builds the per-display dictionary. It takes every row of the named table whose ctl_array_ap
    ''' is nonzero, then fills each field's default, current value and critical flag for iDisplayID.
    ''' </summary>
    Public Function GetDictionary(ByVal strDictionaryTable As String, ByVal iDisplayID As Integer, ByVal User As String) As DataTable

        ' The table name is placed straight into the SQL text, so strDictionaryTable must be a
        ' plain, valid table name.
        Dim cmd As New OleDbCommand(String.Format("SELECT * FROM {0} WHERE  ctl_array_ap <> 0", strDictionaryTable), _conCustom)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        Dim ds As New DataSet("NAACCRDataset")
        ' The integer display ID converts implicitly to the table name, so display 3 gives a table
        ' named "3".
        Dim dt As New DataTable(iDisplayID)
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
        Try
            dt.Columns.Add(FieldName)
            dt.Columns.Add(FieldNumber)
            dt.Columns.Add(FieldDescription)
            dt.Columns.Add(FieldStart)
            dt.Columns.Add(FieldLength)
            dt.Columns.Add(FieldStop)
            dt.Columns.Add(FieldGridRow)
            dt.Columns.Add(FieldJustify)
            dt.Columns.Add(FieldPromptType)
            dt.Columns.Add(FieldPromptIndex)
            dt.Columns.Add(AuditPromptValue)
            dt.Columns.Add(FieldAbstractTable)
            dt.Columns.Add(FieldInvisible)
            dt.Columns.Add(FieldProtected)
            dt.Columns.Add(FieldValue)
            dt.Columns.Add(FieldAlias)
            dt.Columns.Add(FieldEditHandle)
            dt.Columns.Add(FieldCritical)
            dt.Columns.Add(FieldDefault)
            ds.Tables.Add(dt)

            Dim myDR As DataRow
            While dr.Read()
                myDR = dt.NewRow
                myDR("FieldName") = dr("FieldName")
                myDR("FieldNumber") = dr("NAACCR_Item_No")
                myDR("FieldDescription") = dr("Description")
                myDR("FieldValue") = String.Empty
                myDR("FieldLength") = dr("FieldLength")
                myDR("FieldStart") = dr("ColumnStart")
                myDR("FieldStop") = dr("ColumnStop")
                myDR("FieldJustify") = dr("Justification")
                myDR("FieldPromptType") = dr("Prompting")
                myDR("FieldPromptIndex") = dr("PromptingValue")
                myDR("AuditPromptValue") = dr("AuditPromptValue")
                myDR("FieldAbstractTable") = IIf(IsDBNull(dr("CRSAbsTable")), String.Empty, dr("CRSAbsTable"))
                myDR("FieldInvisible") = False
                myDR("FieldProtected") = dr("Protected")
                ' GridRow and EditHandle start at -1, meaning not yet assigned. Invisible starts
                ' False for every field.
                myDR("FieldGridRow") = -1
                myDR("FieldAlias") = IIf(IsDBNull(dr("Alias")), String.Empty, dr("Alias"))
                myDR("FieldEditHandle") = -1
                dt.Rows.Add(myDR)
            End While


            ' The first reader must close before the same command runs the per-row queries.
            dr.Close()
            Dim rw As Integer
            For rw = 0 To dt.Rows.Count - 1
                ' One query runs per dictionary row. The item number comes from the FieldNumber
                ' column, because DataRow column lookup ignores case.
                cmd.CommandText = String.Format("SELECT * FROM DisplayFields WHERE displayfields.displayID = {0} AND naaccr_item_no = {1}", iDisplayID, dt.Rows(rw).Item("fieldnumber"))
                dr = cmd.ExecuteReader()
                ' A DisplayFields match with a null defaultval stores an empty string. With no
                ' match, FieldDefault stays DBNull.
                If dr.Read Then dt.Rows(rw).Item("FieldDefault") = IIf(IsDBNull(dr.Item("defaultval")), String.Empty, dr.Item("defaultval"))
                ' Concatenating with an empty string turns DBNull into "". Both a missing and an
                ' empty default therefore fall into the built-in defaults below.
                If String.IsNullOrEmpty(CType(dt.Rows(rw).Item("FieldDefault") & String.Empty, String)) Then
                    Select Case CType(dt.Rows(rw).Item("fieldnumber"), String)
                        ' For example, item 10 with no display default gets "A".
                        Case "10"
                            dt.Rows(rw).Item("FieldDefault") = "A"
                        Case "50"
                            ' Item 50 takes App.RecordVersion.
                            dt.Rows(rw).Item("FieldDefault") = App.RecordVersion
                        Case "570"
                            ' Item 570 takes the user only when App.AutoFillAbstractor is on.
                            ' Otherwise it stays empty.
                            If App.AutoFillAbstractor Then
                                dt.Rows(rw).Item("FieldDefault") = User
                            End If
                        Case "2100"
                            ' Item 2100 gets today's date formatted as yyyyMMdd, for example
                            ' 20240105 for 5 January 2024.
                            dt.Rows(rw).Item("FieldDefault") = Format(Today, "yyyyMMdd")
                        Case "2170"
                            If String.Format("{0}", dt.Rows(rw).Item("FieldDefault")) = String.Empty Then dt.Rows(rw).Item("FieldDefault") = "AP " & String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)
                        Case "10011"
                            ' Item 10011 stores the current date and time, and the next step turns
                            ' it into culture-formatted text in FieldValue.
                            dt.Rows(rw).Item("FieldDefault") = Date.Now
                        Case "10012"
                            dt.Rows(rw).Item("FieldDefault") = 0
                    End Select
                End If
                ' FieldValue starts as the default's string form, so a DBNull default becomes an
                ' empty string.
                dt.Rows(rw).Item("FieldValue") = String.Format("{0}", dt.Rows(rw).Item("FieldDefault"))
                dr.Close()
            Next

            For rw = 0 To dt.Rows.Count - 1
                cmd.CommandText = String.Format("SELECT COUNT(*) FROM CriticalFields WHERE naaccr_item_no = {0} AND displayid = {1}", dt.Rows(rw).Item("fieldnumber"), iDisplayID)
                ' ExecuteScalar returns an Object that is compared to 0 through late binding. A
                ' count of 2 sets FieldCritical to 1, and a count of 0 sets it to 0.
                If cmd.ExecuteScalar > 0 Then
                    dt.Rows(rw).Item("FieldCritical") = 1
                Else
                    dt.Rows(rw).Item("FieldCritical") = 0
                End If
            Next

            ' This returns the same table created above, which stays owned by the NAACCRDataset
            ' DataSet.
            Return ds.Tables(0)
        Catch ex As Exception
            Log.Write("Problem occurred in GetDictionary", ex.Message, True)
            Throw ex

        Finally
            dr.Close()
            cmd.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Builds a display-independent dictionary table named "Dictionary" from the same source rows.
    ''' It has sixteen columns, with no edit-handle, critical or default column, and every
    ''' FieldValue stays empty. The table is not added to any DataSet.
    ''' </summary>
    Public Function GetDictionary(ByVal strDictionaryTable As String, ByVal User As String) As DataTable

        Dim cmd As New OleDbCommand(String.Format("SELECT * FROM {0} WHERE  ctl_array_ap <> 0", strDictionaryTable), _conCustom)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        Dim ds As New DataSet("NAACCRDataset")
        Dim dt As New DataTable("Dictionary")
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
        Try
            dt.Columns.Add(FieldName)
            dt.Columns.Add(FieldNumber)
            dt.Columns.Add(FieldDescription)
            dt.Columns.Add(FieldStart)
            dt.Columns.Add(FieldLength)
            dt.Columns.Add(FieldStop)
            dt.Columns.Add(FieldGridRow)
            dt.Columns.Add(FieldJustify)
            dt.Columns.Add(FieldPromptType)
            dt.Columns.Add(FieldPromptIndex)
            dt.Columns.Add(AuditPromptValue)
            dt.Columns.Add(FieldAbstractTable)
            dt.Columns.Add(FieldInvisible)
            dt.Columns.Add(FieldProtected)
            dt.Columns.Add(FieldValue)
            dt.Columns.Add(FieldAlias)

            Dim myDR As DataRow
            While dr.Read()
                myDR = dt.NewRow
                myDR("FieldName") = dr("FieldName")
                myDR("FieldNumber") = dr("NAACCR_Item_No")
                myDR("FieldDescription") = dr("Description")
                myDR("FieldValue") = String.Empty
                myDR("FieldLength") = dr("FieldLength")
                myDR("FieldStart") = dr("ColumnStart")
                myDR("FieldStop") = dr("ColumnStop")
                myDR("FieldJustify") = dr("Justification")
                myDR("FieldPromptType") = dr("Prompting")
                myDR("FieldPromptIndex") = dr("PromptingValue")
                myDR("AuditPromptValue") = dr("AuditPromptValue")
                myDR("FieldAbstractTable") = IIf(IsDBNull(dr("CRSAbsTable")), String.Empty, dr("CRSAbsTable"))
                myDR("FieldInvisible") = False
                myDR("FieldProtected") = dr("Protected")
                myDR("FieldGridRow") = -1
                myDR("FieldAlias") = IIf(IsDBNull(dr("Alias")), String.Empty, dr("Alias"))
                dt.Rows.Add(myDR)

            End While
            ' Close is called again in Finally, and closing an already closed reader has no
            ' effect.
            dr.Close()
            Return dt
        Catch ex As Exception
            Log.Write("Problem occurred in GetDictionary", ex.Message, True)
            Throw ex

        Finally
            dr.Close()
            cmd.Dispose()
        End Try

    End Function

#End Region

End Class
