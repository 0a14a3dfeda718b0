Imports AbstractPlus.Entities
Imports AbstractPlus.Logger
Imports AbstractPlus.Utility
Imports System.Data.OleDb
Imports AbstractPlus.Interop
Imports AbstractPlus.InterOp.EDITS
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Partial Public Class DataManager
    ''' <summary>
    ''' Connection used for the Users, Abstracts and Audit queries. Nothing in these methods opens
    ''' it except GetAbstractsForExportPreview, so it is expected to be open already when the others
    ''' run.
    ''' </summary>
    Private _conAbsPlus As OleDbConnection
    ''' <summary>
    ''' Connection to the database holding the DBOption table, where the admin and auditor passwords
    ''' are read and written.
    ''' </summary>
    Private _conCustom As OleDbConnection
    ''' <summary>
    ''' Connection to the database holding the Fieldmessages table, used only by GetFieldMessage.
    ''' </summary>
    Private _conMaster As OleDbConnection

#Region "Log Ins"
    ''' <summary>
    ''' Returns the AdminPassword column of every DBOption row as a table, leaving the comparison to
    ''' the caller. Any database error is logged and then rethrown.
    ''' </summary>
    Public Function LogInAdmin() As DataTable
        Dim cmdAbsPlus As New OleDbCommand("SELECT AdminPassword FROM DBOption", _conCustom)
        Dim dtReturn As New DataTable
        Dim daAbsPlus As New OleDbDataAdapter(cmdAbsPlus)
        Try
            daAbsPlus.Fill(dtReturn)
            Return dtReturn
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.LogInAdmin", ex.Message, True)
            Throw ex
        Finally
            dtReturn.Dispose()
            daAbsPlus.Dispose()
            cmdAbsPlus.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Works like LogInAdmin but reads AuditorPassword, so both roles share the same single
    ''' DBOption source.
    ''' </summary>
    Public Function LogInAuditor() As DataTable
        Dim cmdAbsPlus As New OleDbCommand("SELECT AuditorPassword FROM DBOption", _conCustom)
        Dim dtReturn As New DataTable
        Dim daAbsPlus As New OleDbDataAdapter(cmdAbsPlus)
        Try
            daAbsPlus.Fill(dtReturn)
            Return dtReturn
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.LogInAuditor", ex.Message, True)
            Throw ex
        Finally
            dtReturn.Dispose()
            daAbsPlus.Dispose()
            cmdAbsPlus.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' The UPDATE has no WHERE clause, so the new password is written to every row in DBOption. A
    ''' Nothing password is stored as an empty string rather than a null, because of the
    ''' If(Password, String.Empty) fallback.
    ''' </summary>
    Public Sub UpdateAdmin(ByVal Password As String)
        Dim cmdAbsPlus As New OleDbCommand("UPDATE DBOption SET AdminPassword = ?", _conCustom)
        cmdAbsPlus.Parameters.AddWithValue("@Password", If(Password, String.Empty))
        Try
            cmdAbsPlus.ExecuteNonQuery()
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.UpdateAdmin", ex.Message, True)
            Throw ex
        Finally
            cmdAbsPlus.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors UpdateAdmin for the AuditorPassword column, with the same all-rows update and the
    ''' same Nothing-to-empty-string rule.
    ''' </summary>
    Public Sub UpdateAuditor(ByVal Password As String)
        Dim cmdAbsPlus As New OleDbCommand("UPDATE DBOption SET AuditorPassword = ?", _conCustom)
        cmdAbsPlus.Parameters.AddWithValue("@Password", If(Password, String.Empty))
        Try
            cmdAbsPlus.ExecuteNonQuery()
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.UpdateAuditor", ex.Message, True)
            Throw ex
        Finally
            cmdAbsPlus.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up one user by UserId through a positional ? parameter. It returns a filled
    ''' UserInformation for the first matching row, or Nothing when no row matches.
    ''' </summary>
    Public Function LogInUser(ByVal UserName As String) As UserInformation
        Dim cmdAbsPlus As New OleDbCommand("SELECT * FROM Users WHERE UserId = ?", _conAbsPlus)
        cmdAbsPlus.Parameters.AddWithValue("@UserId", If(UserName, String.Empty))
        Dim objUI As New UserInformation
        Dim drAbsPlus As OleDbDataReader = cmdAbsPlus.ExecuteReader()
        Try
            Log.Write("Trying to login", True, False)
            If drAbsPlus.Read() Then
                ' Each nullable column is mapped to a default instead of DBNull, so callers never
                ' see DBNull. Text columns become an empty string, a missing PasswordReset becomes
                ' Date.MinValue and a missing ForceSetChallenge becomes False.
                objUI.Initials = (IIf(IsDBNull(drAbsPlus("Initials")), String.Empty, drAbsPlus("Initials")))
                objUI.UserID = (IIf(IsDBNull(drAbsPlus("UserID")), String.Empty, drAbsPlus("UserID")))
                objUI.Password = (IIf(IsDBNull(drAbsPlus("Password")), String.Empty, drAbsPlus("Password")))
                objUI.Name = (IIf(IsDBNull(drAbsPlus("Name")), String.Empty, drAbsPlus("Name")))
                objUI.Salt = (IIf(IsDBNull(drAbsPlus("Salt")), String.Empty, drAbsPlus("Salt")))
                ' The expiry date comes from the PasswordReset column, not from a column named
                ' after the property.
                objUI.PasswordExpires = (IIf(IsDBNull(drAbsPlus("PasswordReset")), Date.MinValue, drAbsPlus("PasswordReset")))
                objUI.ForceSetChallengeQuestions = (IIf(IsDBNull(drAbsPlus("ForceSetChallenge")), False, drAbsPlus("ForceSetChallenge")))
                drAbsPlus.Close()
                Return objUI
            End If
            ' This path is reached only when Read finds no row for the given UserId.
            Return Nothing
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.LogInUser", ex.Message, True)
            Throw ex
        Finally
            drAbsPlus.Close()
            cmdAbsPlus.Dispose()
        End Try
    End Function
#End Region

#Region "Reports"
    ''' <summary>
    ''' Returns an open reader over the Fieldmessages rows for one item number. The caller owns that
    ''' reader and must close it, and the connection stays busy until it does.
    ''' </summary>
    Public Function GetFieldMessage(ByVal MsgID As Integer) As OleDbDataReader
        Dim cmdAbsPlus As New OleDbCommand
        Try
            cmdAbsPlus.Connection = _conMaster
            ' MsgID is an Integer, so formatting it into the SQL text can only ever produce a
            ' number. For example, 390 gives "WHERE NAACCR_ITEM_NO = 390".
            cmdAbsPlus.CommandText = String.Format("SELECT * FROM Fieldmessages WHERE NAACCR_ITEM_NO = {0}", MsgID)
            Return cmdAbsPlus.ExecuteReader
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetFieldMessage", ex.Message, True)
            Throw ex
        Finally
            cmdAbsPlus.Dispose()
        End Try
    End Function
#End Region

#Region "Abstracting Home"

    ''' <summary>
    ''' ExecuteScalar returns an Object, and it is converted implicitly to Integer on return.
    ''' </summary>
    Public Function GetAbstractCount() As Integer
        Dim cmdAbsPlus As New OleDbCommand("SELECT COUNT(*) FROM Abstracts", _conAbsPlus)
        Try
            Return cmdAbsPlus.ExecuteScalar()
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetAbstractCount", ex.Message, True)
            Throw ex
        Finally
            cmdAbsPlus.Dispose()
        End Try
    End Function
    Public Function GetAuditCount() As Integer
        ' Completed is compared as text, and only the codes '1' and '3' are counted here. The
        ' codes '0' and '2' are counted instead by GetAuditIncompleteCount.
        Dim cmdAbsPlus As New OleDbCommand("SELECT COUNT(*) FROM Audit WHERE Completed IN ('1','3')", _conAbsPlus)
        Try
            Return cmdAbsPlus.ExecuteScalar()
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetAuditCount", ex.Message, True)
            Throw ex
        Finally
            cmdAbsPlus.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Adds two counts over the '0'/'2' Completed codes: first from Audit, then from Abstracts. For
    ''' example, 4 matching audit rows and 6 matching abstracts return 10.
    ''' </summary>
    Public Function GetAuditIncompleteCount() As Integer
        Dim AbstractCount As Integer
        Dim cmdAbsPlus As New OleDbCommand("SELECT COUNT(*) FROM Audit WHERE Completed IN ('0','2')", _conAbsPlus)
        Try
            AbstractCount = cmdAbsPlus.ExecuteScalar()
            ' The same command object is reused by swapping only its text, which keeps the
            ' connection and the Finally disposal in one place.
            cmdAbsPlus.CommandText = "SELECT COUNT(*) FROM Abstracts WHERE Completed IN ('0','2')"
            AbstractCount += cmdAbsPlus.ExecuteScalar()
            Return AbstractCount
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetAuditIncompleteCount", ex.Message, True)
            Throw ex
        Finally
            cmdAbsPlus.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Returns a one-row table with a single column named Lowest. When Abstracts is empty, MIN
    ''' yields a null, so that cell holds DBNull.
    ''' </summary>
    Public Function GetLowestDate1stCont() As DataTable
        Dim dt As New DataTable
        Dim cmdAbsPlus As New OleDbCommand("SELECT MIN(Date1stCont) as Lowest FROM Abstracts", _conAbsPlus)
        Dim daAbsPlus As New OleDbDataAdapter(cmdAbsPlus)
        Try
            daAbsPlus.Fill(dt)
            Return dt
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetLowestDate1stCont", ex.Message, True)
            Throw ex
        Finally
            dt.Dispose()
            daAbsPlus.Dispose()
            cmdAbsPlus.Dispose()
        End Try
    End Function



    ''' <summary>
    ''' Builds the list of AbsRefIDs for an export. sWhere and sOrderBy are raw SQL fragments
    ''' spliced into the text, so they must be valid SQL that can use the table names shown. A
    ''' Nothing argument compares equal to String.Empty in Visual Basic, so it acts like an empty
    ''' one.
    ''' </summary>
    Public Function ReadAbstractsForExport(ByVal sWhere As String, Optional ByVal sOrderBy As String = "") As DataTable
        Dim dt As New DataTable
        Dim cmdAbsPlus As New OleDbCommand With {.Connection = _conAbsPlus}
        Dim daAbsPlus As New OleDbDataAdapter(cmdAbsPlus)

        ' When a filter or sort is given, Abstracts is joined to Abstracts_2 through Abstracts_5
        ' by equal AbsRefID. Only abstracts with a row in all five tables are returned, and the
        ' filter can use columns from any of them.
        If sOrderBy <> String.Empty And sWhere <> String.Empty Then
            cmdAbsPlus.CommandText = String.Format("SELECT Abstracts.AbsRefID FROM Abstracts, Abstracts_2, Abstracts_3,Abstracts_4, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID AND {0} ORDER BY {1}", sWhere, sOrderBy)

        ElseIf sOrderBy <> String.Empty And sWhere = String.Empty Then
            cmdAbsPlus.CommandText = String.Format("SELECT Abstracts.AbsRefID FROM Abstracts, Abstracts_2, Abstracts_3,Abstracts_4, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID ORDER BY {0}", sOrderBy)

        ElseIf sWhere <> String.Empty And sOrderBy = String.Empty Then
            cmdAbsPlus.CommandText = String.Format("SELECT Abstracts.AbsRefID FROM Abstracts, Abstracts_2, Abstracts_3,Abstracts_4, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID AND {0}", sWhere)
        Else
            ' With neither a filter nor a sort, only Abstracts is queried and no join is made.
            ' Rows missing from the other tables are therefore still listed.
            cmdAbsPlus.CommandText = "SELECT Abstracts.AbsRefID FROM Abstracts"
        End If
        Try
            ' The full query text is logged before it runs, and again on failure, so the exact SQL
            ' can be traced.
            Log.Write("AbstractPlus.DAL\DataManager.ReadAbstractsForExport", "Export Abstract Query:" & vbCrLf & cmdAbsPlus.CommandText, True)
            daAbsPlus.Fill(dt)
            Return dt
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.ReadAbstractsForExport" & vbCrLf & cmdAbsPlus.CommandText, ex.Message, True)
            Throw ex
        Finally
            dt.Dispose()
            daAbsPlus.Dispose()
            cmdAbsPlus.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Builds the preview grid for an export. AbsRefIDs is a comma-separated list placed inside IN
    ''' ( ... ), and sWhere and sOrderBy are raw SQL fragments. When all three are empty, every
    ''' Abstracts row is returned.
    ''' </summary>
    Public Function GetAbstractsForExportPreview(ByVal sWhere As String, ByVal AbsRefIDs As String, Optional ByVal sOrderBy As String = "", Optional ByVal bFields As Boolean = False) As DataTable
        Dim dt As New DataTable
        Dim cmdAbsPlus As New OleDbCommand
        Dim daAbsPlus As New OleDbDataAdapter(cmdAbsPlus)

        Try
            If Not String.IsNullOrEmpty(sWhere) Then
                sWhere.Replace("''", "'")
            End If


            Dim sSQL As String

            ' For Access, the eight-character date strings are cut with mid and joined with
            ' slashes, so "20190315" is shown as "2019/03/15". Other database types return the
            ' stored values unchanged.
            If App.DBType = My.Resources.DBTypeAccess Then
                sSQL = "SELECT Abstracts.AbsRefID, Abstractor, RepHosp, AccNumHosp, SeqNumHosp, NameX, PSite " &
                        ", mid(DxDate,1,4)        + '/' + mid(DxDate,5,2)        + '/' + mid(DxDate, 7,2) as DxDate " &
                        ", mid(Date1stCont,1,4)   + '/' + mid(Date1stCont,5,2)   + '/' + mid(Date1stCont, 7,2) as Date1stCont " &
                        ", mid(DateCreated,1,4)   + '/' + mid(DateCreated,5,2)   + '/' + mid(DateCreated, 7,2) as DateCreated " &
                        ", mid(DtCaseComp,1,4)    + '/' + mid(DtCaseComp,5,2)    + '/' + mid(DtCaseComp, 7,2)  as DtCaseComp " &
                        ", mid(DateOffLoaded,1,4) + '/' + mid(DateOffLoaded,5,2) + '/' + mid(DateOffLoaded, 7,2) as DateOffLoaded " &
                        " FROM Abstracts "
            Else
                sSQL = "SELECT Abstracts.AbsRefID, Abstractor, RepHosp, AccNumHosp, SeqNumHosp, NameX, DxDate, Date1stCont, DateCreated, DtCaseComp, DateOffLoaded, PSite FROM Abstracts"
            End If

            ' With bFields set, sWhere follows WHERE directly and no AbsRefID equalities are
            ' added. Any linking of the five tables must therefore be written inside sWhere
            ' itself.
            If bFields Then
                If AbsRefIDs.Trim <> String.Empty Then
                    sSQL = String.Format("{0}, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5 WHERE {1} AND Abstracts.AbsRefID in ({2})", sSQL, sWhere, AbsRefIDs)

                Else
                    sSQL = String.Format("{0}, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5 WHERE {1}", sSQL, sWhere)

                End If
                If sOrderBy <> String.Empty Then
                    sSQL = String.Format("{0} ORDER BY {1}", sSQL, sOrderBy)
                End If

            ElseIf sOrderBy <> String.Empty And sWhere <> String.Empty Then
                ' In this branch the join equalities are added first and sWhere is ANDed after
                ' them. The ID list and ORDER BY are appended last, because ORDER BY has to end
                ' the statement.
                sSQL = String.Format("{0}, Abstracts_2, Abstracts_3, Abstracts_4, Abstracts_5 WHERE Abstracts.AbsRefID = Abstracts_2.AbsRefID AND Abstracts.AbsRefID = Abstracts_3.AbsRefID AND Abstracts.AbsRefID = Abstracts_4.AbsRefID AND Abstracts.AbsRefID = Abstracts_5.AbsRefID AND {1}", sSQL, sWhere)
                If AbsRefIDs.Trim <> String.Empty Then
                    sSQL = String.Format("{0} AND Abstracts.AbsRefID in ({1}) ORDER BY {2}", sSQL, AbsRefIDs, sOrderBy)
                Else
                    sSQL = String.Format("{0} ORDER BY {1}", sSQL, sOrderBy)
                End If


            ElseIf sOrderBy <> String.Empty And sWhere = String.Empty Then
                ' With only a sort, there are no extra tables and no join. The ID list, when
                ' given, becomes the whole WHERE clause.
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
            ElseIf Not String.IsNullOrWhiteSpace(AbsRefIDs) Then
                ' This branch is reached only when both the filter and the sort are empty. The ID
                ' list alone then limits the rows, and IsNullOrWhiteSpace keeps a blank list from
                ' producing an empty IN ().
                sSQL = String.Format("{0} WHERE Abstracts.AbsRefID in ({1})", sSQL, AbsRefIDs)
            End If

            ' This is the only method shown that opens _conAbsPlus itself, and it does so only
            ' when the connection is not already open.
            If _conAbsPlus.State <> ConnectionState.Open Then _conAbsPlus.Open()
            cmdAbsPlus.Connection = _conAbsPlus
            cmdAbsPlus.CommandText = sSQL
            daAbsPlus.Fill(dt)
            Return dt
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetAbstractsForExportPreview", ex.Message, True)
            Throw ex
        Finally
            dt.Dispose()
            daAbsPlus.Dispose()
            cmdAbsPlus.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Copies one abstract into objAbstract, one column per row of objEDT. Each objEDT row names a
    ''' field (FieldName) and the table that holds it (FieldAbstractTable). objAbstract needs a
    ''' column for every FieldName and for AbsRefID. If any table lacks the row, objAbstract is left
    ''' unchanged.
    ''' </summary>
    Public Sub GetAbstractForExport(ByVal lAbsRefID As Long, ByRef objAbstract As DataRow, ByVal objEDT As DataTable)
        Dim cmdAbsRef As New OleDbCommand(String.Format("SELECT * FROM Abstracts WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAbs2 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_2 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAbs3 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_3 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAbs4 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_4 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAbs5 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_5 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim cmdAbs6 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_6 WHERE AbsRefID = {0}", lAbsRefID), _conAbsPlus)
        Dim I As Integer
        Dim sValue As String = String.Empty
        Dim sFieldName As String
        Dim byTable As Integer
        Dim drAbsRef As OleDbDataReader = Nothing
        Dim drAbs2 As OleDbDataReader = Nothing
        Dim drAbs3 As OleDbDataReader = Nothing
        Dim drAbs4 As OleDbDataReader = Nothing
        Dim drAbs5 As OleDbDataReader = Nothing
        Dim drAbs6 As OleDbDataReader = Nothing

        Try
            ' All six readers are open at the same time on _conAbsPlus, because values are picked
            ' from them in whatever order objEDT lists the fields.
            drAbsRef = cmdAbsRef.ExecuteReader()
            drAbs2 = cmdAbs2.ExecuteReader()
            drAbs3 = cmdAbs3.ExecuteReader()
            drAbs4 = cmdAbs4.ExecuteReader()
            drAbs5 = cmdAbs5.ExecuteReader()
            drAbs6 = cmdAbs6.ExecuteReader()

            ' AndAlso stops at the first table that has no row for this AbsRefID. The abstract is
            ' copied only when a row exists in all six tables.
            If drAbsRef.Read() AndAlso drAbs2.Read() AndAlso drAbs3.Read() AndAlso drAbs4.Read() AndAlso drAbs5.Read() AndAlso drAbs6.Read() Then
                For I = 0 To objEDT.Rows.Count - 1
                    sFieldName = objEDT.Rows(I)("FieldName")
                    byTable = objEDT.Rows(I)("FieldAbstractTable")
                    ' FieldAbstractTable is read as an integer and matched against FieldLocation
                    ' to choose the reader. A DBNull in the chosen column becomes an empty string.
                    Select Case byTable
                        Case FieldLocation.Abstracts
                            sValue = (IIf(IsDBNull(drAbsRef(sFieldName)), String.Empty, drAbsRef(sFieldName)))
                        Case FieldLocation.Abstracts_2
                            sValue = (IIf(IsDBNull(drAbs2(sFieldName)), String.Empty, drAbs2(sFieldName)))
                        Case FieldLocation.Abstracts_3
                            sValue = (IIf(IsDBNull(drAbs3(sFieldName)), String.Empty, drAbs3(sFieldName)))
                        Case FieldLocation.Abstracts_4
                            sValue = (IIf(IsDBNull(drAbs4(sFieldName)), String.Empty, drAbs4(sFieldName)))
                        Case FieldLocation.Abstracts_5
                            sValue = (IIf(IsDBNull(drAbs5(sFieldName)), String.Empty, drAbs5(sFieldName)))
                        Case FieldLocation.Abstracts_6
                            sValue = (IIf(IsDBNull(drAbs6(sFieldName)), String.Empty, drAbs6(sFieldName)))
                        Case FieldLocation.All
                            sValue = (IIf(IsDBNull(drAbsRef(sFieldName)), String.Empty, drAbsRef(sFieldName)))
                            sValue = (IIf(IsDBNull(drAbs2(sFieldName)), String.Empty, drAbs2(sFieldName)))
                            sValue = (IIf(IsDBNull(drAbs3(sFieldName)), String.Empty, drAbs3(sFieldName)))
                            sValue = (IIf(IsDBNull(drAbs4(sFieldName)), String.Empty, drAbs4(sFieldName)))
                            sValue = (IIf(IsDBNull(drAbs5(sFieldName)), String.Empty, drAbs5(sFieldName)))
                        ' An unmapped field is shown to the user, logged, and then exported as an
                        ' empty value. The loop continues with the remaining fields.
                        Case FieldLocation.None
                            MessageBox.Show("Field " & sFieldName & " is not mapped to database table field. Please check AbsPlus.mdb")
                            Log.Write("AbstractPlus.DAL\DataManager.GetAbstractForExport", "Field " & sFieldName & " is not mapped to database table field. Please check AbsPlus.mdb", True)
                            sValue = ""
                    End Select

                    ' The match on the field name ignores case. Only non-empty values of these
                    ' three date fields are passed to ConvertDateFormatToNAACCRFormat, so empty
                    ' dates stay empty.
                    Select Case sFieldName.ToUpper
                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                            If sValue <> String.Empty Then sValue = ConvertDateFormatToNAACCRFormat(sValue)
                    End Select

                    ' The value is written under the objEDT field name, so that name must also
                    ' exist as a column in objAbstract's table.
                    objAbstract.Item(sFieldName) = sValue
                Next

                ''Not included in Edit table
                objAbstract.Item("AbsRefID") = lAbsRefID
            End If

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetAbstractForExport", ex.Message, True)
            Throw ex
        Finally
            If drAbsRef IsNot Nothing Then drAbsRef.Close()
            If drAbs2 IsNot Nothing Then drAbs2.Close()
            If drAbs3 IsNot Nothing Then drAbs3.Close()
            If drAbs4 IsNot Nothing Then drAbs4.Close()
            If drAbs5 IsNot Nothing Then drAbs5.Close()
            If drAbs6 IsNot Nothing Then drAbs6.Close()
            cmdAbsRef.Dispose()
            cmdAbs2.Dispose()
            cmdAbs3.Dispose()
            cmdAbs4.Dispose()
            cmdAbs5.Dispose()
            cmdAbs6.Dispose()
        End Try
    End Sub

#End Region

End Class
