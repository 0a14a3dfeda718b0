Imports System.InvalidCastException
Imports System.Windows.Forms
Imports AbstractPlus.Entities
Imports AbstractPlus.InterOp
Imports AbstractPlus.Logger
Imports XMLExchangePlus

Partial Public Class DataManager
    'Database Connections
    Private _conLocal As OleDbConnection

#Region "Override Audit Errors"

    Public Sub DeleteAuditAbstract(ByVal AbsRefID As Long)
        Dim cmd As New OleDbCommand
        Try
            cmd.Connection = _conAbsPlus
            cmd.CommandText = "DELETE FROM Audit WHERE AbsRefID = " & AbsRefID
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Audit_2 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Audit_3 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Audit_4 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Audit_5 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Audit_6 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM AuditErrors WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM AuditErrors_2 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM AuditErrors_3 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM AuditErrors_4 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM AuditErrors_5 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM AuditErrors_6 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM AuditorComments WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM AuditorComments_2 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM AuditorComments_3 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM AuditorComments_4 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM AuditorComments_5 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM AuditorComments_6 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Classifications WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Classifications_2 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Classifications_3 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Classifications_4 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Classifications_5 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Classifications_6 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Discrepancys WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Discrepancys_2 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Discrepancys_3 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Discrepancys_4 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Discrepancys_5 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Discrepancys_6 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Reconcile_Comments WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Reconcile_Comments_2 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Reconcile_Comments_3 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Reconcile_Comments_4 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Reconcile_Comments_5 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Reconcile_Comments_6 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Types WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Types_2 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Types_3 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Types_4 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Types_5 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("DELETE FROM Types_6 WHERE AbsRefID = {0}", AbsRefID)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Sub


#End Region

