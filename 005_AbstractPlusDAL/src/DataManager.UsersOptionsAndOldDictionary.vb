' Reads and writes user accounts, password history, the options row and the older field-dictionary
' layout through OleDb connections shared by the rest of the partial DataManager class. Most
' methods run their command on _conAbsPlus or _conCustom without opening it, so the caller must
' open the connection first; only GetUserCount opens _conAbsPlus itself. Each method builds its
' command, runs it inside Try, writes the exception message to Logger.Log under a DataManager
' method name, rethrows, and disposes the command in Finally. OleDb binds "?" placeholders by
' position, so the order of the AddWithValue calls has to match the SQL, whatever names the
' parameters are given.
Imports AbstractPlus.Entities
Imports System.Data.OleDb
Partial Public Class DataManager

    ''' <summary>
    ''' Loads the user row whose UserID matches. A NULL column becomes String.Empty, Date.MinValue
    ''' or False. If no row matches, an ApplicationException is thrown; it is logged by the Catch
    ''' and passed on to the caller.
    ''' </summary>
    Public Function GetUser(UserID As String) As UserInformation
        Dim cmd As OleDbCommand
        Dim readerUsers As OleDbDataReader

        cmd = New OleDbCommand("SELECT * FROM Users WHERE UserID = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@UserID", UserID)
        readerUsers = cmd.ExecuteReader()
        Dim User As New UserInformation

        Try
            If readerUsers.Read Then
                User.UserID = UserID
                Dim value As Object
                value = readerUsers.Item("Name")
                User.Name = IIf(IsDBNull(value), String.Empty, value)
                value = readerUsers.Item("Password")
                User.Password = IIf(IsDBNull(value), String.Empty, value)
                value = readerUsers.Item("Initials")
                User.Initials = IIf(IsDBNull(value), String.Empty, value)
                value = readerUsers.Item("Salt")
                User.Salt = IIf(IsDBNull(value), String.Empty, value)
                value = readerUsers.Item("PasswordReset")
                ' The PasswordReset column goes into PasswordExpires; UpdatePassword writes it
                ' back under the same pairing.
                User.PasswordExpires = IIf(IsDBNull(value), Date.MinValue, value)
                value = readerUsers.Item("ForceSetChallenge")
                User.ForceSetChallengeQuestions = IIf(IsDBNull(value), False, value)
                readerUsers.Close()
            Else
                readerUsers.Close()
                Throw New ApplicationException(String.Format("UserID:{0} not found.", UserID))
            End If

            Return User

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.DAL\DataManager.GetUser", ex.Message, True)
            ' A bare Throw keeps the original stack trace.
            Throw
        Finally
            readerUsers.Close()
            cmd.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Does the same lookup as GetUser but keys on Initials, and returns Nothing instead of
    ''' throwing when no row matches, so callers must test for Nothing. When several users share the
    ''' initials, only the first row the provider returns is used.
    ''' </summary>
    Public Function GetUserAccount(sInitials As String) As UserInformation
        Dim cmd As OleDbCommand
        Dim readerUsers As OleDbDataReader
        cmd = New OleDbCommand("SELECT * FROM Users WHERE Initials = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@Initials", sInitials)
        readerUsers = cmd.ExecuteReader()
        Dim User As New UserInformation

        Try
            If readerUsers.Read Then
                User.Initials = sInitials
                Dim value As Object
                value = readerUsers.Item("UserID")
                User.UserID = IIf(IsDBNull(value), String.Empty, value)
                value = readerUsers.Item("Name")
                User.Name = IIf(IsDBNull(value), String.Empty, value)
                value = readerUsers.Item("Password")
                User.Password = IIf(IsDBNull(value), String.Empty, value)
                value = readerUsers.Item("Salt")
                User.Salt = IIf(IsDBNull(value), String.Empty, value)
                value = readerUsers.Item("PasswordReset")
                User.PasswordExpires = IIf(IsDBNull(value), Date.MinValue, value)
                value = readerUsers.Item("ForceSetChallenge")
                User.ForceSetChallengeQuestions = IIf(IsDBNull(value), False, value)
            Else
                Return Nothing
            End If

            Return User

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.DAL\DataManager.GetUserAccount", ex.Message, True)
            Throw ex
        Finally
            readerUsers.Close()
            cmd.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Fills a DataTable with every column of every Users row.
    ''' </summary>
    Public Function GetUsers() As DataTable
        Dim cmd As OleDbCommand
        Dim adpt As OleDbDataAdapter
        Dim tbl As DataTable

        cmd = New OleDbCommand("SELECT * FROM Users", _conAbsPlus)
        adpt = New OleDbDataAdapter(cmd)
        tbl = New DataTable

        Try
            adpt.Fill(tbl)
            Return tbl
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.DAL\DataManager.GetUsers", ex.Message, True)
            Throw
        Finally
            tbl.Dispose()
            adpt.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns True when no PasswordHistory row has this UserID and Passwordx equal to
    ''' user.Password, meaning the password is not in the history. A match returns False. The
    ''' comparison is exact, so user.Password must be in the same stored form as the history rows.
    ''' </summary>
    Public Function GetUsersPasswordHistory(user As UserInformation) As Boolean
        Dim cmd As OleDbCommand
        Dim readerPh As OleDbDataReader

        cmd = New OleDbCommand("SELECT * FROM PasswordHistory WHERE UserID = ? AND Passwordx = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@UserID", user.UserID)
        cmd.Parameters.AddWithValue("@Passwordx", user.Password)
        readerPh = cmd.ExecuteReader()

        Try
            If readerPh.Read Then
                readerPh.Close()
                Return False
            Else
                readerPh.Close()
                Return True
            End If

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.DAL\DataManager.GetUsersPasswordHistory", ex.Message, True)
            Throw
        Finally
            readerPh.Close()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' COUNT(*) comes back as an Object from ExecuteScalar, and CInt turns it into the Integer
    ''' result, for example 0 on an empty Users table.
    ''' </summary>
    Public Function GetUserCount() As Integer
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand()

        Try
            If _conAbsPlus.State = ConnectionState.Closed Then _conAbsPlus.Open()
            cmd.Connection = _conAbsPlus
            cmd.CommandText = "SELECT COUNT(*) FROM Users"
            Return CInt(cmd.ExecuteScalar())
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.DAL\DataManager.GetUserCount", ex.Message, True)
            Throw
        Finally
            cmd.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Deletes the user from Users, ChallengeAnswers and PasswordHistory in one transaction, so
    ''' either all three deletes commit or the rollback in Catch undoes them. BeginTransaction needs
    ''' _conAbsPlus to be open already.
    ''' </summary>
    Public Sub DeleteUser(userID As String)
        Dim transaction As OleDbTransaction
        Dim cmd As OleDbCommand

        transaction = _conAbsPlus.BeginTransaction()
        cmd = New OleDbCommand("DELETE FROM Users WHERE UserID = ?", _conAbsPlus, transaction)
        cmd.Parameters.AddWithValue("@UserID", userID)

        Try
            cmd.ExecuteNonQuery()
            ' Only CommandText changes between deletes; the single positional UserID parameter and
            ' the transaction stay bound to the same command, so each statement filters on the
            ' same user.
            cmd.CommandText = "DELETE FROM ChallengeAnswers WHERE UserID = ?"
            cmd.ExecuteNonQuery()

            cmd.CommandText = "DELETE FROM PasswordHistory WHERE UserID = ?"
            cmd.ExecuteNonQuery()

            transaction.Commit()
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.DAL\DataManager.DeleteUser", ex.Message, True)

            transaction.Rollback()

            Throw ex

        Finally
            transaction.Dispose()
            cmd.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the new password and the PasswordExpires date for one UserID; a UserID with no row
    ''' updates nothing and raises no error.
    ''' </summary>
    Public Sub UpdatePassword(user As UserInformation)
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("UPDATE Users SET [password] = ?, PasswordReset = ? WHERE UserID = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@password", user.Password)
        ' The date is sent as text formatted by the current culture, so the database has to be
        ' able to parse that format back into its PasswordReset column.
        cmd.Parameters.AddWithValue("@PasswordReset", String.Format("{0}", user.PasswordExpires))
        cmd.Parameters.AddWithValue("@UserID", user.UserID)
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.DAL\DataManager.UpdatePassword", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Copies the ApplicationSetting values onto the first row of DBOption and saves it. The
    ''' command builder generates the UPDATE from the SELECT, which needs DBOption to have a primary
    ''' key or unique column. An empty DBOption table makes Rows(0) throw, and the Catch rolls the
    ''' transaction back.
    ''' </summary>
    Public Sub UpdateDBOptions(App As ApplicationSetting)
        Dim tblOptions As New DataTable
        Dim adptr As OleDbDataAdapter
        Dim cmdBuilder As OleDbCommandBuilder
        Dim trans As OleDbTransaction = _conCustom.BeginTransaction(IsolationLevel.ReadCommitted)
        adptr = New OleDbDataAdapter("SELECT * FROM DBOption  ", _conCustom)
        cmdBuilder = New OleDbCommandBuilder(adptr)
        Try
            ' The SELECT has to carry the pending transaction, because OleDb rejects commands on a
            ' connection that has a local transaction open unless the command is enlisted in it.
            adptr.SelectCommand.Transaction = trans
            adptr.Fill(tblOptions)

            Dim row As DataRow = tblOptions.Rows(0)
            row.BeginEdit()
            With App
                ' Column names do not always match the property names (PID takes PIDvsSSN,
                ' ExportAllAbstracts takes ExportPswProtect), so a rename on either side must be
                ' checked against this list.
                row("AutoFillAbstractor") = .AutoFillAbstractor
                row("AutoFillAge") = .AutoFillAge
                row("AutoFillVendor") = .AutoFillVendor
                row("AutoUpgrade") = .AutoDatabaseUpdate
                row("CopyDx") = .CopyDx
                row("ChangeDtCaseCompleted") = .ChangeDtCaseCompleted
                row("PID") = .PIDvsSSN
                row("EnforceStrongPasswords") = .EnforceStgPswd
                row("ExportAllAbstracts") = .ExportPswProtect
                row("DefaultPolicyDesc") = .DfltPolicyDesc
                row("DefaultExpression") = .DfltExpression
                row("KeepPswdHistory") = .PasswordHistory
                row("PasswordExpires") = .PswdExpires
                row("PolicyDesc") = .PolicyDesc
                row("RegularExpression") = .RegExpression
                row("ChallengeQuestions") = .ChallengeQuestions
                row("TotalChallengeQuestions") = .TotalChallengeQuestions
                row("ShowEDITSErrors") = .ShowEDITErrors
                row("ShowFieldMsg") = .ShowFieldMsg
                row("ReportState") = .ReportState
                row("ReportDateFormat") = .ReportDateFormat
            End With

            row.EndEdit()

            adptr.Update(tblOptions)
            trans.Commit()
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.DAL\DataManager.UpdateDBOptions", ex.Message, True)
            trans.Rollback()
            Throw ex
        Finally

            tblOptions.Dispose()
            trans.Dispose()
            adptr.Dispose()
            cmdBuilder.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Builds a field-layout table named after iDisplayID in three passes. The first pass copies
    ''' every row of the given dictionary table where ctl_array_ap is not 0. The second fills in a
    ''' default and a starting value for each field. The third flags the fields listed in
    ''' CriticalFields for this display. The table name is placed directly into the SQL text, so
    ''' strDictionaryTable must be an exact table name in the _conCustom database.
    ''' </summary>
    Public Function GetDictionary_2017_Old(strDictionaryTable As String, iDisplayID As Integer, User As String) As DataTable
        Dim cmdDefault As OleDbCommand
        Dim dictionary As OleDbDataReader
        Dim dataSetNAACCR As New DataSet("NAACCRDataset")
        Dim NAACCRTunedTable As New DataTable(CStr(iDisplayID))
        cmdDefault = New OleDbCommand(String.Format("SELECT * FROM {0} WHERE  ctl_array_ap <> 0", strDictionaryTable), _conCustom)
        dictionary = cmdDefault.ExecuteReader()

        ' The columns are created without a DataType, so they hold strings. False is stored as
        ' "False", -1 as "-1", and a Date as its culture-formatted text.
        Dim fieldName As New DataColumn("FieldName")
        Dim fieldNumber As New DataColumn("FieldNumber")
        Dim fieldDescription As New DataColumn("FieldDescription")
        Dim fieldStart As New DataColumn("FieldStart")
        Dim fieldLength As New DataColumn("FieldLength")
        Dim fieldStop As New DataColumn("FieldStop")
        Dim fieldGridRow As New DataColumn("FieldGridRow")
        Dim fieldJustify As New DataColumn("FieldJustify")
        Dim fieldPromptType As New DataColumn("FieldPromptType")
        Dim fieldPromptIndex As New DataColumn("FieldPromptIndex")
        Dim auditPromptValue As New DataColumn("AuditPromptValue")
        Dim fieldAbstractTable As New DataColumn("FieldAbstractTable")
        Dim fieldInvisible As New DataColumn("FieldInvisible")
        Dim fieldProtected As New DataColumn("FieldProtected")
        Dim fieldValue As New DataColumn("FieldValue")
        Dim fieldAlias As New DataColumn("FieldAlias")
        Dim fieldEditHandle As New DataColumn("FieldEditHandle")
        Dim fieldCritical As New DataColumn("FieldCritical")
        Dim fieldDefault As New DataColumn("FieldDefault")
        Try
            NAACCRTunedTable.Columns.Add(fieldName)
            NAACCRTunedTable.Columns.Add(fieldNumber)
            NAACCRTunedTable.Columns.Add(fieldDescription)
            NAACCRTunedTable.Columns.Add(fieldStart)
            NAACCRTunedTable.Columns.Add(fieldLength)
            NAACCRTunedTable.Columns.Add(fieldStop)
            NAACCRTunedTable.Columns.Add(fieldGridRow)
            NAACCRTunedTable.Columns.Add(fieldJustify)
            NAACCRTunedTable.Columns.Add(fieldPromptType)
            NAACCRTunedTable.Columns.Add(fieldPromptIndex)
            NAACCRTunedTable.Columns.Add(auditPromptValue)
            NAACCRTunedTable.Columns.Add(fieldAbstractTable)
            NAACCRTunedTable.Columns.Add(fieldInvisible)
            NAACCRTunedTable.Columns.Add(fieldProtected)
            NAACCRTunedTable.Columns.Add(fieldValue)
            NAACCRTunedTable.Columns.Add(fieldAlias)
            NAACCRTunedTable.Columns.Add(fieldEditHandle)
            NAACCRTunedTable.Columns.Add(fieldCritical)
            NAACCRTunedTable.Columns.Add(fieldDefault)
            dataSetNAACCR.Tables.Add(NAACCRTunedTable)


            ' FieldDefault and FieldCritical are not set here; they stay DBNull until the later
            ' loops fill them.
            While dictionary.Read
                Dim row As DataRow = NAACCRTunedTable.NewRow
                row("FieldName") = dictionary("FieldName")
                row("FieldNumber") = dictionary("NAACCR_Item_No")
                row("FieldDescription") = dictionary("Description")
                row("FieldValue") = String.Empty
                row("FieldLength") = dictionary("FieldLength")
                row("FieldStart") = dictionary("ColumnStart")
                row("FieldStop") = dictionary("ColumnStop")
                row("FieldJustify") = dictionary("Justification")
                row("FieldPromptType") = dictionary("Prompting")
                row("FieldPromptIndex") = dictionary("PromptingValue")
                row("AuditPromptValue") = dictionary("AuditPromptValue")
                Dim AbsTable = dictionary("APAbsTable")
                row("FieldAbstractTable") = IIf(IsDBNull(AbsTable), String.Empty, AbsTable)
                row("FieldInvisible") = False
                row("FieldProtected") = dictionary("Protected")
                row("FieldGridRow") = -1
                Dim Aliasval = dictionary("Alias")
                row("FieldAlias") = IIf(IsDBNull(Aliasval), String.Empty, Aliasval)
                row("FieldEditHandle") = -1
                NAACCRTunedTable.Rows.Add(row)
            End While

            ' The reader has to be closed before cmdDefault runs again in the loops below.
            dictionary.Close()

            For x = 0 To NAACCRTunedTable.Rows.Count - 1
                ' The item number and display ID go straight into the SQL text, so they must be
                ' numeric. When several DisplayFields rows match, only the first one read supplies
                ' defaultval.
                cmdDefault.CommandText = String.Format("SELECT * FROM DisplayFields WHERE displayfields.displayID = {0} AND naaccr_item_no = {1}", iDisplayID, NAACCRTunedTable.Rows(x).Item("fieldnumber"))
                dictionary = cmdDefault.ExecuteReader()
                If dictionary.Read Then
                    NAACCRTunedTable.Rows(x).Item("FieldDefault") =
                        IIf(IsDBNull(dictionary("defaultval")), String.Empty, dictionary("defaultval"))
                End If

                ' Concatenating with String.Empty turns a DBNull FieldDefault into "". A field
                ' with no DisplayFields row therefore takes the same path as one whose defaultval
                ' is NULL or empty.
                Dim nulldef = NAACCRTunedTable.Rows(x).Item("FieldDefault") & String.Empty

                If String.IsNullOrEmpty(nulldef) Then

                    ' Only the field numbers listed here get a built-in default, and only when the
                    ' display gave none. Any other field keeps an empty default.
                    Select Case CStr(NAACCRTunedTable.Rows(x).Item("fieldnumber"))
                        Case "10"
                            NAACCRTunedTable.Rows(x).Item("FieldDefault") = "A"

                        Case "50"
                            NAACCRTunedTable.Rows(x).Item("FieldDefault") = App.RecordVersion

                        Case "570"
                            ' Without AutoFillAbstractor the field stays empty.
                            If App.AutoFillAbstractor = True Then
                                NAACCRTunedTable.Rows(x).Item("FieldDefault") = User
                            End If

                        Case "2100"
                            ' For example, on 7 March 2016 this yields "20160307".
                            NAACCRTunedTable.Rows(x).Item("FieldDefault") = Format(Today, "yyyyMMdd")

                        Case "2170"
                            If String.Format("{0}", NAACCRTunedTable.Rows(x).Item("FieldDefault")) = String.Empty Then _
                            NAACCRTunedTable.Rows(x).Item("FieldDefault") = "AP " & String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)

                        Case "10011"
                            ' Stored as the current date and time in the culture's default text
                            ' format, because the column holds strings.
                            NAACCRTunedTable.Rows(x).Item("FieldDefault") = Date.Now

                        Case "10012"
                            NAACCRTunedTable.Rows(x).Item("FieldDefault") = 0
                    End Select
                End If

                ' A DBNull default formats as "", so every field starts with its default value or
                ' an empty string.
                NAACCRTunedTable.Rows(x).Item("FieldValue") = String.Format("{0}", NAACCRTunedTable.Rows(x).Item("FieldDefault"))
                dictionary.Close()
            Next

            ' Makes one COUNT query per field. Any matching CriticalFields row for this display
            ' sets FieldCritical to 1, and none sets it to 0.
            For x = 0 To NAACCRTunedTable.Rows.Count - 1
                cmdDefault.CommandText = String.Format("SELECT COUNT(*) FROM CriticalFields WHERE naaccr_item_no = {0} AND displayid = {1}", NAACCRTunedTable.Rows(x).Item("fieldnumber"), iDisplayID)
                ' ExecuteScalar returns an Object, and the comparison with 0 is resolved at run
                ' time against the count.
                If cmdDefault.ExecuteScalar() > 0 Then
                    NAACCRTunedTable.Rows(x).Item("FieldCritical") = 1
                Else
                    NAACCRTunedTable.Rows(x).Item("FieldCritical") = 0
                End If
            Next
            ' The only table in the DataSet is NAACCRTunedTable, so this returns the table that
            ' was built above.
            Return dataSetNAACCR.Tables(0)
        Catch ex As Exception
            ' The log entry is written under the name GetDictionary, not this method's name, so
            ' log searches must use that name.
            Logger.Log.Write("AbstractPlus.DAL\DataManager.GetDictionary", ex.Message, True)
            Throw ex
        Finally
            dictionary.Close()
            cmdDefault.Dispose()
        End Try
    End Function

End Class
