Imports System.Data.OleDb
Imports AbstractPlus.Entities
Imports AbstractPlus.InterOp
Imports AbstractPlus.Utility
Imports AbstractPlus.Logger

Partial Public Class DBManager

#Region " Constants "

    Private Const DATE_FORMAT As String = "D"
    Private Const PAD_SPACES_FORMAT As String = "R"
    Private Const PAD_ZEROS_FORMAT As String = "Y"
    Private Const BLANK_VALUE_FORMAT As String = "B"
    Private Const VAL_PRE_CS_YEAR As Integer = 2004
    Private Const VAL_CS_UNKNOW_YEAR As Integer = 9999
    Private Const VAL_CS_NOT_APPLICABLE As Integer = 8888
    Private Const STR_Registry_ID As String = "RegistryID"

    'Ticket #1241
    Private Const STR_Rep_Hosp As String = "RepHosp"

#End Region


#Region "Private members"
    Private DBDisplayHandler As DisplayHandler
    Private sLanguage As String

    Private pApp As ApplicationSetting

    Private _conAbsPlus As OleDbConnection
    Private _conCustom As OleDbConnection
    Private _conMaster As OleDbConnection


#End Region


    ''' <summary>
    ''' Class constructor which takes all required connection objects.
    ''' </summary>
    ''' <param name="conLocal">The Registry connection</param>
    ''' <param name="conCustom">The Custom Table connection</param>
    ''' <param name="conMaster">The Master tables connection</param>
    ''' <remarks></remarks>
    Public Sub New(conLocal As OleDbConnection, conCustom As OleDbConnection, conMaster As OleDbConnection)
        _conAbsPlus = conLocal
        _conCustom = conCustom
        _conMaster = conMaster
    End Sub

#Region "Properties"

    Public Property pDBDisplayHandler() As DisplayHandler
        Get
            Return DBDisplayHandler
        End Get
        Set(ByVal value As DisplayHandler)
            DBDisplayHandler = value
        End Set
    End Property

    Public Property App() As ApplicationSetting

        Get
            Return pApp
        End Get
        Set(ByVal value As ApplicationSetting)
            pApp = value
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

#End Region

#Region "Card Login and Setup"

    ''' <summary>
    ''' Reads the database version information.
    ''' </summary>
    ''' <returns>A data set containing the database version information.</returns>
    ''' <remarks></remarks>
    Public Function ReadDatabaseVersions() As DataSet
        Dim ds As New DataSet
        Dim dt As New DataTable
        Dim cmd As New OleDbCommand("SELECT * FROM Database_Version", _conMaster)
        Dim adp As New OleDbDataAdapter(cmd)

        Try
            ' Read Current Info
            adp.Fill(dt)
            ds.Tables.Add(dt)
            Return ds

        Catch ex As Exception
            Log.Write("Problem occurred in ReadDatabaseVersions", ex.Message, True)
            Throw ex

        Finally
            ds.Dispose()
            adp.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Updates the database version information.
    ''' </summary>
    ''' <param name="bsuppress">Indicates if the card should be suppressed or not.</param>
    ''' <remarks></remarks>
    Public Sub UpdateDatabaseVersions(ByVal bsuppress As Boolean)
        Dim cmd As New OleDbCommand
        cmd.Connection = _conCustom

        Try

            If bsuppress Then
                cmd.CommandText = "UPDATE Database_Version SET SuppressInit = " & 1
            Else
                cmd.CommandText = "UPDATE Database_Version SET SuppressInit = " & 0
            End If

            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Log.Write("Problem occurred in UpdateDatabaseVersions", ex.Message, True)
            Throw ex

        Finally
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the one and only record from DBOption.
    ''' </summary>
    ''' <returns>A data table containing the record from DBOption.</returns>
    ''' <remarks></remarks>
    Public Function ReadDBOptions() As DataTable
        Dim dt As New DataTable
        Dim cmd As New OleDbCommand("SELECT * FROM DBOption", _conCustom)
        Dim adp As New OleDbDataAdapter(cmd)

        Try
            ' Read Current Info
            adp.Fill(dt)
            Return dt

        Catch ex As Exception
            Log.Write("Problem occurred in ReadDBOptions", ex.Message, True)
            Throw ex

        Finally
            dt.Dispose()
            adp.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads the admin password from DBOption to log in.
    ''' </summary>
    ''' <returns>A Datatable containing the admin password.</returns>
    ''' <remarks></remarks>
    Public Function LogInAdmin() As DataTable
        Dim cmd As New OleDbCommand("SELECT AdminPassword FROM DBOption", _conCustom)
        Dim dt As New DataTable
        Dim adp As New OleDbDataAdapter(cmd)

        Try
            ' Read Current Info
            adp.Fill(dt)
            Return dt

        Catch ex As Exception
            Log.Write("Problem occurred in LogInAdmin", ex.Message, True)
            Throw ex

        Finally
            dt.Dispose()
            adp.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads the auditor password from DBOption to log in.
    ''' </summary>
    ''' <returns>A Datatable containing the auditor password.</returns>
    ''' <remarks></remarks>
    Public Function LogInAuditor() As DataTable
        Dim cmd As New OleDbCommand("SELECT AuditorPassword FROM DBOption", _conCustom)
        Dim dt As New DataTable
        Dim adp As New OleDbDataAdapter(cmd)

        Try
            ' Read Current Info
            adp.Fill(dt)
            Return dt

        Catch ex As Exception
            Log.Write("Problem occurred in LogInAuditor", ex.Message, True)
            Throw ex

        Finally
            dt.Dispose()
            adp.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Updates the admin password in custom.mdb.
    ''' </summary>
    ''' <param name="Password">The new admin password.</param>
    ''' <remarks></remarks>
    Public Sub UpdateAdmin(ByVal Password As String)
        Dim cmd As New OleDbCommand("UPDATE DBOption SET AdminPassword = ?", _conCustom)
        cmd.Parameters.AddWithValue("@AdminPassword", If(Password, String.Empty))

        Try
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Log.Write("Problem occurred in UpdateAdmin", ex.Message, True)
            Throw ex

        Finally
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Updates the auditor password in custom.mdb.
    ''' </summary>
    ''' <param name="Password">The new auditor password.</param>
    ''' <remarks></remarks>
    Public Sub UpdateAuditor(ByVal Password As String)
        Dim cmd As New OleDbCommand("UPDATE DBOption SET AuditorPassword = ?", _conCustom)
        cmd.Parameters.AddWithValue("@AuditorPassword", If(Password, String.Empty))

        Try
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            Log.Write("Problem occurred in UpdateAuditor", ex.Message, True)
            Throw ex

        Finally
            cmd.Dispose()
        End Try
    End Sub

