Imports System.Data.OleDb
Imports System.IO
Imports System.Windows.Forms
Imports AbstractPlus.Entities
Imports XMLExchangePlus
Imports AbstractPlus.Utility.Utilities
Imports AbstractPlus.Logger

Partial Public Class DBManager

#Region "Member Data"

#End Region

#Region "Constructors"

#End Region

#Region "Methods"

    Public Sub DeleteAuditAbstract(AbsRefID As Long)

        'Delete rows from the audit tables based on given AbsRefID
        Dim cmdDelete As New OleDbCommand("DELETE FROM Audit WHERE AbsRefID = " & AbsRefID, _conAbsPlus)

        Try
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Audit_2 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Audit_3 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Audit_4 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Audit_5 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM AuditErrors WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM AuditErrors_2 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM AuditErrors_3 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM AuditErrors_4 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM AuditErrors_5 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM AuditorComments WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM AuditorComments_2 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM AuditorComments_3 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM AuditorComments_4 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM AuditorComments_5 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Classifications WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Classifications_2 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Classifications_3 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Classifications_4 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Classifications_5 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Discrepancys WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Discrepancys_2 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Discrepancys_3 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Discrepancys_4 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Discrepancys_5 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Reconcile_Comments WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Reconcile_Comments_2 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Reconcile_Comments_3 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Reconcile_Comments_4 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Reconcile_Comments_5 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Types WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Types_2 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Types_3 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Types_4 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

            cmdDelete.CommandText = String.Format("DELETE FROM Types_5 WHERE AbsRefID = {0}", AbsRefID)
            cmdDelete.ExecuteNonQuery()

        Catch exc As Exception
            Throw exc
        Finally
            cmdDelete.Dispose()
        End Try

    End Sub

    Public Function GetCountyKeys(State As String) As DataTable
        Dim cmd As New OleDbCommand("SELECT CountyNum as CODE,CountyName as DESCRIPTION FROM CountyTab WHERE CountyState = ? ORDER BY CountyName", _conMaster)
        cmd.Parameters.AddWithValue("@State", If(State, String.Empty))
        Dim dt As New DataTable
        Dim adctr As New OleDbDataAdapter(cmd)
        Try
            adctr.Fill(dt)
            Return dt

        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
            adctr.Dispose()
            cmd.Dispose()
        End Try
    End Function

    Public Function GetCountyKeys(State As String, MatchString As String) As DataTable

        'Bug 3657 - Lookup widget is retrieving data very slowly
        Dim cmd As OleDbCommand
        Dim dt As New DataTable

        If MatchString <> String.Empty Then
            cmd = New OleDbCommand("SELECT CountyNum as CODE, CountyName as DESCRIPTION FROM CountyTab WHERE CountyState = ? AND (CountyName like ? OR CountyNum like ?) ORDER BY CountyName", _conMaster)
            cmd.Parameters.AddWithValue("@State", If(State, String.Empty))
            cmd.Parameters.AddWithValue("@CountyName", "%" & MatchString & "%")
            cmd.Parameters.AddWithValue("@CountyNum", MatchString & "%")
        Else
            cmd = New OleDbCommand("SELECT CountyNum as CODE, CountyName as DESCRIPTION FROM CountyTab WHERE CountyState = ? ORDER BY CountyName", _conMaster)
            cmd.Parameters.AddWithValue("@State", If(State, String.Empty))
        End If

        Dim adctr As New OleDbDataAdapter(cmd)
        Try
            adctr.Fill(dt)

            If dt.Rows.Count = 0 Then
                dt = GetCountyKeys(State)
            End If

            Return dt

        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
            adctr.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Method used to get Physical Sites Keys from the RPSites table when the MatchString parameter is Blank and
    ''' the information entered is equal to, start with, contains, end with the MatchString parameter text when
    ''' the MatchString parameters contains other characters.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 7/20/2006	Created
    ''' </history>
    Public Function GetPSiteKeys(MatchString As String) As DataTable

        Dim cmd As OleDbCommand
        Dim MatchStringSql As String = String.Empty
        Dim dt As New DataTable

        If MatchString = String.Empty Then
            cmd = New OleDbCommand(String.Format("SELECT value as CODE, {0} as DESCRIPTION FROM RPSites ORDER BY {0}", My.Resources.LabelField), _conMaster)
        Else
            Dim MsArray As Object = MatchString.Trim.Split(" "c)
            Dim MatchValues As New List(Of String)
            For ix As Integer = 0 To UBound(MsArray)
                If ix = 0 Then
                    MatchStringSql = String.Format("(value like ? or {0} like ?)", My.Resources.LabelField)
                Else
                    MatchStringSql = String.Format("{0} AND (value like ? or {1} like ?)", MatchStringSql, My.Resources.LabelField)
                End If
                MatchValues.Add(MsArray(ix) & "%")
                MatchValues.Add("%" & MsArray(ix) & "%")
            Next
            cmd = New OleDbCommand(String.Format("SELECT value as CODE, {0} as DESCRIPTION FROM RPSites WHERE {1} ORDER BY {0}", My.Resources.LabelField, MatchStringSql), _conMaster)
            For Each MatchValue As String In MatchValues
                cmd.Parameters.AddWithValue("@Match" & cmd.Parameters.Count, MatchValue)
            Next
        End If

        Dim adctr As New OleDbDataAdapter(cmd)
        Try
            adctr.Fill(dt)
            Return dt
        Catch ex As Exception
            Throw
        Finally
            dt.Dispose()
            adctr.Dispose()
            cmd.Dispose()
        End Try
    End Function

    Public Function GetHistTypeICDO2Keys(MatchString As String) As DataTable
        Dim cmd As OleDbCommand
        Dim MatchStringSql As String = String.Empty
        Dim dt As New DataTable

        If MatchString = String.Empty Then
            cmd = New OleDbCommand(String.Format("SELECT value + '/' + strHistologyBehaviour as CODE, {0} as DESCRIPTION FROM Histology2 ORDER BY {0}", My.Resources.LabelField), _conMaster)
        Else
            Dim MsArray As Object = MatchString.Trim.Split(" "c)
            Dim MatchValues As New List(Of String)
            For ix As Integer = 0 To UBound(MsArray)
                If ix = 0 Then
                    MatchStringSql = String.Format("WHERE (value like ? or {0} like ?)", My.Resources.LabelField)
                Else
                    MatchStringSql = String.Format("{0} AND (value like ? or {1} like ?)", MatchStringSql, My.Resources.LabelField)
                End If
                MatchValues.Add(MsArray(ix) & "%")
                MatchValues.Add("%" & MsArray(ix) & "%")
            Next
            cmd = New OleDbCommand(String.Format("SELECT value + '/' + strHistologyBehaviour as CODE, {0} as DESCRIPTION FROM Histology2 {1} ORDER BY {0}", My.Resources.LabelField, MatchStringSql), _conMaster)
            For Each MatchValue As String In MatchValues
                cmd.Parameters.AddWithValue("@Match" & cmd.Parameters.Count, MatchValue)
            Next
        End If

        Dim adctr As New OleDbDataAdapter(cmd)
        Try
            If _conMaster.State = ConnectionState.Closed Then
                _conMaster.Open()
            End If
            adctr.Fill(dt)
            Return dt
        Catch ex As Exception
            Log.Write("Problem occurred in GetHistTypeICDO2Keys", ex.Message, True)
            Throw
        Finally
            dt.Dispose()
            adctr.Dispose()
            cmd.Dispose()
        End Try
    End Function

    Public Function GetHistTypeICDO3Keys(MatchString As String, Optional StartWith As Boolean = False) As DataTable
        Dim cmd As OleDbCommand
        Dim MatchStringSql As String = String.Empty
        Dim dt As New DataTable

        If MatchString = String.Empty Then
            cmd = New OleDbCommand(String.Format("SELECT value + '/' + strHistologyBehaviour as CODE , {0} as DESCRIPTION FROM Histology3 ORDER BY {0}", My.Resources.LabelField), _conMaster)
        ElseIf Not StartWith Then
            Dim MsArray As Object = MatchString.Trim().Split(" "c)
            Dim MatchValues As New List(Of String)
            For i As Integer = 0 To UBound(MsArray)
                If i = 0 Then
                    MatchStringSql = String.Format("WHERE (value like ? or {0} like ?)", My.Resources.LabelField)
                Else
                    MatchStringSql = String.Format("{0} AND (value like ? or {1} like ?)", MatchStringSql, My.Resources.LabelField)
                End If
                MatchValues.Add(MsArray(i) & "%")
                MatchValues.Add("%" & MsArray(i) & "%")
            Next
            cmd = New OleDbCommand(String.Format("SELECT value + '/' + strHistologyBehaviour as CODE, {0} as DESCRIPTION FROM Histology3 {1} ORDER BY {0}", My.Resources.LabelField, MatchStringSql), _conMaster)
            For Each MatchValue As String In MatchValues
                cmd.Parameters.AddWithValue("@Match" & cmd.Parameters.Count, MatchValue)
            Next
        Else
            MatchStringSql = String.Format("WHERE value like ? or {0} like ?", My.Resources.LabelField)
            cmd = New OleDbCommand(String.Format("SELECT value + '/' + strHistologyBehaviour as CODE, {0} as DESCRIPTION FROM Histology3 {1} ORDER BY {0}", My.Resources.LabelField, MatchStringSql), _conMaster)
            cmd.Parameters.AddWithValue("@Value", Trim(MatchString) & "%")
            cmd.Parameters.AddWithValue("@Label", Trim(MatchString) & "%")
        End If

        Dim adctr As New OleDbDataAdapter(cmd)
        Try
            adctr.Fill(dt)
            Return dt
        Catch ex As Exception
            Log.Write("Problem occurred in GetHistTypeICDO3Keys", ex.Message, True)
            Throw
        Finally
            dt.Dispose()
            adctr.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Method used to get ICDO2 lookup data with codes specifically defined by the RANGE parameter, which contains either text 
    ''' specifically documented in the property rule XML files or an empty string.
    ''' </summary>
    ''' <param name="Range"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 7/21/2006	Created
    ''' </history>
    Public Function GetHistTypeICDO2LookupRange(Range As String) As DataTable

        Dim cmd As New OleDbCommand
        Dim adctr As New OleDbDataAdapter(cmd)
        Dim dt As New DataTable
        Dim SqlStr As String

        cmd.Connection = _conMaster

        If Range <> String.Empty Then
            SqlStr = String.Format("SELECT value as CODE, {0} as DESCRIPTION FROM Histology2 WHERE id in ({1}) ORDER BY {0}", My.Resources.LabelField, Range)
        Else
            SqlStr = String.Format("SELECT value as CODE, {0} as DESCRIPTION FROM Histology2", My.Resources.LabelField)
        End If

        'Change just CommandText
        cmd.CommandText = SqlStr
        Try
            adctr.Fill(dt)
            Return dt
        Catch exc As Exception

            Log.Write("Problem occurred in GetHistTypeICDO2LookupRange", exc.Message, True)
            Throw
        Finally
            dt.Dispose()
            adctr.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' method used to grab doctor information from the database.
    ''' </summary>
    ''' <param name="Table">
    ''' DoctorQuery string from config file.
    ''' </param>
    ''' <param name="Search">
    ''' the sql strings used based the strings passed from the config files.
    ''' </param>
    ''' <param name="Type">
    ''' the search type ID, Name, Both.
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 7/21/2006	Created
    ''' 2012/02/14  Checkpoint 50 changes
    ''' </history>
    Public Function GetDoctorsRecords(Table As String, Search As String, Type As String) As DataTable

        Dim cmd As New OleDbCommand
        Dim adctr As New OleDbDataAdapter(cmd)
        Dim dt As New DataTable
        Dim SqlStr As String

        cmd.Connection = _conCustom

        If App.DBType = My.Resources.DBTypeAccess Then
            SqlStr = String.Format("SELECT DoctorQuery.DOCID, IIF(ISNULL(Trim([Lastname]) + ', ' + Trim([Firstname])), Trim(ADDRESSNAME), Trim([Lastname]) + ', ' + Trim([Firstname])) AS Name, IIF(ISNULL(Trim(ADDRESS1)), '', Trim(ADDRESS1)) + ', ' + IIF(ISNULL(Trim(ADDRESS2)), '', Trim(ADDRESS2)) + ' ' + IIF(ISNULL(Trim(CITY)), '', Trim(CITY)) + ', ' + IIF(ISNULL(Trim(STATE)), '', Trim(STATE)) +' ' + IIF(ISNULL(Trim(ZIPCODE)), '', Trim(ZIPCODE)) as Address, Specialty, NPICode FROM {0}", Table)
        Else
            SqlStr = String.Format("SELECT DoctorQuery.DOCID, (RTrim([lastname]) + ', ' + RTrim([firstname])) AS name, (ISNULL(RTrim(address1), '') + ', ' + ISNULL(RTrim(address2), '') + ' ' + ISNULL(RTrim(city), '') + ', ' + ISNULL(RTrim(state), '') + ' ' + ISNULL(RTrim(zipcode), '')) as address, Specialty, NPICode FROM {0}", Table)
        End If

        'Bug 3298 - Added check to see if doctor like clause is available
        Select Case Type
            Case "ID", "Name", "Both"
                SqlStr = String.Format("{0}{1} ORDER BY lastname, firstname", SqlStr, Search)

            Case Else
                SqlStr = String.Format("{0} ORDER BY lastname, firstname", SqlStr)
        End Select

        'Change just CommandText
        cmd.CommandText = SqlStr

        Try
            adctr.Fill(dt)
            Return dt
        Catch exc As Exception
            Log.Write("Problem occurred in GetDoctorsRecords", exc.Message, True)
            Throw
        Finally
            dt.Dispose()
            adctr.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' method used to return all doctor records from the database.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 7/21/2006	Created
    ''' </history>
    Public Function ReadDoctorsRecords() As DataTable

        Dim cmd As New OleDbCommand("SELECT DOCID, LASTNAME, FIRSTNAME, ADDRESS1, ADDRESS2, ADDRESSNAME, CITY, STATE, ZIPCODE, PHONE, SPECIALTY, PRACTICE, PATHLOC, SUPRESSLET, NPICode FROM DoctorQuery ORDER BY LASTNAME, FIRSTNAME", _conCustom)
        Dim adctr As New OleDbDataAdapter(cmd)
        Dim dt As New DataTable
        Try
            adctr.Fill(dt)
            Return dt
        Catch exc As Exception
            Log.Write("Problem occurred in ReadDoctorsRecords", exc.Message, True)
            Throw
        Finally
            dt.Dispose()
            adctr.Dispose()
            cmd.Dispose()
        End Try
    End Function

    Public Function ReadHospitalRecords() As DataTable

        Dim cmd As New OleDbCommand(String.Format("SELECT [Value], [{0}], ContactName, Phone, NPICode FROM HospCodes ORDER BY [Value], [{0}]", My.Resources.LabelField), _conCustom)
        Dim adctr As New OleDbDataAdapter(cmd)
        Dim dt As New DataTable
        Try
            adctr.Fill(dt)
            Return dt
        Catch exc As Exception
            Log.Write("Problem occurred in ReadHospitalRecords", exc.Message, True)
            Throw
        Finally
            dt.Dispose()
            adctr.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' method used to add a new user to the absPlus database.
    ''' </summary>
    ''' <param name="User"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 7/20/2006	Created
    ''' </history>
    Public Function AddUser(User As UserInformation) As Boolean

        Dim cmd As New OleDbCommand("SELECT COUNT(*) FROM Users WHERE UserID = ? or Initials = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@UserID", If(User.UserID, String.Empty))
        cmd.Parameters.AddWithValue("@Initials", If(User.Initials, String.Empty))
        Try
            'Bug 3784 - Make sure users cannot create accounts that have the same userID or initials
            If cmd.ExecuteScalar > 0 Then
                MessageBox.Show(My.Resources.DupUserID, My.Resources.AddUserTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            Else
                cmd.Parameters.Clear()
                cmd.CommandText = "INSERT INTO Users (Name, [Password], UserID, Initials, Salt, PasswordReset, ForceSetChallenge) VALUES (?, ?, ?, ?, ?, ?, ?)"
                cmd.Parameters.AddWithValue("@Name", If(User.Name, String.Empty))
                cmd.Parameters.AddWithValue("@Password", If(User.Password, String.Empty))
                cmd.Parameters.AddWithValue("@UserID", If(User.UserID, String.Empty))
                cmd.Parameters.AddWithValue("@Initials", If(User.Initials, String.Empty))
                cmd.Parameters.AddWithValue("@Salt", If(User.Salt, String.Empty))
                cmd.Parameters.AddWithValue("@PasswordReset", If(CStr(User.PasswordExpires), String.Empty))

                'Bug 3868 - Updated to change challenge question expiration
                If User.ForceSetChallengeQuestions Then
                    cmd.Parameters.AddWithValue("@ForceSetChallenge", True)
                Else
                    cmd.Parameters.AddWithValue("@ForceSetChallenge", False)
                End If


                cmd.ExecuteNonQuery()
                Return True
            End If
        Catch exc As Exception
            Log.Write("Problem occurred in AddUser", exc.Message, True)
            Throw
        Finally
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' method used to update an existing user information in the database.
    ''' </summary>
    ''' <param name="user"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 7/20/2006	Created
    ''' 2011/02/06  Added salt to the field list.
    ''' 2012/11/15  Bug 2981 - Added ForceSetChallenge field.
    ''' </history>
    Public Sub UpdateUser(user As UserInformation)

        Dim cmd As New OleDbCommand("SELECT COUNT(*) FROM Users WHERE UserID = ? or Initials = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@UserID", If(user.UserID, String.Empty))
        cmd.Parameters.AddWithValue("@Initials", If(user.Initials, String.Empty))

        Try
            '11/29/2010 - Bug 3256.  This is the reason for the security
            'flag, people could touch other peoples accounts during class.
            If cmd.ExecuteScalar() > 0 Then
                With user
                    cmd.Parameters.Clear()
                    cmd.CommandText = "UPDATE Users SET [password] = ?, name = ?, Initials = ?, Salt = ?, PasswordReset = ?, ForceSetChallenge = ? WHERE UserID = ?"
                    cmd.Parameters.AddWithValue("@Password", If(.Password, String.Empty))
                    cmd.Parameters.AddWithValue("@Name", If(.Name, String.Empty))
                    cmd.Parameters.AddWithValue("@Initials", If(.Initials, String.Empty))
                    cmd.Parameters.AddWithValue("@Salt", If(.Salt, String.Empty))
                    cmd.Parameters.AddWithValue("@PasswordReset", If(CStr(.PasswordExpires), String.Empty))
                    'Bug 3868 - Updated to change challenge question expiration
                    If user.ForceSetChallengeQuestions Then
                        cmd.Parameters.AddWithValue("@ForceSetChallenge", True)
                    Else
                        cmd.Parameters.AddWithValue("@ForceSetChallenge", False)
                    End If
                    cmd.Parameters.AddWithValue("@UserID", If(.UserID, String.Empty))
                    cmd.ExecuteNonQuery()
                End With
            End If

        Catch exc As Exception
            Log.Write("Problem occurred in UpdateUser", exc.Message, True)
            Throw
        Finally
            cmd.Dispose()
        End Try
    End Sub

    Public Sub UpdateUserPasswordHistory(UserID As String, password As String, PswdCount As Integer)
        Dim Order As Integer

        Dim cmd As New OleDbCommand("INSERT INTO PasswordHistory (Passwordx, UserID) values( ?, ?)", _conAbsPlus)
        cmd.Parameters.AddWithValue("@Passwordx", If(password, String.Empty))
        cmd.Parameters.AddWithValue("@UserID", If(UserID, String.Empty))

        Try
            cmd.ExecuteNonQuery()

            cmd.Parameters.Clear()
            cmd.CommandText = "SELECT COUNT(*) FROM PasswordHistory WHERE UserID = ?"
            cmd.Parameters.AddWithValue("@UserID", If(UserID, String.Empty))
            If cmd.ExecuteScalar() > PswdCount Then
                cmd.CommandText = "SELECT MIN([Order]) FROM PasswordHistory WHERE UserID = ?"
                Order = cmd.ExecuteScalar()
                cmd.CommandText = "DELETE FROM PasswordHistory WHERE UserID = ? AND [Order] = ?"
                cmd.Parameters.AddWithValue("@Order", Order)
                cmd.ExecuteNonQuery()
            End If

        Catch exc As Exception
            Log.Write("Problem occurred in UpdateUserPasswordHistory", exc.Message, True)
            Throw
        Finally
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' method used to update an existing user account information.
    ''' </summary>
    ''' <param name="user"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 7/20/2006	Created
    ''' </history>
    Public Sub UpdateUserAccount(user As UserInformation)

        Dim cmd As New OleDbCommand("UPDATE Users SET userid = ? WHERE Initials = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@UserID", If(user.UserID, String.Empty))
        cmd.Parameters.AddWithValue("@Initials", If(user.Initials, String.Empty))

        Try
            cmd.ExecuteNonQuery()

        Catch exc As Exception
            Log.Write("Problem occurred in UpdateUserAccount", exc.Message, True)
            Throw
        Finally
            cmd.Dispose()
        End Try
    End Sub

#End Region

End Class
