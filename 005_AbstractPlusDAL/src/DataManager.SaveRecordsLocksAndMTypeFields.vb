' Writes one abstract's field values into five parallel tables, and reads the record-version
' settings. It also searches for duplicate patients, keeps per-user abstract locks, maintains the
' MType_Record_Field list and reads or clears MType_ChangeLog. Most methods share the class
' connections _conAbsPlus, _conMaster and _conCustom, open them only when they are closed, and
' leave them open afterwards. SaveRecords works inside a transaction the caller owns and reports
' failure as False. Other failures are logged through Logger and rethrown, and
' GetDuplicateAbstract rethrows without logging.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports AbstractPlus.Entities
Imports AbstractPlus.InterOp
Imports AbstractPlus.Utility
Imports XMLExchangePlus
Imports System.Data.OleDb
Imports AbstractPlus.EDITS50Wrapper
Imports System.Collections.Generic

Partial Public Class DataManager

#Region "Save Abstract Data"

    ''' <summary>
    ''' Builds one new row in each of the five tables named strTableName, strTableName_2 …
    ''' strTableName_5, fills them from objBuffer and inserts all five under trans. Each objBuffer
    ''' row supplies FieldName, FieldAbstractTable and FieldValue. The table number is a bit value:
    ''' 1, 2, 4, 8 and 16 select tables one to five, and 31 (all five bits) writes AbsRefID into
    ''' that column of every table. Any other number is skipped because the Select Case has no Else.
    ''' </summary>
    Friend Function SaveRecords(trans As OleDbTransaction, objBuffer As DataTable, UserID As String, sNAACCRVer As String, strTableName As String, AbsRefID As Long) As Boolean


        'InsertRecord the abstract record based on the record type in the input file
        Dim cmdTable1 As OleDbCommand = New OleDbCommand("SELECT * FROM " + strTableName + " WHERE 1=2", _conAbsPlus)
        ' The WHERE 1=2 filter returns no rows, so Fill loads only the column schema that NewRow
        ' and the command builders need.
        Dim cmdTable2 As OleDbCommand = New OleDbCommand("SELECT * FROM " + strTableName + "_2 WHERE 1=2", _conAbsPlus)
        Dim cmdTable3 As OleDbCommand = New OleDbCommand("SELECT * FROM " + strTableName + "_3 WHERE 1=2", _conAbsPlus)
        Dim cmdTable4 As OleDbCommand = New OleDbCommand("SELECT * FROM " + strTableName + "_4 WHERE 1=2", _conAbsPlus)
        Dim cmdTable5 As OleDbCommand = New OleDbCommand("SELECT * FROM " + strTableName + "_5 WHERE 1=2", _conAbsPlus)

        Dim daAbsTable1 As OleDbDataAdapter = New OleDbDataAdapter(cmdTable1)
        Dim daAbsTable2 As OleDbDataAdapter = New OleDbDataAdapter(cmdTable2)
        Dim daAbsTable3 As OleDbDataAdapter = New OleDbDataAdapter(cmdTable3)
        Dim daAbsTable4 As OleDbDataAdapter = New OleDbDataAdapter(cmdTable4)
        Dim daAbsTable5 As OleDbDataAdapter = New OleDbDataAdapter(cmdTable5)

        ' Each builder derives an INSERT statement from its adapter's SELECT, which is what the
        ' Update calls below run for the newly added rows.
        Dim cbInsertCmdDAAbsTable1 As OleDbCommandBuilder = New OleDbCommandBuilder(daAbsTable1)
        Dim cbInsertCmdDAAbsTable2 As OleDbCommandBuilder = New OleDbCommandBuilder(daAbsTable2)
        Dim cbInsertCmdDAAbsTable3 As OleDbCommandBuilder = New OleDbCommandBuilder(daAbsTable3)
        Dim cbInsertCmdDAAbsTable4 As OleDbCommandBuilder = New OleDbCommandBuilder(daAbsTable4)
        Dim cbInsertCmdDAAbsTable5 As OleDbCommandBuilder = New OleDbCommandBuilder(daAbsTable5)

        ' OleDb requires every command on a connection with a pending transaction to carry that
        ' transaction. That is why both the SELECT and the generated INSERT command are bound to
        ' trans before any of them runs.
        daAbsTable1.SelectCommand.Transaction = trans
        daAbsTable2.SelectCommand.Transaction = trans
        daAbsTable3.SelectCommand.Transaction = trans
        daAbsTable4.SelectCommand.Transaction = trans
        daAbsTable5.SelectCommand.Transaction = trans
        cbInsertCmdDAAbsTable1.GetInsertCommand().Transaction = trans
        cbInsertCmdDAAbsTable2.GetInsertCommand().Transaction = trans
        cbInsertCmdDAAbsTable3.GetInsertCommand().Transaction = trans
        cbInsertCmdDAAbsTable4.GetInsertCommand().Transaction = trans
        cbInsertCmdDAAbsTable5.GetInsertCommand().Transaction = trans

        Dim dtAbsTable1 As New DataTable
        Dim dtAbsTable2 As New DataTable
        Dim dtAbsTable3 As New DataTable
        Dim dtAbsTable4 As New DataTable
        Dim dtAbsTable5 As New DataTable

        Try
            daAbsTable1.Fill(dtAbsTable1)
            daAbsTable2.Fill(dtAbsTable2)
            daAbsTable3.Fill(dtAbsTable3)
            daAbsTable4.Fill(dtAbsTable4)
            daAbsTable5.Fill(dtAbsTable5)

            Dim drAbsTable1 As DataRow = dtAbsTable1.NewRow()
            Dim drAbsTable2 As DataRow = dtAbsTable2.NewRow()
            Dim drAbsTable3 As DataRow = dtAbsTable3.NewRow()
            Dim drAbsTable4 As DataRow = dtAbsTable4.NewRow()
            Dim drAbsTable5 As DataRow = dtAbsTable5.NewRow()

            drAbsTable1.BeginEdit()
            drAbsTable2.BeginEdit()
            drAbsTable3.BeginEdit()
            drAbsTable4.BeginEdit()
            drAbsTable5.BeginEdit()

            Dim fieldValue As String = String.Empty
            Dim tableNum As Integer = 0
            Dim i As Integer = 0
            Dim fieldName As String = String.Empty

            ' Audit-error tables store integers, so this branch converts every value with CInt.
            ' Any other table name takes the text branch below.
            If strTableName.IndexOf("AuditErrors") >= 0 Then
                'For update of the audit errors only
                'Save Audit Errors which are related to the data items
                For i = 0 To objBuffer.Rows.Count - 1
                    fieldName = objBuffer.Rows(i)("FieldName").ToString().ToUpper()
                    tableNum = CInt(objBuffer.Rows(i)("FieldAbstractTable"))
                    fieldValue = CStr(IIf(IsDBNull(objBuffer.Rows(i)("FieldValue")), String.Empty, objBuffer.Rows(i)("FieldValue")))

                    ' A blank or null value is stored as 0. For example, FieldAbstractTable 8 with
                    ' FieldValue "  " puts 0 into that column of the fourth table. A non-numeric
                    ' value makes CInt throw, and the method then returns False.
                    If fieldValue.Trim() = String.Empty Then
                        fieldValue = "0"
                    End If

                    Select Case tableNum
                        Case 1
                            drAbsTable1(fieldName) = CInt(fieldValue)
                        Case 2
                            drAbsTable2(fieldName) = CInt(fieldValue)
                        Case 4
                            drAbsTable3(fieldName) = CInt(fieldValue)
                        Case 8
                            drAbsTable4(fieldName) = CInt(fieldValue)
                        Case 16
                            drAbsTable5(fieldName) = CInt(fieldValue)
                        Case 31
                            drAbsTable1(fieldName) = AbsRefID
                            drAbsTable2(fieldName) = AbsRefID
                            drAbsTable3(fieldName) = AbsRefID
                            drAbsTable4(fieldName) = AbsRefID
                            drAbsTable5(fieldName) = AbsRefID
                    End Select

                Next
            Else
                'Save record items of the abstract
                For i = 0 To objBuffer.Rows.Count - 1
                    ' Same routing as the audit branch, but values are stored as text with
                    ' trailing spaces removed and leading spaces kept, so "ABC  " is stored as
                    ' "ABC".
                    fieldName = objBuffer.Rows(i)("FieldName").ToString().ToUpper()
                    tableNum = CInt(objBuffer.Rows(i)("FieldAbstractTable"))
                    fieldValue = CStr(IIf(IsDBNull(objBuffer.Rows(i)("FieldValue")), String.Empty, objBuffer.Rows(i)("FieldValue")))
                    Select Case tableNum
                        Case 1
                            drAbsTable1(fieldName) = fieldValue.TrimEnd(" "c)
                        Case 2
                            drAbsTable2(fieldName) = fieldValue.TrimEnd(" "c)
                        Case 4
                            drAbsTable3(fieldName) = fieldValue.TrimEnd(" "c)
                        Case 8
                            drAbsTable4(fieldName) = fieldValue.TrimEnd(" "c)
                        Case 16
                            drAbsTable5(fieldName) = fieldValue.TrimEnd(" "c)
                        Case 31
                            drAbsTable1(fieldName) = AbsRefID
                            drAbsTable2(fieldName) = AbsRefID
                            drAbsTable3(fieldName) = AbsRefID
                            drAbsTable4(fieldName) = AbsRefID
                            drAbsTable5(fieldName) = AbsRefID
                    End Select
                Next
            End If

            ' AbsRefID is set on all five rows after the loop, so it overrides any AbsRefID column
            ' that objBuffer itself supplied.
            drAbsTable1("AbsRefID") = AbsRefID
            drAbsTable2("AbsRefID") = AbsRefID
            drAbsTable3("AbsRefID") = AbsRefID
            drAbsTable4("AbsRefID") = AbsRefID
            drAbsTable5("AbsRefID") = AbsRefID

            drAbsTable1.EndEdit()
            drAbsTable2.EndEdit()
            drAbsTable3.EndEdit()
            drAbsTable4.EndEdit()
            drAbsTable5.EndEdit()

            dtAbsTable1.Rows.Add(drAbsTable1)
            dtAbsTable2.Rows.Add(drAbsTable2)
            dtAbsTable3.Rows.Add(drAbsTable3)
            dtAbsTable4.Rows.Add(drAbsTable4)
            dtAbsTable5.Rows.Add(drAbsTable5)

            ' The inserts run in table order. If a later one fails, earlier ones have already
            ' executed inside trans, so the caller's commit or rollback decides whether they
            ' persist after a False result.
            daAbsTable1.Update(dtAbsTable1)
            daAbsTable2.Update(dtAbsTable2)
            daAbsTable3.Update(dtAbsTable3)
            daAbsTable4.Update(dtAbsTable4)
            daAbsTable5.Update(dtAbsTable5)

            Return True
        Catch ex As System.Exception
            Return False
        Finally
            cbInsertCmdDAAbsTable1.Dispose()
            cbInsertCmdDAAbsTable2.Dispose()
            cbInsertCmdDAAbsTable3.Dispose()
            cbInsertCmdDAAbsTable4.Dispose()
            cbInsertCmdDAAbsTable5.Dispose()
            daAbsTable1.Dispose()
            daAbsTable2.Dispose()
            daAbsTable3.Dispose()
            daAbsTable4.Dispose()
            daAbsTable5.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns every distinct NAACCRRecVer value found in Abstracts_2 on the abstract connection.
    ''' </summary>
    Public Function GetNAACCRRECVersionInfo() As DataTable
        Dim objTable As New DataTable
        Dim cmd As New OleDbCommand()
        Dim da As New OleDbDataAdapter()
        Try
            If _conAbsPlus.State = ConnectionState.Closed Then
                _conAbsPlus.Open()
            End If
            cmd.Connection = _conAbsPlus
            cmd.CommandText = "SELECT DISTINCT NAACCRRecVer FROM Abstracts_2"
            da.SelectCommand = cmd
            da.Fill(objTable)
            Return objTable
        Catch ex As Exception
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.GetNAACCRRECVersionInfo", ex.Message, True)
            Throw ex
        Finally
            objTable.Dispose()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Works like GetNAACCRRECVersionInfo but on a caller-supplied connection, and reduces the
    ''' result to one version. One distinct value, such as a single row "16", returns 16. No rows
    ''' returns 0, and more than one distinct value throws after logging.
    ''' </summary>
    Public Function GetNAACCRRECVersionInfo_V1(objConn As OleDbConnection) As Integer
        Dim objTable As New DataTable
        Dim cmd As New OleDbCommand()
        Dim da As New OleDbDataAdapter()
        Dim SingleRecordVersion As Integer
        Try
            If (objConn.State = ConnectionState.Closed) Then
                objConn.Open()
            End If
            cmd.Connection = objConn
            cmd.CommandText = "SELECT DISTINCT NAACCRRecVer FROM Abstracts_2"
            da.SelectCommand = cmd
            da.Fill(objTable)
            If objTable.Rows.Count = 1 Then
                SingleRecordVersion = CInt(objTable.Rows(0).Item(0).ToString)
                Return SingleRecordVersion
            ElseIf objTable.Rows.Count > 1 Then
                Throw New System.Exception("Two different versions of Abstract found found in Abstract_2 Column NAACCRRecVer" & vbNewLine &
                                           "Table Could not determine the current NAACCR Record Version")
            Else
                Return 0
            End If
        Catch ex As Exception
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.GetNAACCRRECVersionInfo", ex.Message, True)
            Throw ex
        Finally
            objTable.Dispose()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the highest Value in Naaccrrecvertab on the master connection, because TOP 1 with a
    ''' descending sort picks the maximum. On an empty table ExecuteScalar gives Nothing, which CInt
    ''' turns into 0.
    ''' </summary>
    Public Function GetNAACCRVerstionToUpgrade() As Integer
        Dim cmd As New OleDbCommand()
        Try
            If _conMaster.State <> ConnectionState.Open Then
                _conMaster.Open()
            End If
            cmd.CommandText = "SELECT TOP 1 Value FROM Naaccrrecvertab ORDER BY VALUE DESC"
            cmd.Connection = _conMaster
            Return CInt(cmd.ExecuteScalar())
        Catch ex As Exception
            AbstractPlus.Logger.Log.Write("Problem found in DataManager.GetNAACCRVerstionToUpgrade", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Looks up abstracts that match the supplied criteria. Each criteria row holds a column name
    ''' in position 0 and a value in position 1.
    ''' </summary>
    Public Function GetDuplicateAbstract(criteria As DataTable) As DataTable
        Dim tableName As String
        Dim cmd As New OleDbCommand()
        Dim da As New OleDbDataAdapter()
        Dim dtFields As New DataTable
        Dim dtDuplicates As New DataTable
        Dim sqlSelect As New System.Text.StringBuilder
        Dim strWhere As New System.Text.StringBuilder
        Dim whereValues As New List(Of String)
        Try
            If _conMaster.State = ConnectionState.Closed Then
                _conMaster.Open()
            End If
            If _conCustom.State = ConnectionState.Closed Then
                _conCustom.Open()
            End If
            If _conAbsPlus.State = ConnectionState.Closed Then
                _conAbsPlus.Open()
            End If
            ' The custom field table is named NCCRV plus the highest record version from the
            ' master database, so version 18 would query NCCRV18.
            cmd.CommandText = "SELECT TOP 1 Value FROM Naaccrrecvertab ORDER BY VALUE DESC"
            cmd.Connection = _conMaster
            tableName = "NCCRV" & cmd.ExecuteScalar()
            cmd.CommandText = "SELECT FieldName, APAbsTable FROM " & tableName & " WHERE NAACCR_ITEM_NO IN (2320, 2230, 2240, 240)"
            cmd.Connection = _conCustom
            da.SelectCommand = cmd
            da.Fill(dtFields)
            For Each row As DataRow In criteria.Rows
                ' Only values longer than two characters after trimming become conditions, and all
                ' conditions are joined with AND. For example, rows (LastName, "Jones") and
                ' (SocSec, "12") produce only "LastName = ?".
                If row(1).ToString.Trim.Length > 2 Then
                    If strWhere.Length > 0 Then
                        strWhere.Append(" AND ")
                    End If
                    strWhere.Append(row(0).ToString & " = ?")
                    ' Values are collected in the same order as the ? placeholders, because OleDb
                    ' binds parameters by position, not by name.
                    whereValues.Add(row(1).ToString)
                End If
            Next
            sqlSelect.Clear()
            sqlSelect.Append("SELECT SocSec, FirstName, LastName, BirthDate FROM Abstracts ")
            ' Any appended condition is longer than three characters, so this test is false only
            ' when no criterion qualified. In that case no query runs and an empty table is
            ' returned.
            If strWhere.ToString.Trim.Length > 3 Then
                cmd.CommandText = sqlSelect.ToString & " WHERE " & strWhere.ToString
                For Each whereValue As String In whereValues
                    cmd.Parameters.AddWithValue("?", whereValue)
                Next
                cmd.Connection = _conAbsPlus
                da.SelectCommand = cmd
                da.Fill(dtDuplicates)
            End If
            Return dtDuplicates
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Deletes the lock row held by this user on this abstract. A Nothing userID is matched as an
    ''' empty string. True is returned even when no row was deleted, and failures are logged and
    ''' rethrown.
    ''' </summary>
    Public Function UnlockAbstract(AbsRefID As Integer, userID As String) As Boolean
        Dim cmd As New OleDbCommand()
        Try
            If _conAbsPlus.State = ConnectionState.Closed Then
                _conAbsPlus.Open()
            End If
            cmd.Connection = _conAbsPlus
            cmd.CommandText = "DELETE FROM AbstractLock WHERE AbsRefID =" & AbsRefID & " AND userID = ?"
            cmd.Parameters.AddWithValue("?", If(userID, String.Empty))
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.UnlockAbstract", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Refreshes or creates the lock for this user on this abstract, depending on whether a
    ''' matching lock row already exists. The timestamp is the current local time written as text.
    ''' </summary>
    Public Function LockOrUpdateLockAbstract(AbsRefID As Integer, userID As String) As Boolean
        Dim cmd As New OleDbCommand()
        Dim results As Integer

        Try
            If _conAbsPlus.State = ConnectionState.Closed Then
                _conAbsPlus.Open()
            End If

            cmd.Connection = _conAbsPlus
            ' The count is filtered by user as well as abstract. A lock held by a different user
            ' is not seen here, so the call goes on to insert another row for the same abstract.
            cmd.CommandText = "SELECT COUNT(*) AS TotalCount FROM AbstractLock WHERE AbsRefID=" & AbsRefID & " AND UserID = ?"
            cmd.Parameters.AddWithValue("?", If(userID, String.Empty))
            results = Convert.ToInt32(cmd.ExecuteScalar())
            cmd.Dispose()
            ' The follow-up statement has its own single placeholder for the user, so the first
            ' statement's parameter is removed before it is added again.
            cmd.Parameters.Clear()
            If results > 0 Then
                cmd.CommandText = "UPDATE AbstractLock SET DateTimeStamp='" & Now & "' WHERE AbsRefID= " & AbsRefID & " AND USERID= ?"
            Else
                cmd.CommandText = "INSERT INTO AbstractLock (AbsRefID, UserID, DateTimeStamp ) VALUES ( " & AbsRefID & ", ?, '" & Now & "')"
            End If
            cmd.Parameters.AddWithValue("?", If(userID, String.Empty))
            If _conAbsPlus.State = ConnectionState.Closed Then
                _conAbsPlus.Open()
            End If
            cmd.Connection = _conAbsPlus
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.LockOrUpdateLockAbstract", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns every lock row for the abstract, whichever user holds it. Callers can use this to
    ''' see who has the abstract locked.
    ''' </summary>
    Public Function GetAbstractLockInfo(AbsRefID As Integer) As DataTable
        Dim objTb As New DataTable
        Dim cmd As New OleDbCommand()
        Dim da As New OleDbDataAdapter()
        Try
            If _conAbsPlus.State <> ConnectionState.Open Then
                _conAbsPlus.Open()
            End If

            cmd.Connection = _conAbsPlus
            cmd.CommandText = "SELECT * FROM AbstractLock WHERE AbsRefID =" & AbsRefID
            da.SelectCommand = cmd
            da.Fill(objTb)
            Return objTb
        Catch ex As Exception
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.GetAbstractLockInfo", ex.Message, True)
            Throw ex
        Finally
            objTb.Dispose()
            da.Dispose()
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Replaces the whole MType_Record_Field list in one transaction. It deletes every existing row
    ''' first, then inserts one row per entry parsed from strItems. When IsEmptySelection is True,
    ''' only the delete is committed, which leaves the list empty. BeginTransaction is called
    ''' directly, so _conAbsPlus must already be open.
    ''' </summary>
    Public Sub AddMTypeRecordField(strItems As String, IsEmptySelection As Boolean)
        Dim nCount As Integer
        Dim AppFuncCol As String = String.Empty
        Dim NAACCRItemNum As Integer = 0
        Dim strItemArray As String()
        Dim strTempArray As String()
        Dim trnAddMTypeRecordFields As OleDbTransaction = Nothing
        Dim cmd As OleDbCommand = Nothing
        Dim i, k As Integer
        Try
            trnAddMTypeRecordFields = _conAbsPlus.BeginTransaction()
            cmd = New OleDbCommand("DELETE FROM MType_Record_Field", _conAbsPlus)
            cmd.Transaction = trnAddMTypeRecordFields
            cmd.ExecuteNonQuery()
            If IsEmptySelection = False Then
                ' Entries are separated by "|" and the loop stops one short of the last piece, so
                ' the text is expected to end with "|". Text with no "|" at all throws.
                strItemArray = strItems.Split("|"c)
                If UBound(strItemArray) = 0 Then
                    Throw New System.Exception("Found problem adding with M-Type Fields")
                End If
                For i = 0 To UBound(strItemArray) - 1
                    ' Each entry is split on "%" and its first piece is ignored. A piece starting
                    ' with "f" gives the field name and one starting with "n" gives the item
                    ' number, each taken from the third character onward. For example,
                    ' "x%f:ABC%n:123|" inserts FieldName ABC with item 123.
                    strTempArray = strItemArray(i).ToString.Split("%"c)

                    ' An entry that lacks an "f" or "n" piece keeps the field name or number
                    ' parsed from the previous entry, because neither variable is reset inside the
                    ' loop.
                    For k = 1 To UBound(strTempArray)
                        If strTempArray(k).ToString.Trim().Substring(0, 1) = "f" Then
                            AppFuncCol = strTempArray(k).ToString().Substring(2)
                        End If
                    Next
                    For k = 1 To UBound(strTempArray)
                        If strTempArray(k).ToString.Trim().Substring(0, 1) = "n" Then
                            NAACCRItemNum = CInt(strTempArray(k).ToString.Substring(2))
                        End If
                    Next
                    nCount = nCount + 1
                    ' The command still carries the transaction set for the delete, so each insert
                    ' joins the same transaction and is undone along with it.
                    cmd.CommandText = "INSERT INTO MType_Record_Field(FieldName, NAACCR_Item_No) VALUES(?," & NAACCRItemNum & ")"
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("?", AppFuncCol)
                    cmd.ExecuteNonQuery()
                Next

                If nCount > 0 Then
                    trnAddMTypeRecordFields.Commit()
                Else
                    trnAddMTypeRecordFields.Rollback()
                    Throw New System.Exception("Could Not Add M-Type Record Field")
                End If
            Else
                trnAddMTypeRecordFields.Commit()
            End If
        Catch ex As Exception
            trnAddMTypeRecordFields.Rollback()
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.DataManager.AddMTypeRecordField", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Removes every MType_Record_Field row with the given NAACCR item number and returns True,
    ''' even when no row matched.
    ''' </summary>
    Public Function DeleteMTypeRecordField(NAACCRItemNum As Integer) As Boolean
        Dim cmd As New OleDbCommand()
        Try
            cmd.Connection = _conAbsPlus
            If cmd.Connection.State <> ConnectionState.Open Then
                cmd.Connection.Open()
            End If
            cmd.CommandText = " DELETE FROM " &
                              "MType_Record_Field " &
                              " WHERE NAACCR_Item_No =  " & NAACCRItemNum
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.DataManager.DeleteMTypeRecordField", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reports whether the abstract has a DateOffLoaded value. An AbsRefID of "0" returns False
    ''' without querying.
    ''' </summary>
    Public Function HasExported(AbsRefID As String) As Boolean
        Dim cmd As New OleDbCommand()
        Try
            If AbsRefID = 0 Then Return False
            cmd.Connection = _conAbsPlus
            cmd.CommandText = "SELECT DateOffLoaded FROM Abstracts WHERE AbsRefID = " & AbsRefID
            If cmd.Connection.State <> ConnectionState.Open Then
                cmd.Connection.Open()
            End If
            Dim ObjDateOffLoaded As Object = cmd.ExecuteScalar()
            ' A missing abstract row makes ExecuteScalar return Nothing, and an unset column
            ' returns DBNull. Both count as not exported, as does a blank value. Any non-blank
            ' value counts as exported.
            If ObjDateOffLoaded Is Nothing OrElse IsDBNull(ObjDateOffLoaded) Then Return False 'False, abstract has not yet been uploaded, Return false
            If ObjDateOffLoaded.ToString.Trim.Length = 0 Then Return False
            If ObjDateOffLoaded.ToString.Trim.Length > 0 Then Return True
        Catch ex As Exception
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.HasExported", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Checks whether the trimmed field name appears in MType_Record_Field. Identical rows collapse
    ''' under DISTINCT, so only distinct rows are counted. Two rows with the same name but different
    ''' item numbers count as two, which throws after logging.
    ''' </summary>
    Public Function IsInMTypeRecordField(FieldName As String) As Boolean
        Dim objTb As New DataTable
        Dim cmd As New OleDbCommand()
        Dim da As New OleDbDataAdapter()
        Try
            cmd.Connection = _conAbsPlus
            If cmd.Connection.State <> ConnectionState.Open Then
                cmd.Connection.Open()
            End If
            cmd.CommandText = "SELECT DISTINCT * FROM MType_Record_Field WHERE FieldName=?"
            cmd.Parameters.AddWithValue("?", FieldName.Trim)
            da.SelectCommand = cmd
            da.Fill(objTb)
            If objTb.Rows.Count = 0 Then
                Return False
            ElseIf objTb.Rows.Count = 1 Then
                Return True
            ElseIf objTb.Rows.Count > 1 Then
                Throw New System.Exception("Found too many fields")
            End If
        Catch ex As Exception
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.DataManager.IsInMTypeRecordField", ex.Message, True)

            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns all distinct rows of MType_Record_Field in a DataTable named MTypeRecordField.
    ''' </summary>
    Public Function GetMTypeRecordField() As DataTable
        Dim objTb As New DataTable("MTypeRecordField")
        Dim cmd As New OleDbCommand()
        Dim da As New OleDbDataAdapter()
        Try
            cmd.Connection = _conAbsPlus
            If cmd.Connection.State <> ConnectionState.Open Then
                cmd.Connection.Open()
            End If
            cmd.CommandText = "SELECT DISTINCT * FROM MType_Record_Field"
            da.SelectCommand = cmd
            da.Fill(objTb)
            Return objTb
        Catch ex As Exception
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.DataManager.GetMTypeRecordField", ex.Message, True)

            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Removes every MType_ChangeLog entry for the abstract and returns True, even when none
    ''' existed.
    ''' </summary>
    Public Function DeleteChangeLog(AbsRefID As Integer) As Boolean
        Dim cmd As New OleDbCommand()
        Try
            If _conAbsPlus.State = ConnectionState.Closed Then
                _conAbsPlus.Open()
            End If
            cmd.Connection = conAbsPlus
            If cmd.Connection.State <> ConnectionState.Open Then
                cmd.Connection.Open()
            End If
            cmd.CommandText = " DELETE FROM " &
                              "MType_ChangeLog " &
                              " WHERE AbsRefID =  " & AbsRefID
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.DeleteChangeLog", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns one row per abstract in the change log together with its DateOffLoaded value. The
    ''' GROUP BY collapses repeated log entries, so three entries for AbsRefID 7 give one row. The
    ''' LEFT JOIN keeps entries whose abstract is missing from Abstracts, with DateOffLoaded null.
    ''' </summary>
    Public Function GetChangeLog() As DataTable
        Dim dt As New DataTable("ChangeLog")
        Dim cmd As New OleDbCommand()
        Dim da As New OleDbDataAdapter()
        Try
            If _conAbsPlus.State = ConnectionState.Closed Then
                _conAbsPlus.Open()
            End If
            cmd.Connection = _conAbsPlus
            cmd.CommandText = " SELECT cl.AbsRefID, a.DateOffLoaded" &
                                " FROM MType_ChangeLog cl " &
                                " LEFT JOIN Abstracts a On " &
                                " cl.AbsRefID = a.AbsRefID " &
                                " GROUP BY cl.AbsRefID, a.DateOffLoaded"
            da.SelectCommand = cmd
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            AbstractPlus.Logger.Log.Write("AbstractPlus.DAL\DataManager.GetNextGroupID", ex.Message, True)
            Throw ex
        Finally
            cmd.Dispose()
        End Try
    End Function

#End Region

End Class