#End Region

#Region "User Setup"

    ''' <summary>
    ''' Reads the information for a given user and returns true if able to find the user specified.
    ''' </summary>
    ''' <param name="UserName">The user name of a specific user.</param>
    ''' <returns>A UserInformation Object.</returns>
    ''' <remarks></remarks>
    Public Function LogInUser(ByVal UserName As String) As UserInformation
        Dim cmd As New OleDbCommand("SELECT * FROM Users WHERE UserId = ?", _conAbsPlus)
        cmd.Parameters.AddWithValue("@UserId", If(UserName, String.Empty))
        Dim result As New UserInformation
        Dim rdr As OleDbDataReader = cmd.ExecuteReader()

        Try
            If rdr.Read Then
                result.Initials = CType(IIf(IsDBNull(rdr.Item("Initials")), String.Empty, rdr.Item("Initials")), String)
                result.UserID = CType(IIf(IsDBNull(rdr.Item("UserID")), String.Empty, rdr.Item("UserID")), String)
                result.Password = CType(IIf(IsDBNull(rdr.Item("Password")), String.Empty, rdr.Item("Password")), String)
                result.Name = CType(IIf(IsDBNull(rdr.Item("Name")), String.Empty, rdr.Item("Name")), String)
                result.Salt = CType(IIf(IsDBNull(rdr.Item("Salt")), String.Empty, rdr.Item("Salt")), String)
                result.PasswordExpires = CDate(IIf(IsDBNull(rdr.Item("PasswordReset")), Date.MinValue, rdr.Item("PasswordReset")))
                result.ForceSetChallengeQuestions = CBool(IIf(IsDBNull(rdr.Item("ForceSetChallenge")), False, rdr.Item("ForceSetChallenge")))

                rdr.Close()

                Return result

            Else
                Return Nothing
            End If

        Catch ex As Exception
            Log.Write("Problem occurred in LogInUser", ex.Message, True)
            Throw ex

        Finally
            rdr.Close()
            cmd.Dispose()
        End Try
    End Function

#End Region

#Region "Message Table Maintenance"

    ''' <summary>
    ''' Reads the messages for a given field.
    ''' </summary>
    ''' <param name="MsgID">An integer representing the field to read.</param>
    ''' <returns>An OleDbDataReader containing the field messages.</returns>
    ''' <remarks>New field messages can be added for future versions.</remarks>
    Public Function GetFieldMessage(ByVal MsgID As Integer) As OleDbDataReader
        Dim rdr As OleDbDataReader
        Dim cmd As New OleDbCommand

        Try
            cmd.Connection = _conMaster
            cmd.CommandText = String.Format("SELECT * FROM Fieldmessages WHERE NAACCR_ITEM_NO = {0}", MsgID)
            rdr = cmd.ExecuteReader

            Return rdr
            'Using given connection to mdb file not able to use rdr.close it gives error 

        Catch ex As Exception
            Log.Write("Problem occurred in GetFieldMessage", ex.Message, True)
            Throw ex

        Finally
            cmd.Dispose()
        End Try
    End Function