#Region "Look-up Tables"
    Public Function GetCountyKeys(ByVal State As String) As DataTable
        Dim cmd As New OleDbCommand("SELECT CountyNum as CODE,CountyName as DESCRIPTION FROM CountyTab WHERE CountyState = ? ORDER BY CountyName", _conMaster)
        cmd.Parameters.AddWithValue("?", If(State, String.Empty))
        Dim dt As New DataTable
        Dim dbAdapter As New OleDbDataAdapter(cmd)
        Try
            dbAdapter.Fill(dt)
            Return dt
        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
            dbAdapter.Dispose()
            cmd.Dispose()
        End Try
    End Function

    Public Function GetCountyKeys(ByVal State As String, ByVal MatchString As String) As DataTable
        Dim cmd As OleDbCommand
        Dim dt As New DataTable
        If MatchString <> String.Empty Then
            cmd = New OleDbCommand("SELECT CountyNum as CODE, CountyName as DESCRIPTION FROM CountyTab WHERE CountyState = ? AND (CountyName like ? OR CountyNum like ?) ORDER BY CountyName", _conMaster)
            cmd.Parameters.AddWithValue("?", If(State, String.Empty))
            cmd.Parameters.AddWithValue("?", "%" & MatchString & "%")
            cmd.Parameters.AddWithValue("?", MatchString & "%")
        Else
            cmd = New OleDbCommand("SELECT CountyNum as CODE, CountyName as DESCRIPTION FROM CountyTab WHERE CountyState = ? ORDER BY CountyName", _conMaster)
            cmd.Parameters.AddWithValue("?", If(State, String.Empty))
        End If
        Dim dbAdapter As New OleDbDataAdapter(cmd)
        Try
            dbAdapter.Fill(dt)
            If dt.Rows.Count = 0 Then
                dt = GetCountyKeys(State)
            End If
            Return dt
        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
            dbAdapter.Dispose()
            cmd.Dispose()
        End Try
    End Function

    Public Function GetPSiteKeys(ByVal MatchString As String) As DataTable
        Dim sSQL As String = String.Empty
        Dim dt As New DataTable
        Dim cmd As OleDbCommand
        Dim terms As New List(Of String)
        If MatchString = String.Empty Then
            cmd = New OleDbCommand(String.Format("SELECT value as CODE, {0} as DESCRIPTION FROM RPSites ORDER BY {0}", My.Resources.LabelField), _conMaster)
        Else
            Dim srcSplit = MatchString.Trim.Split(" "c)
            For i = 0 To UBound(srcSplit)
                If i = 0 Then
                    sSQL = String.Format("(value like ? or {0} like ?)", My.Resources.LabelField)
                Else
                    sSQL = String.Format("{0} AND (value like ? or {1} like ?)", sSQL, My.Resources.LabelField)
                End If
                terms.Add(CStr(srcSplit(i)))
            Next
            cmd = New OleDbCommand(String.Format("SELECT value as CODE, {0} as DESCRIPTION FROM RPSites WHERE {1} ORDER BY {0}", My.Resources.LabelField, sSQL), _conMaster)
            For Each term As String In terms
                cmd.Parameters.AddWithValue("?", term & "%")
                cmd.Parameters.AddWithValue("?", "%" & term & "%")
            Next
        End If
        Dim dbAdapter As New OleDbDataAdapter(cmd)
        Try
            dbAdapter.Fill(dt)
            Return dt
        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
            dbAdapter.Dispose()
            cmd.Dispose()
        End Try
    End Function
    Public Function GetHistTypeICDO2Keys(ByVal MatchString As String) As DataTable
        Dim sSQL As String = String.Empty
        Dim dt As New DataTable()
        Dim cmd As OleDbCommand
        Dim terms As New List(Of String)
        If MatchString = String.Empty Then
            cmd = New OleDbCommand(String.Format("SELECT value + '/' + strHistologyBehaviour as CODE, {0} as DESCRIPTION FROM Histology2 ORDER BY {0}", My.Resources.LabelField), _conMaster)
        Else
            Dim srcSplit = MatchString.Trim.Split(" "c)
            For i = 0 To UBound(srcSplit)
                If i = 0 Then
                    sSQL = String.Format("WHERE (value like ? or {0} like ?)", My.Resources.LabelField)
                Else
                    sSQL = String.Format("{0} AND (value like ? or {1} like ?)", sSQL, My.Resources.LabelField)
                End If
                terms.Add(CStr(srcSplit(i)))
            Next
            cmd = New OleDbCommand(String.Format("SELECT value + '/' + strHistologyBehaviour as CODE, {0} as DESCRIPTION FROM Histology2 {1} ORDER BY {0}", _
                                                        My.Resources.LabelField, sSQL), _conMaster)
            For Each term As String In terms
                cmd.Parameters.AddWithValue("?", term & "%")
                cmd.Parameters.AddWithValue("?", "%" & term & "%")
            Next
        End If
        Dim dbAdapter As New OleDbDataAdapter(cmd)
        Try
            If _conMaster.State = ConnectionState.Closed Then _conMaster.Open()
            dbAdapter.Fill(dt)
            Return dt
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetHistTypeICDO2Keys", ex.Message, True)
            Throw
        Finally
            dt.Dispose()
            dbAdapter.Dispose()
            cmd.Dispose()
        End Try
    End Function
    Public Function GetHistTypeICDO3Keys(ByVal MatchString As String, Optional StartWith As Boolean = False) As DataTable
        Dim sSQL As String = String.Empty
        Dim dt As New DataTable()
        Dim cmd As OleDbCommand
        Dim terms As New List(Of String)
        If MatchString = String.Empty Then
            cmd = New OleDbCommand(String.Format("SELECT value + '/' + strHistologyBehaviour as CODE , {0} as DESCRIPTION FROM Histology3 ORDER BY {0}", My.Resources.LabelField), _conMaster)
        ElseIf StartWith = False Then
            Dim srcSplit = MatchString.Trim.Split(" "c)
            For i = 0 To UBound(srcSplit)
                If i = 0 Then
                    sSQL = String.Format("WHERE (value like ? or {0} like ?)", My.Resources.LabelField)
                Else
                    sSQL = String.Format("{0} AND (value like ? or {1} like ?)", sSQL, My.Resources.LabelField)
                End If
                terms.Add(CStr(srcSplit(i)))
            Next
            cmd = New OleDbCommand(String.Format("SELECT value + '/' + strHistologyBehaviour as CODE, {0} as DESCRIPTION FROM Histology3 {1} ORDER BY {0}", _
                                                                 My.Resources.LabelField, sSQL), _conMaster)
            For Each term As String In terms
                cmd.Parameters.AddWithValue("?", term & "%")
                cmd.Parameters.AddWithValue("?", "%" & term & "%")
            Next
        Else
            sSQL = String.Format("WHERE value like ? or {0} like ?", My.Resources.LabelField)
            cmd = New OleDbCommand(String.Format("SELECT value + '/' + strHistologyBehaviour as CODE, {0} as DESCRIPTION FROM Histology3 {1} ORDER BY {0}", _
                                                                 My.Resources.LabelField, sSQL), _conMaster)
            cmd.Parameters.AddWithValue("?", Trim(MatchString) & "%")
            cmd.Parameters.AddWithValue("?", Trim(MatchString) & "%")
        End If
        Dim dbAdapter As New OleDbDataAdapter(cmd)
        Try
            dbAdapter.Fill(dt)
            Return dt
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetHistTypeICDO3Keys", ex.Message, True)
            Throw
        Finally
            dt.Dispose()
            dbAdapter.Dispose()
            cmd.Dispose()
        End Try
    End Function


    Public Function GetHistTypeICDO2LookupRange(ByVal Range As String) As DataTable
        Dim sSQL As String
        Dim cmd = New OleDbCommand
        cmd.Connection = _conMaster
        Dim dbAdapter As New OleDbDataAdapter(cmd)
        Dim dt As New DataTable
        If Range <> String.Empty Then
            sSQL = String.Format("SELECT value as CODE, {0} as DESCRIPTION FROM Histology2 WHERE id in ({1}) ORDER BY {0}", My.Resources.LabelField, Range)
        Else
            sSQL = String.Format("SELECT value as CODE, {0} as DESCRIPTION FROM Histology2", My.Resources.LabelField)
        End If
        cmd.CommandText = sSQL
        Try
            dbAdapter.Fill(dt)
            Return dt
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetHistTypeICDO2LookupRange", ex.Message, True)
            Throw
        Finally
            dt.Dispose()
            dbAdapter.Dispose()
            cmd.Dispose()
        End Try
    End Function


