' Data-access routines for abstracts, change logging and preferences, mostly run on the shared
' _conAbsPlus connection, with display preferences on _conCustom and some lookups on a connection
' the caller passes in. LogRecordChange marks a record's RecType as 'M', purges change-log rows
' older than six months, takes a fresh GroupID from GetNextGroupID, then writes one
' MType_ChangeLog row per changed field through AddRecordChange. GetChangeLogDetail reads those
' rows back, either the latest group or all of them. AddMTypeExportLog later sets RecType back to
' 'A' and records the export. Most methods open the connection only if needed and leave it open,
' and on failure they write to Log and rethrow.
Imports System.Data.OleDb
Imports AbstractPlus.Entities
Imports AbstractPlus.Logger
Imports AbstractPlus.Utility
Imports System.Windows.Forms

Partial Public Class DataManager


    ''' <summary>
    ''' Returns the ChangeLog table for one abstract. With ShowAllChanges False it keeps only the
    ''' rows of the highest GroupID for that AbsRefID, which is the batch written by the most recent
    ''' LogRecordChange call. For example, with groups 3 and 7 logged for AbsRefID 42, only the
    ''' group 7 rows come back. With True, every row is returned, sorted by FieldName.
    ''' </summary>
    Public Function GetChangeLogDetail(ByVal AbsRefID As Integer, ByVal ShowAllChanges As Boolean) As DataTable
        Dim objLogData As DataTable = New DataTable("ChangeLog")
        Dim objLogCMD As OleDbCommand = New OleDbCommand
        Dim objADP As OleDbDataAdapter = New OleDbDataAdapter
        Try
            ' The connection is opened only when it is fully Closed. Any other state is left
            ' unchanged.
            If _conAbsPlus.State = ConnectionState.Closed Then
                _conAbsPlus.Open()
            End If

            objLogCMD.Connection = _conAbsPlus

            If ShowAllChanges = False Then
                ' MAX over no matching rows gives DBNull rather than Nothing, so both cases are
                ' checked below.
                objLogCMD.CommandText = "SELECT MAX(GROUPID) AS LastUpdate FROM MType_ChangeLog WHERE AbsRefID = " & AbsRefID
                Dim objLastGR As Object = objLogCMD.ExecuteScalar
                If objLastGR Is Nothing OrElse IsDBNull(objLastGR) Then
                    ' A condition that is never true returns no rows but still carries the table's
                    ' columns, so callers get an empty table with the expected schema.
                    objLogCMD.CommandText = "SELECT * FROM MType_ChangeLog WHERE 1 = 0"
                Else
                    Dim intLastGR As Integer = objLastGR
                    objLogCMD.CommandText = "SELECT * FROM MType_ChangeLog WHERE GroupID = " & intLastGR & " AND AbsRefID = " & AbsRefID
                End If
            Else
                objLogCMD.CommandText = "SELECT * FROM MType_ChangeLog WHERE  AbsRefID = " & AbsRefID & " ORDER BY FieldName"
            End If

            objADP.SelectCommand = objLogCMD
            objADP.Fill(objLogData)
            Return objLogData

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetNextGroupID", ex.Message, True)
            Throw ex
        Finally
            ' Only the command is disposed. The shared connection stays open for the other
            ' methods.
            objLogCMD.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Computes the next change-log group number: 1 when MType_ChangeLog is empty, otherwise the
    ''' highest GroupID plus one, so a maximum of 7 gives 8. It never opens the connection itself,
    ''' so _conAbsPlus must already be open, as LogRecordChange ensures before calling. The result
    ''' is an Object that callers convert.
    ''' </summary>
    Public Function GetNextGroupID() As Object
        Dim objCMD As OleDbCommand = New OleDbCommand
        Try
            objCMD.Connection = _conAbsPlus
            objCMD.CommandText = "SELECT  IIF(ISNULL(MAX(GROUPID)),1, MAX(GROUPID)+1 ) AS GID FROM MType_ChangeLog"

            Return objCMD.ExecuteScalar

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetNextGroupID", ex.Message, True)
            Throw ex
        Finally
            objCMD.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Ensures exactly one MType_Record row for the given AbsRefID by deleting any existing row and
    ''' inserting a new one in a single transaction, so adding an id twice does not duplicate it. An
    ''' AbsRefID of 0 returns False without touching the database.
    ''' </summary>
    Public Function AddToMTypeRecordList(ByVal AbsRefID As Integer) As Boolean
        Dim objCMD As New OleDbCommand
        Dim objTran As OleDbTransaction = Nothing

        Try
            If AbsRefID = 0 Then Return False
            If _conAbsPlus.State <> ConnectionState.Open Then _conAbsPlus.Open()

            objCMD.Connection = _conAbsPlus
            objTran = _conAbsPlus.BeginTransaction()
            objCMD.CommandText = "DELETE FROM MType_Record WHERE AbsRefID = " & AbsRefID
            objCMD.Transaction = objTran
            objCMD.ExecuteNonQuery()

            ' The same command object is reused, so it stays enlisted in objTran. OleDb binds the
            ' ? placeholder by position, so the parameter name does not matter.
            objCMD.CommandText = "INSERT INTO MType_Record(AbsRefID) VALUES(?)"
            objCMD.Parameters.AddWithValue("@AbsRefID", AbsRefID)

            Dim rowsAffected As Object = objCMD.ExecuteNonQuery()

            If rowsAffected Is Nothing Then
                objTran.Rollback()

                Exit Function
            End If

            If rowsAffected.ToString.Trim.Length = 0 Then
                objTran.Rollback()
                Return False
            End If
            ' Commit happens only after both the delete and the insert succeed. Any exception goes
            ' to the Catch block, which rolls both back.
            objTran.Commit()
            Return True

        Catch ex As Exception
            ' objTran is still Nothing if the failure came before BeginTransaction, for example
            ' when opening the connection fails.
            If objTran IsNot Nothing Then objTran.Rollback()
            Log.Write("AbstractPlus.DAL\DataManager.IsMRecord", ex.Message, True)
            Throw ex
        Finally
            objCMD.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns True when MType_Record holds a row for AbsRefID. ExecuteScalar gives Nothing when no
    ''' row matches, which yields False. An AbsRefID of 0 returns False without running a query.
    ''' </summary>
    Public Function IsInMTypeRecordList(ByVal AbsRefID As Integer) As Boolean

        Dim objCMD As New OleDbCommand
        Try

            If AbsRefID = 0 Then Return False
            If _conAbsPlus.State <> ConnectionState.Open Then _conAbsPlus.Open()
            objCMD.Connection = _conAbsPlus
            objCMD.CommandText = "SELECT  DISTINCT AbsRefID FROM MType_Record WHERE AbsRefID =" & AbsRefID
            Dim rowsAffected = objCMD.ExecuteScalar()

            If rowsAffected Is Nothing Then
                Return False
            End If

            ' A value whose text is blank after trimming is also treated as not listed.
            If rowsAffected.ToString.Trim.Length = 0 Then
                Return False
            End If

            Return True

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.IsMRecord", ex.Message, True)
            Throw ex
        Finally
            objCMD.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Despite its name, the parameter is a table whose rows each need an AbsRefID column that
    ''' parses as an Integer. Every row is processed in one transaction: its Abstracts_2 record is
    ''' set to RecType 'A' and an MType_Record_ExportLog row is inserted. Either all rows are
    ''' applied or, on any failure, none are.
    ''' </summary>
    Public Function AddMTypeExportLog(ByVal AbsRefID As DataTable) As Boolean
        Dim objCMD As New OleDbCommand
        Dim objTran As OleDbTransaction = Nothing
        Try
            If _conAbsPlus.State <> ConnectionState.Open Then _conAbsPlus.Open()
            objCMD.Connection = _conAbsPlus
            objTran = _conAbsPlus.BeginTransaction()
            objCMD.Transaction = objTran

            If AbsRefID.Rows.Count > 0 Then
                For Each objAbtRefID As DataRow In AbsRefID.Rows
                    ' A value that does not parse throws. The Catch block then rolls back the work
                    ' already done for earlier rows.
                    objCMD.CommandText = "UPDATE Abstracts_2 SET RecType='A' WHERE AbsRefID=" & Integer.Parse(objAbtRefID.Item("AbsRefID"))
                    objCMD.ExecuteNonQuery()
                    objCMD.CommandText = "INSERT INTO MType_Record_ExportLog(AbsRefID) VALUES(" & Integer.Parse(objAbtRefID.Item("AbsRefID")) & ")"
                    objCMD.ExecuteNonQuery()
                Next
                objTran.Commit()
                Return True
            Else
                ' For an empty table, the user sees a message and nothing is written. Exit
                ' Function then returns the default value, False.
                MessageBox.Show("Could not log for M-Type Record", "Adding to Export Log", MessageBoxButtons.OK)
                objTran.Rollback()
                Exit Function
            End If

        Catch ex As Exception
            If objTran IsNot Nothing Then objTran.Rollback()
            Log.Write("AbstractPlus.DAL\DataManager.Datamanager.AddMTypeExportLog", ex.Message, True)
            Throw ex
        Finally
            objCMD.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Logs one edit session for an abstract. changedValuesDT must have FieldName, FieldNumber,
    ''' PreviousValue and NewValue columns, and FieldName is stored in upper case. Every row shares
    ''' one GroupID, which is how GetChangeLogDetail later finds the latest batch. The statements
    ''' are not in a transaction, so if a later row fails, the RecType update, the purge and earlier
    ''' rows remain.
    ''' </summary>
    Public Sub LogRecordChange(ByVal changedValuesDT As DataTable, ByVal userID As String, ByVal AbsRefID As Integer, ByVal DispalyTypeID As Integer, ByVal DispalyID As Integer)
        Dim _FieldName As String
        Dim _FieldNumber As Integer
        Dim _FieldOldValue As String
        Dim _FieldNewValue As String

        Dim objCMD As OleDbCommand = New OleDbCommand()
        Dim intGroupID As Integer
        Try
            objCMD.Connection = _conAbsPlus
            ' 'M' flags the abstract as changed. AddMTypeExportLog sets it back to 'A'.
            objCMD.CommandText = "UPDATE Abstracts_2 SET RecType='M' WHERE AbsRefID =" & AbsRefID


            If objCMD.Connection.State <> ConnectionState.Open Then
                objCMD.Connection.Open()
            End If
            objCMD.ExecuteNonQuery()


            objCMD.Connection = _conAbsPlus
            ' DATEADD with the "M" interval and -6 means six months before now, so every
            ' change-log entry recorded on or before that moment is deleted. This runs before the
            ' GroupID is taken, so if the purge empties the table, numbering restarts at 1.
            objCMD.CommandText = "DELETE FROM MTYPE_CHANGELOG WHERE DATERECORDED <= DATEADD (""M"",-6, NOW())"

            If objCMD.Connection.State <> ConnectionState.Open Then
                objCMD.Connection.Open()
            End If
            objCMD.ExecuteNonQuery()

            ' The connection was opened by the earlier steps, which GetNextGroupID relies on. The
            ' Object result is implicitly converted to Integer.
            intGroupID = GetNextGroupID()


            For i = 0 To changedValuesDT.Rows.Count - 1
                _FieldName = changedValuesDT.Rows(i).Item("FieldName").ToString.ToUpper
                ' A FieldNumber that does not parse as an integer throws here. Rows logged before
                ' it stay written.
                _FieldNumber = Int32.Parse(changedValuesDT.Rows(i).Item("FieldNumber").ToString)
                _FieldOldValue = changedValuesDT.Rows(i).Item("PreviousValue").ToString
                _FieldNewValue = changedValuesDT.Rows(i).Item("NewValue").ToString

                AddRecordChange(_FieldName, _FieldNumber, _FieldOldValue, _FieldNewValue, userID, intGroupID, AbsRefID)
            Next

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.DataManager.LogRecordChange", ex.Message, True)
            Throw ex

        Finally
            objCMD.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Reads the named column from the first row only. An empty table or unknown column throws,
    ''' which is logged and rethrown. A DBNull value becomes an empty string through ToString.
    ''' </summary>
    Public Function GetOldValue(ByVal objOldData As DataTable, ByVal fieldName As String) As String
        Try
            Return (objOldData.Rows(0).Item(fieldName).ToString)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetOldValue", ex.Message, True)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Inserts a single change-log row. OleDb matches ? placeholders by position, so the parameters
    ''' must be added in the same order as the column list. Their names are ignored.
    ''' </summary>
    Public Sub AddRecordChange(ByVal fieldName As String, ByVal fieldNumber As Integer, ByVal fieldOldValue As String, ByVal fieldNewValue As String, ByVal userID As String, ByVal GroupID As Integer, ByVal AbsRefID As Integer)

        Dim objCMD As OleDbCommand = New OleDbCommand
        Try
            objCMD.Connection = _conAbsPlus

            objCMD.CommandText = "INSERT INTO MType_ChangeLog(FieldName,FieldNumber, FieldOldValue, FieldNewValue, UserID, DateRecorded, GroupID, AbsRefID) VALUES(?,?,?,?,?,?,?,?)"
            With objCMD.Parameters
                .AddWithValue("@FieldName", fieldName)
                .AddWithValue("@FieldNumber", fieldNumber)
                .AddWithValue("@FieldOldValue", fieldOldValue)
                .AddWithValue("@FieldNewValue", fieldNewValue)
                .AddWithValue("@UserID", userID)
                ' Appending "" turns the current time into text in the current culture's format.
                ' The database converts it into DateRecorded, which the six-month purge compares
                ' against.
                .AddWithValue("@DateRecorded", DateTime.Now & "")
                .AddWithValue("@GroupID", GroupID)
                .AddWithValue("@AbsRefID", AbsRefID)
            End With
            ' The connection is opened here, after the parameters are set, so this method also
            ' works when called on its own.
            If objCMD.Connection.State <> ConnectionState.Open Then
                objCMD.Connection.Open()
            End If

            objCMD.ExecuteNonQuery()

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.AddRecordChange", ex.Message, True)
            Throw ex
        Finally
            objCMD.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Builds one wide row for an abstract from six tables. Each part gets AbsRefID as its primary
    ''' key, so Merge matches rows by that key. Columns from each later table are then added to the
    ''' same row instead of being appended as new rows. If a column name appears in more than one
    ''' table, the later table's value overwrites the earlier one. If none of the tables has the id,
    ''' the result is empty.
    ''' </summary>
    Public Function GetAbstract(ByVal absRefID As Integer) As DataTable
        Dim objAbtD As New DataTable
        Dim objAbtD2 As New DataTable
        Dim objAbtD3 As New DataTable
        Dim objAbtD4 As New DataTable
        Dim objAbtD5 As New DataTable
        Dim objAbtD6 As New DataTable

        Dim objMergedDT As New DataTable

        Try
            objAbtD = GetAbstractData("SELECT * FROM Abstracts WHERE AbsRefID=" & absRefID)
            objAbtD2 = GetAbstractData("SELECT * FROM Abstracts_2 WHERE AbsRefID=" & absRefID)
            objAbtD3 = GetAbstractData("SELECT * FROM Abstracts_3 WHERE AbsRefID=" & absRefID)
            objAbtD4 = GetAbstractData("SELECT * FROM Abstracts_4 WHERE AbsRefID=" & absRefID)
            objAbtD5 = GetAbstractData("SELECT * FROM Abstracts_5 WHERE AbsRefID=" & absRefID)
            objAbtD6 = GetAbstractData("SELECT * FROM Abstracts_6 WHERE AbsRefID=" & absRefID)

            ' Without these keys, Merge would append up to six separate rows instead of combining
            ' them.
            objAbtD.PrimaryKey = {objAbtD.Columns("AbsRefID")}
            objAbtD2.PrimaryKey = {objAbtD2.Columns("AbsRefID")}
            objAbtD3.PrimaryKey = {objAbtD3.Columns("AbsRefID")}
            objAbtD4.PrimaryKey = {objAbtD4.Columns("AbsRefID")}
            objAbtD5.PrimaryKey = {objAbtD5.Columns("AbsRefID")}
            objAbtD6.PrimaryKey = {objAbtD6.Columns("AbsRefID")}

            objMergedDT.Merge(objAbtD)
            objMergedDT.Merge(objAbtD2)
            objMergedDT.Merge(objAbtD3)
            objMergedDT.Merge(objAbtD4)
            objMergedDT.Merge(objAbtD5)
            objMergedDT.Merge(objAbtD6)

            Return objMergedDT

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetAbstract", ex.Message, True)
            Throw ex
        Finally
            objAbtD.Dispose()
            objAbtD2.Dispose()
            objAbtD3.Dispose()
            objAbtD4.Dispose()
            objAbtD5.Dispose()
            objAbtD6.Dispose()

        End Try
    End Function

    ''' <summary>
    ''' Runs the given SELECT on _conAbsPlus and fills a table from it. A query that matches nothing
    ''' still produces the result's columns.
    ''' </summary>
    Public Function GetAbstractData(ByVal sqlString As String) As DataTable

        Dim objAbtData As DataTable = New DataTable
        Dim objCMD As OleDbCommand = New OleDbCommand
        Dim daAbstract As OleDbDataAdapter = New OleDbDataAdapter


        Try
            If _conAbsPlus.State = ConnectionState.Closed Then
                _conAbsPlus.Open()
            End If

            objCMD.Connection = _conAbsPlus
            objCMD.CommandText = sqlString

            daAbstract.SelectCommand = objCMD
            daAbstract.Fill(objAbtData)

            Return objAbtData

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetAbstractData", ex.Message, True)
            Throw ex
        Finally
            objAbtData.Dispose()
            daAbstract.Dispose()
            objCMD.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' For DynamicSSD
    ''' </summary>
    Public Function GetEditsetPreference(ByVal DisplayType As Integer) As DataTable

        ' Reads from _conCustom rather than _conAbsPlus. With no Try block, any failure reaches
        ' the caller without being written to Log.
        Dim objCMD As OleDbCommand = New OleDbCommand("select * from preferences where displayid =" & DisplayType.ToString)
        Dim objData As New DataTable
        Dim objDA As New OleDbDataAdapter

        If _conCustom.State = ConnectionState.Closed Then
            _conCustom.Open()
        End If

        objCMD.Connection = _conCustom
        objDA.SelectCommand = objCMD
        objDA.Fill(objData)

        Return objData
    End Function

    ''' <summary>
    ''' Returns the DisplayID of the preference row flagged with APDEFAULT = -1, the value Access
    ''' stores for True. ExecuteScalar takes the first column of the first row, so if several rows
    ''' are flagged, the first one returned wins.
    ''' </summary>
    Public Function GetDefaultDisplayType() As Integer
        Dim objCMD As New OleDbCommand
        Dim defaultDisplayType As Integer = 0
        Try
            If _conCustom.State <> ConnectionState.Open Then _conCustom.Open()

            objCMD.Connection = _conCustom
            objCMD.CommandText = "SELECT DisplayID FROM PREFERENCES WHERE APDEFAULT=-1"

            ' When no row is flagged, the scalar is Nothing, the comparison is False and 0 is
            ' returned. Convert.ToInt16 throws for a DisplayID above 32767.
            If (objCMD.ExecuteScalar > 0) Then
                defaultDisplayType = Convert.ToInt16(objCMD.ExecuteScalar)
            End If
            Return defaultDisplayType
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetDefaultEditset", ex.Message, True)
            Throw ex
        Finally
            objCMD.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Reads the whole Derived_Field table over the connection the caller supplies, opening it only
    ''' if it is closed.
    ''' </summary>
    Public Function GetDerivedField(ByVal objConn As OleDbConnection) As DataTable

        Dim objDVData As DataTable = New DataTable
        Dim objCMD As OleDbCommand = New OleDbCommand
        Dim daDF As OleDbDataAdapter = New OleDbDataAdapter


        Try
            If objConn.State = ConnectionState.Closed Then
                objConn.Open()
            End If
            objCMD.Connection = objConn
            objCMD.CommandText = "SELECT * FROM Derived_Field"

            daDF.SelectCommand = objCMD
            daDF.Fill(objDVData)
            Return objDVData
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetDerivedField", ex.Message, True)
            Throw ex
        Finally
            objDVData.Dispose()
            daDF.Dispose()
            objCMD.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Returns the UserPreference rows for one user through a positional parameter. A Nothing
    ''' userid is sent as an empty string. The bare Throw keeps the original stack trace.
    ''' </summary>
    Public Function GetUserPreference(ByVal userid As String) As DataTable

        Dim objPrefData As DataTable = New DataTable("UserPreference")
        Dim objCMD As OleDbCommand = New OleDbCommand
        Dim daUserPref As OleDbDataAdapter = New OleDbDataAdapter


        Try
            If _conAbsPlus.State = ConnectionState.Closed Then
                _conAbsPlus.Open()
            End If

            objCMD.Connection = _conAbsPlus

            objCMD.CommandText = "SELECT * FROM UserPreference WHERE USERID=?"
            objCMD.Parameters.AddWithValue("@UserID", If(userid, ""))

            daUserPref.SelectCommand = objCMD
            daUserPref.Fill(objPrefData)
            Return objPrefData

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetUserPreference", ex.Message, True)
            Throw
        Finally
            objPrefData.Dispose()
            daUserPref.Dispose()
            objCMD.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Adds a user and preference pair only if it is not already stored, so repeated calls create
    ''' no duplicates. The user id is trimmed, and a Nothing userid fails at Trim, where the error
    ''' is logged and rethrown.
    ''' </summary>
    Public Sub SaveUserPreference(ByVal userid As String, ByVal PreferenceID As Integer)
        Dim objDT As New DataTable
        Dim objDT_Check As New DataTable
        Dim objCMD As OleDbCommand = New OleDbCommand
        Dim daUserPref As OleDbDataAdapter = New OleDbDataAdapter

        Try
            If _conAbsPlus.State = ConnectionState.Closed Then
                _conAbsPlus.Open()
            End If
            objCMD.Connection = _conAbsPlus

            'first, check first if user has already the prefrenceID
            objCMD.CommandText = "SELECT * FROM UserPreference WHERE USERID=? AND PreferenceID=?"
            objCMD.Parameters.AddWithValue("@UserID", userid.Trim)
            objCMD.Parameters.AddWithValue("@PreferenceID", PreferenceID)
            daUserPref.SelectCommand = objCMD
            daUserPref.Fill(objDT_Check)

            If objDT_Check.Rows.Count = 0 Then
                ' The INSERT reuses the command's two existing parameters. Its placeholders follow
                ' the same UserID, PreferenceID order, so the SELECT's values bind correctly.
                objCMD.CommandText = "INSERT INTO UserPreference (UserID, PreferenceID) VALUES (?, ?)"
                objCMD.Connection = _conAbsPlus
                objCMD.ExecuteNonQuery()
            End If

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.SaveUserPreference", ex.Message, True)
            Throw ex

        End Try
    End Sub


    ''' <summary>
    ''' Deletes the matching user and preference pair. If no row matches, nothing happens and no
    ''' error is raised.
    ''' </summary>
    Public Sub DeletePreference(ByVal userid As String, ByVal PreferenceID As Integer)
        Dim objDT As New DataTable
        Dim objDT_Check As New DataTable
        Dim objCMD As OleDbCommand = New OleDbCommand
        Dim daUserPref As OleDbDataAdapter = New OleDbDataAdapter

        Try
            If _conAbsPlus.State = ConnectionState.Closed Then
                _conAbsPlus.Open()
            End If

            objCMD.CommandText = "DELETE FROM UserPreference WHERE USERID=? AND PreferenceID=?"
            objCMD.Parameters.AddWithValue("@UserID", userid.Trim)
            objCMD.Parameters.AddWithValue("@PreferenceID", PreferenceID)
            objCMD.Connection = _conAbsPlus
            objCMD.ExecuteNonQuery()

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.DeletePreference", ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Returns the active Field_Exclusion_DynamicSSDI rows over the caller's connection, ordered by
    ''' NAACCRItemNumber. The connection is opened only if it is closed.
    ''' </summary>
    Public Function GetFieldListToExclude(ByVal objConn As OleDbConnection) As DataTable
        Dim objCMD As New OleDbCommand()
        Dim objADP As New OleDbDataAdapter()
        Dim objFieldExcludeDT As New DataTable
        Try
            If objConn.State = ConnectionState.Closed Then
                objConn.Open()
            End If
            objCMD.Connection = objConn
            objCMD.CommandText = "SELECT * FROM Field_Exclusion_DynamicSSDI WHERE IsActive=True " & " ORDER BY NAACCRItemNumber"
            objADP.SelectCommand = objCMD
            objADP.Fill(objFieldExcludeDT)

            Return objFieldExcludeDT

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetFieldExclusionList", ex.Message, True)
            Throw
        Finally
            objFieldExcludeDT.Dispose()
            objADP.Dispose()
            objCMD.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Returns the active Field_Value_Clear rows over the caller's connection, ordered by
    ''' NAACCRItemNumber, following the same pattern as GetFieldListToExclude.
    ''' </summary>
    Public Function GetFieldListToClearValue(ByVal objConn As OleDbConnection) As DataTable
        Dim objCMD As New OleDbCommand()
        Dim objADP As New OleDbDataAdapter()
        Dim objSSDIFieldClearDT As New DataTable
        Try

            If objConn.State = ConnectionState.Closed Then
                objConn.Open()
            End If
            objCMD.Connection = objConn
            objCMD.CommandText = "SELECT * FROM Field_Value_Clear WHERE IsActive=True " & "ORDER BY NAACCRItemNumber"
            objADP.SelectCommand = objCMD
            objADP.Fill(objSSDIFieldClearDT)

            Return objSSDIFieldClearDT

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetFieldSSDIValueClearList", ex.Message, True)
            Throw
        Finally
            objSSDIFieldClearDT.Dispose()
            objADP.Dispose()
            objCMD.Dispose()
        End Try

    End Function


End Class