#End Region

#Region "Table Maintenance"

    ''' <summary>
    ''' Gets the total number of records in the Abstracts table.
    ''' </summary>
    ''' <returns>An integer containing the number of abstracts.</returns>
    ''' <remarks></remarks>
    Public Function GetAbstractCount() As Integer
        Dim cmd As New OleDbCommand("SELECT COUNT(*) FROM Abstracts", _conAbsPlus)

        Try
            Return CInt(cmd.ExecuteScalar)

        Catch ex As Exception
            Log.Write("Problem occurred in GetAbstractCount", ex.Message, True)
            Throw ex

        Finally
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Gets the total number of abstracts currently flagged for audit.
    ''' </summary>
    ''' <returns>An integer containing flagged abstracts.</returns>
    ''' <remarks></remarks>
    Public Function GetAuditCount() As Integer
        Dim cmd As New OleDbCommand("SELECT COUNT(*) FROM Audit WHERE Completed IN ('1','3')", _conAbsPlus) '1 - Completed; 3 - Recompleted

        Try
            Return CInt(cmd.ExecuteScalar)

        Catch ex As Exception
            Log.Write("Problem occurred in GetAuditCount", ex.Message, True)
            Throw ex

        Finally
            cmd.Dispose()
        End Try
    End Function

    'Ticket #1380
    Public Function GetAuditIncompleteCount() As Integer
        Dim cmd As New OleDbCommand("SELECT COUNT(*) FROM Audit WHERE Audit.Completed IN ('0','2')", _conAbsPlus) '0 - Incomplete; 2 - Recomplete
        Dim count As Integer = 0

        Try
            count = CInt(cmd.ExecuteScalar)
            cmd.CommandText = "SELECT COUNT(*) FROM Abstracts WHERE Abstracts.Completed IN ('0','2')"
            count += CInt(cmd.ExecuteScalar)

            Return count

        Catch ex As Exception
            Log.Write("Problem occurred in GetAuditIncompleteCount", ex.Message, True)
            Throw ex

        Finally
            cmd.Dispose()
        End Try
    End Function
    'End ticket #1380


    ''' <summary>
    ''' Gets the lowest date should be pre 2004, hence failing this condition will be overwritten with the value defaulted in LocalReg.FirstContactYear
    ''' </summary>
    ''' <returns>Returns Minimum value of Date1stCont</returns>
    ''' <remarks></remarks>
    Public Function GetLowestDate1stCont() As DataTable
        Dim dt As New DataTable
        Dim cmd As New OleDbCommand("SELECT MIN(Date1stCont) as Lowest FROM Abstracts", _conAbsPlus)
        Dim adp As New OleDbDataAdapter(cmd)

        Try
            ' Read Current Info
            adp.Fill(dt)
            Return dt

        Catch ex As Exception
            Log.Write("Problem occurred in GetLowestDate1stCont", ex.Message, True)
            Throw ex

        Finally
            dt.Dispose()
            adp.Dispose()
            cmd.Dispose()
        End Try
    End Function

#End Region

#Region "Export"
    Public Function ReadAbstractsForExport(ByVal sWhere As String, Optional ByVal sOrderBy As String = "") As DataTable
        Dim dt As New DataTable
        Dim cmd As New OleDbCommand
        cmd.Connection = _conAbsPlus
        Dim adp As New OleDbDataAdapter(cmd)

        If sOrderBy <> String.Empty And sWhere <> String.Empty Then
            cmd.CommandText = String.Format("SELECT Abstracts.AbsRefID FROM Abstracts, Abstracts_2, Abstracts_3,Abstracts_4, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID AND {0} ORDER BY {1}", sWhere, sOrderBy)
        ElseIf sOrderBy <> String.Empty And sWhere = String.Empty Then
            cmd.CommandText = String.Format("SELECT Abstracts.AbsRefID FROM Abstracts, Abstracts_2, Abstracts_3,Abstracts_4, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID ORDER BY {0}", sOrderBy)
        ElseIf sWhere <> String.Empty And sOrderBy = String.Empty Then
            cmd.CommandText = String.Format("SELECT Abstracts.AbsRefID FROM Abstracts, Abstracts_2, Abstracts_3,Abstracts_4, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID AND {0}", sWhere)
        Else
            cmd.CommandText = "SELECT Abstracts.AbsRefID FROM Abstracts"
        End If

        Try
            adp.Fill(dt)
            Return dt

        Catch ex As Exception
            Log.Write("Problem occurred in ReadAbstractsForExport", ex.Message, True)
            Throw ex

        Finally
            dt.Dispose()
            adp.Dispose()
            cmd.Dispose()
        End Try
    End Function

    Public Function GetAbstractsForExportPreview(ByVal sWhere As String, ByVal AbsRefIDs As String, Optional ByVal sOrderBy As String = "", Optional bFields As Boolean = False) As DataTable
        Dim dt As New DataTable
        Dim cmd As New OleDbCommand
        cmd.Connection = _conAbsPlus
        Dim adp As New OleDbDataAdapter(cmd)
        'Reformat: font color red:(DateX = # & FirstContact & #) Fails for test[65] version 12158. added single quote to surround the date itself and it works
        If sWhere <> "" Then sWhere.Replace("''", "'")

        Dim sSQL As String
        If App.DBType = My.Resources.DBTypeAccess Then
            sSQL = "SELECT Abstracts.AbsRefID, Abstractor, RepHosp, AccNumHosp, SeqNumHosp, NameX, mid(DxDate,1,4) + '/' + mid(DxDate,5,2) + '/' + mid(DxDate, 7,2) as DxDate, mid(Date1stCont,1,4) + '/' + mid(Date1stCont,5,2) + '/' + mid(Date1stCont, 7,2) as Date1stCont, Format(DateCreated, ""YYYY/MM/DD"") as DateCreated, mid(DtCaseComp,1,4) + '/' + mid(DtCaseComp,5,2) + '/' + mid(DtCaseComp, 7,2) as DtCaseComp, Format(DateOffLoaded, ""YYYY/MM/DD"") as DateOffLoaded, PSite FROM Abstracts"
        Else
            sSQL = "SELECT Abstracts.AbsRefID, Abstractor, RepHosp, AccNumHosp, SeqNumHosp, NameX, DxDate, Date1stCont, DateCreated, DtCaseComp, DateOffLoaded, PSite FROM Abstracts"
        End If

        If bFields Then 'This flag is set True when user clicks the button "Apply Where Clause to other tables" and wants to see wide results that include the fields from other tables.
            If AbsRefIDs.Trim <> String.Empty Then
                sSQL = String.Format("{0}, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5 WHERE {1} AND Abstracts.AbsRefID in ({2})", sSQL, sWhere, AbsRefIDs)
            Else
                sSQL = String.Format("{0}, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5 WHERE {1}", sSQL, sWhere)
            End If

            If sOrderBy <> String.Empty Then sSQL = String.Format("{0} ORDER BY {1}", sSQL, sOrderBy)

        ElseIf sOrderBy <> String.Empty And sWhere <> String.Empty Then
            sSQL = String.Format("{0}, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID AND {1}", sSQL, sWhere)
            If AbsRefIDs.Trim <> String.Empty Then
                sSQL = String.Format("{0} AND Abstracts.AbsRefID in ({1}) ORDER BY {2}", sSQL, AbsRefIDs, sOrderBy)
            Else
                sSQL = String.Format("{0} ORDER BY {1}", sSQL, sOrderBy)
            End If

        ElseIf sOrderBy <> String.Empty And sWhere = String.Empty Then
            If AbsRefIDs.Trim <> String.Empty Then
                sSQL = String.Format("{0} WHERE Abstracts.AbsRefID in ({1}) ORDER BY {2}", sSQL, AbsRefIDs, sOrderBy)
            Else
                sSQL = String.Format("{0} ORDER BY {1}", sSQL, sOrderBy)
            End If
        ElseIf sWhere <> String.Empty And sOrderBy = String.Empty Then
            If AbsRefIDs.Trim <> String.Empty Then
                sSQL = String.Format("{0} AND Abstracts.AbsRefID in ({1})", String.Format("{0}, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID AND {1}", sSQL, sWhere), AbsRefIDs)
            Else
                sSQL = String.Format("{0}, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID AND {1}", sSQL, sWhere)
            End If
        ElseIf AbsRefIDs.Trim <> String.Empty Then
            sSQL = String.Format("{0} WHERE Abstracts.AbsRefID in ({1})", sSQL, AbsRefIDs)
        End If
        cmd.CommandText = sSQL

        Try
            adp.Fill(dt)
            Return dt

        Catch ex As Exception
            Log.Write("Problem occurred in GetAbstractsForExportPreview", ex.Message, True)
            Throw ex

        Finally
            dt.Dispose()
            adp.Dispose()
            cmd.Dispose()
        End Try
    End Function


#End Region

End Class