#End Region
#Region "Doctors Records"
    Public Function GetDoctorsRecords(ByVal Table As String, ByVal Search As String, ByVal Type As String) As DataTable
        Dim sSQL As String
        Dim cmd = New OleDbCommand
        cmd.Connection = _conLocal
        Dim dbAdapter As New OleDbDataAdapter(cmd)
        Dim dt As New DataTable
        If App.DBType = My.Resources.DBTypeAccess Then
            sSQL = String.Format("SELECT DoctorQuery.DOCID, IIF(ISNULL(Trim([Lastname]) + ', ' + Trim([Firstname])), Trim(ADDRESSNAME), Trim([Lastname]) + ', ' + Trim([Firstname])) AS Name, IIF(ISNULL(Trim(ADDRESS1)), '', Trim(ADDRESS1)) + ', ' + IIF(ISNULL(Trim(ADDRESS2)), '', Trim(ADDRESS2)) + ' ' + IIF(ISNULL(Trim(CITY)), '', Trim(CITY)) + ', ' + IIF(ISNULL(Trim(STATE)), '', Trim(STATE)) +' ' + IIF(ISNULL(Trim(ZIPCODE)), '', Trim(ZIPCODE)) as Address, Specialty, NPICode FROM {0}", Table)
        Else
            sSQL = String.Format("SELECT DoctorQuery.DOCID, (RTrim([lastname]) + ', ' + RTrim([firstname])) AS name, (ISNULL(RTrim(address1), '') + ', ' + ISNULL(RTrim(address2), '') + ' ' + ISNULL(RTrim(city), '') + ', ' + ISNULL(RTrim(state), '') + ' ' + ISNULL(RTrim(zipcode), '')) as address, Specialty, NPICode FROM {0}", Table)
        End If
        Select Case Type
            Case "ID", "Name", "Both"
                sSQL = String.Format("{0}{1} ORDER BY lastname, firstname", sSQL, Search)
            Case Else
                sSQL = String.Format("{0} ORDER BY lastname, firstname", sSQL)
        End Select
        cmd.CommandText = sSQL

        Try
            dbAdapter.Fill(dt)
            Return dt
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetDoctorsRecords", ex.Message, True)
            Throw
        Finally
            dt.Dispose()
            dbAdapter.Dispose()
            cmd.Dispose()
        End Try
    End Function
    Public Function ReadDoctorsRecords() As DataTable
        Dim cmd = New OleDbCommand("SELECT DOCID, LASTNAME, FIRSTNAME, ADDRESS1, ADDRESS2, ADDRESSNAME, CITY, STATE, ZIPCODE, PHONE, " & _
                                         "SPECIALTY, PRACTICE, PATHLOC, SUPRESSLET, NPICode FROM DoctorQuery ORDER BY LASTNAME, FIRSTNAME", _conLocal)
        Dim dbAdapter As New OleDbDataAdapter(cmd)
        Dim dt As New DataTable
        Try
            dbAdapter.Fill(dt)
            Return dt
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.ReadDoctorsRecords", ex.Message, True)
            Throw
        Finally
            dt.Dispose()
            dbAdapter.Dispose()
            cmd.Dispose()
        End Try
    End Function
    Public Function ReadHospitalRecords() As DataTable
        Dim cmd As New OleDbCommand(String.Format("SELECT [Value], [{0}], ContactName, Phone, NPICode FROM HospCodes ORDER BY [Value], [{0}]", My.Resources.LabelField), _conLocal)
        Dim dbAdapter As New OleDbDataAdapter(cmd)
        Dim dt As New DataTable
        Try
            dbAdapter.Fill(dt)
            Return dt
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.ReadHospitalRecords", ex.Message, True)
            Throw
        Finally
            dt.Dispose()
            dbAdapter.Dispose()
            cmd.Dispose()
        End Try
    End Function
#End Region

#Region "Users"
    Public Function AddUser(User As UserInformation) As Boolean
        Dim cmd As New OleDbCommand("SELECT COUNT(*) FROM Users WHERE UserID = ? or Initials = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("?", If(User.UserID, String.Empty))
        cmd.Parameters.AddWithValue("?", If(User.Initials, String.Empty))
        Try
            If cmd.ExecuteScalar > 0 Then
                MessageBox.Show(My.Resources.DupUserID, My.Resources.AddUserTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                cmd.Parameters.Clear()
                If User.ForceSetChallengeQuestions = True Then
                    cmd.CommandText = "INSERT INTO Users (Name, [Password], UserID, Initials, Salt, PasswordReset," & _
                        " ForceSetChallenge) VALUES (?, ?, ?, ?, ?, '" & User.PasswordExpires & _
                                      "', " & 1 & ")"
                Else
                    cmd.CommandText = "INSERT INTO Users (Name, [Password], UserID, Initials, Salt, PasswordReset," & _
                        " ForceSetChallenge) VALUES (?, ?, ?, ?, ?, '" & User.PasswordExpires & _
                                      "', " & 0 & ")"
                End If
                cmd.Parameters.AddWithValue("?", If(User.Name, String.Empty))
                cmd.Parameters.AddWithValue("?", If(User.Password, String.Empty))
                cmd.Parameters.AddWithValue("?", If(User.UserID, String.Empty))
                cmd.Parameters.AddWithValue("?", If(User.Initials, String.Empty))
                cmd.Parameters.AddWithValue("?", If(User.Salt, String.Empty))
                cmd.ExecuteNonQuery()
                Return True
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.AddUser", ex.Message, True)
            Throw
        Finally
            cmd.Dispose()
        End Try
    End Function

    Public Sub UpdateUser(ByVal user As UserInformation)
        Dim cmd As New OleDbCommand("SELECT COUNT(*) FROM Users WHERE UserID = ? or Initials = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("?", If(user.UserID, String.Empty))
        cmd.Parameters.AddWithValue("?", If(user.Initials, String.Empty))
        Try
            If cmd.ExecuteScalar > 0 Then
                cmd.Parameters.Clear()
                If user.ForceSetChallengeQuestions Then
                    cmd.CommandText = "UPDATE Users SET [password] = ?, name = ?, Initials = ?, Salt = ?, PasswordReset = '" & user.PasswordExpires & "', ForceSetChallenge = " & 1 & " WHERE UserID = ?"
                Else
                    cmd.CommandText = "UPDATE Users SET [password] = ?, name = ?, Initials = ?, Salt = ?, PasswordReset = '" & user.PasswordExpires & "', ForceSetChallenge = " & 0 & " WHERE UserID = ?"
                End If
                cmd.Parameters.AddWithValue("?", If(user.Password, String.Empty))
                cmd.Parameters.AddWithValue("?", If(user.Name, String.Empty))
                cmd.Parameters.AddWithValue("?", If(user.Initials, String.Empty))
                cmd.Parameters.AddWithValue("?", If(user.Salt, String.Empty))
                cmd.Parameters.AddWithValue("?", If(user.UserID, String.Empty))
                cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.UpdateUser", ex.Message, True)
            Throw
        Finally
            cmd.Dispose()
        End Try
    End Sub

    Public Sub UpdateUserPasswordHistory(ByVal UserID As String, ByVal password As String, ByVal PswdCount As Integer)
        Dim cmd = New OleDbCommand("INSERT INTO PasswordHistory (Passwordx, UserID) values( ?, ?)", _conAbsPlus)
        cmd.Parameters.AddWithValue("?", If(password, String.Empty))
        cmd.Parameters.AddWithValue("?", If(UserID, String.Empty))
        Try
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            cmd.CommandText = "SELECT COUNT(*) FROM PasswordHistory WHERE UserID = ?"
            cmd.Parameters.AddWithValue("?", If(UserID, String.Empty))
            If cmd.ExecuteScalar() > PswdCount Then
                cmd.CommandText = "SELECT MIN([Order]) FROM PasswordHistory WHERE UserID = ?"
                Dim order As Integer = CType(cmd.ExecuteScalar(), Integer)
                cmd.CommandText = "DELETE FROM PasswordHistory WHERE UserID = ? AND [Order] = ?"
                cmd.Parameters.AddWithValue("?", order)
                cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.UpdateUserPasswordHistory", ex.Message, True)
            Throw
        Finally
            cmd.Dispose()
        End Try
    End Sub

    Public Sub UpdateUserAccount(user As UserInformation)
        Dim cmd = New OleDbCommand("UPDATE Users SET userid = ? WHERE Initials = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("?", If(user.UserID, String.Empty))
        cmd.Parameters.AddWithValue("?", If(user.Initials, String.Empty))
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.UpdateUserAccount", ex.Message, True)
            Throw
        Finally
            cmd.Dispose()
        End Try
    End Sub
#End Region

End Class
