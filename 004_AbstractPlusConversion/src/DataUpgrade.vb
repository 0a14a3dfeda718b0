' Converts and stores abstract records held as fixed-width text buffers, where a dictionary
' DataTable gives each field's name, 1-based ColumnStart, FieldLength and a code saying which of
' several abstracts tables holds it. ReadAbstractIntoBuffer reads one record's rows from six
' tables and lays each field into a space-filled buffer using the previous dictionary.
' SaveConvertedAbstract slices a buffer with the current dictionary and writes the fields back
' with batched, parameterized UPDATEs inside one transaction. The ConvertAbstract methods first
' run CheckRequriedFile, then prepare dictionary values or message text. All database work goes
' through shared connections and dictionaries on GlobalVariables, which must be set up before
' these methods run, and failures are logged and rethrown.
Imports AbstractPlus.Utility
Imports AbstractPlus.XMLAbstract
Imports AbstractPlus.InterOp
Imports AbstractPlus.Entities

Imports System.IO
Imports System.Text
Imports System.Data.OleDb
Imports System.Collections.Generic

''' <summary>
''' Holds only the version string given at construction; every other piece of state its methods read
''' or write lives on GlobalVariables or in locals.
''' </summary>
Public Class DataUpgrade

    ''' <summary>
    ''' Version string passed on to Version210 when ConvertAbstract builds it.
    ''' </summary>
    Dim naaccrVersion As String

    Public Sub New(ByVal currNAACCRVersion As String)
        naaccrVersion = currNAACCRVersion

    End Sub

    ''' <summary>
    ''' Looks for each listed file in the process's current directory, not necessarily the
    ''' executable's folder. Returns True only when all files are found. On the first missing file
    ''' it throws an Exception whose message is "Missing " plus the name, and the ByRef filename has
    ''' already been set to that name so a caller can report it.
    ''' </summary>
    Public Function CheckRequriedFile(ByRef filename As String) As Boolean
        Dim arrValidations(1) As String
        Dim strCurrentDir As String = Environment.CurrentDirectory
        Dim strFilePath As String = String.Empty

        Try
            arrValidations(0) = "cstage0205.dll"
            arrValidations(1) = "nconv21.dll"

            ' filename is overwritten on every pass, so after a successful run it holds the last
            ' name checked.
            For Each requiredFile As String In arrValidations
                strFilePath = Path.Combine(strCurrentDir, requiredFile)
                filename = requiredFile

                If Not File.Exists(strFilePath) Then
                    Throw New Exception("Missing " & requiredFile)
                End If


            Next
            Return True

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Prepares dictionary row values for the record in strBufferPre. The steps run in a fixed
    ''' order: open the shared Custom connection, check the required files, load the datamove rows
    ''' over the Master connection, then fetch the dictionary for the user initials taken from the
    ''' buffer. intTrace records how far it got, so the log entry written on failure shows the last
    ''' step reached.
    ''' </summary>
    Public Function ConvertAbstract(ByVal strBufferPre As String, ByVal recordno As Integer, ByRef strMsgBuff As String, ByRef IsConverted As Boolean, ByRef IsReviewRequired As Boolean) As String
        Dim crosswalkPath As String = "NAACCR v21 XML RP-8"
        ' Resolved against Environment.CurrentDirectory, as in CheckRequriedFile, so changing the
        ' working directory changes which file is used.
        Dim edit45Path As String = Path.Combine(Environment.CurrentDirectory, "EDITS\NAACCR_V21_08-31-2020.smf")
        Dim dal As New DataAccessLayer
        Dim strSourceWork As New StringBuilder
        Dim objDict As New NAACCRDictionary()
        Dim v210 As New Version210(naaccrVersion, crosswalkPath, edit45Path)
        Dim objAppSettings As New ApplicationSetting()
        Dim intColumnStart As Integer
        Dim dtDictionary As DataTable
        Dim intColNum As Integer, isChangeMade As Boolean
        Dim NameValue As String = String.Empty
        Dim itemValues As String = String.Empty
        Dim strValueFromFMP As String = String.Empty
        Dim intTrace As Integer
        Dim swRAWXMLMessage As TextWriter = Nothing
        Dim objUserInfo As New UserInformation
        Dim strRequiredFilename As String = String.Empty
        Try
            ' Opened only when not already open. Nothing in this method closes it, so it stays
            ' open after the method returns.
            If GlobalVariables.dbConn.Custom.State <> ConnectionState.Open Then
                GlobalVariables.dbConn.Custom.Open()
            End If
            Dim arrValidations(8) As String
            arrValidations(0) = "nconv130.dll"
            arrValidations(1) = "nconv140.dll"
            arrValidations(2) = "nconv150.dll"
            arrValidations(3) = "nconv160.dll"
            arrValidations(4) = "nconv180.dll"


            arrValidations(5) = "cstage.dll"

            arrValidations(6) = "AbstractPlus.Autoupdate.exe"
            arrValidations(7) = "AbstractPlus.Autoupdate1.exe"
            arrValidations(8) = "AbstractPlus.Autoupdate2.exe"

            If Not CheckRequriedFile(strRequiredFilename) Then

                MessageBox.Show("Missing " & strRequiredFilename, "Checking required file", MessageBoxButtons.OK)
                Application.Exit()
            End If

            Dim dtDataMove As New DataTable
            Dim dtskIp As New OleDbDataAdapter
            Dim cmdSkipInfo As New OleDbCommand
            Dim strDelimiter As String = String.Empty
            Dim strBufferPost As String

            If GlobalVariables.dbConn.Master.State <> ConnectionState.Open Then
                GlobalVariables.dbConn.Master.Open()
            End If
            cmdSkipInfo.Connection = GlobalVariables.dbConn.Master
            ' Rows come back in descending item-number order and fill dtDataMove.
            cmdSkipInfo.CommandText = "select * from datamove order by naaccr_item_no desc"
            dtskIp.SelectCommand = cmdSkipInfo
            dtskIp.Fill(dtDataMove)
            ' Selects the dictionary table name that GetDictionary reads below.
            objAppSettings.DictionaryTable = "NCCRV210"


            intColNum = 1

            ' The initials are the three characters at 0-based offsets 756 to 758 of the buffer. A
            ' buffer shorter than 759 characters makes Substring throw, and that exception is
            ' logged and rethrown.
            objUserInfo.Initials = strBufferPre.Substring(756, 3)


            ' The rows of the returned table are updated in place by the loop below.
            dtDictionary = objDict.GetDictionary(objAppSettings.DictionaryTable, intColNum, GlobalVariables.dbConn.Custom, objUserInfo.Initials, False)

            For Each dr In dtDictionary.Rows
                ' A row needs both FieldStart and FieldStop. If either is blank, the row is
                ' logged, a message names which bound is missing, and the row's FieldValue is left
                ' unchanged.
                If (dr("FieldStart").ToString().Trim() = "" Or dr("FieldStop").ToString().Trim() = "") Then
                    'Write to log
                    GlobalVariables.log.Write("AbstractPlus.Conversion\DataUpgrade.ConvertAbstract", "Invalid Column Start and Column Stop for field " + dr("FieldName").ToString(), True)

                    If dr("FieldStart").ToString().Trim() = "" And dr("FieldStop").ToString().Trim() = "" Then
                        MessageBox.Show("Invalid Column Start and Column Stop for field " + dr("FieldName").ToString())
                    ElseIf dr("FieldStart").ToString().Trim() = "" Then
                        MessageBox.Show("Invalid Column Start for field " + dr("FieldName").ToString())
                    ElseIf dr("FieldStop").ToString().Trim() = "" Then
                        MessageBox.Show("Invalid Column Stop for field " + dr("FieldName").ToString())
                    End If
                    Continue For
                End If
                ' Rows with a null prompt type are left as they are. Only prompt type X has its
                ' special characters replaced with spaces.
                If Not IsDBNull(dr("FieldPromptType")) Then
                    If (dr("FieldPromptType") = "X") Then
                        itemValues = StringHandlers.ReplaceSpecialCharWithSpace(itemValues)
                    End If
                End If

                ' For the AbsRefID row, a non-zero intColumnStart replaces the value with its
                ' decimal text. At zero, the current value is kept.
                If dr("FieldName") = "AbsRefID" Then
                    If intColumnStart <> 0 Then
                        itemValues = CStr(intColumnStart)
                    End If
                End If
                ' Single quotes are doubled, so O'Neil becomes O''Neil, the form a quoted SQL
                ' literal needs.
                dr("FieldValue") = itemValues.ToString.Replace("'", "''")

                intTrace = 12
            Next
            ' NameValue is written out only when it is non-blank and the writer exists, and only
            ' that case sets isChangeMade.
            If NameValue.Trim <> String.Empty Then
                If Not swRAWXMLMessage Is Nothing Then
                    Dim input As String = NameValue.Trim.ToString()
                    swRAWXMLMessage.WriteLine(NameValue.ToString)
                    isChangeMade = True
                End If
                intTrace = 15
            End If
            Return strBufferPost
        Catch ex As Exception
            'Write to log
            GlobalVariables.log.Write("AbstractPlus.Conversion\DataUpgrade.ConvertAbstract", ex.Message + vbCrLf + " Trace : " & intTrace, True)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns absBuffer unchanged. Its effects are setting GlobalVariables.g_iCSCalculation to 7
    ''' and appending lines to the ByRef strMsgBuff. intTrace steps mark progress for the error log.
    ''' </summary>
    Public Function ConvertAbstract_V160(absBuffer As String, recordno As Integer, ByRef strMsgBuff As String, ByRef IsConverted As Boolean, ByRef IsReviewRequired As Boolean) As String
        Dim syncAbstractEntity As Long
        'Create Object
        Dim strSourceWork As New StringBuilder

        Dim intPhysicianLineNos As Integer
        Dim intInfectiousLineNos As Integer
        Dim intMorphItemLineNos As Integer

        Dim strWorkRecord As String
        Dim intTrace As Integer
        Dim swRAWXMLMessage As TextWriter = Nothing
        ' Filled with spaces to the application's configured record length.
        Dim strEdit45StatusMessages As String = Space(GlobalVariables.g_objApp.RecordLength)
        Dim strRequiredFilename As String = String.Empty
        Try
            Dim arrValidations(4) As String
            arrValidations(0) = "nconv130.dll"
            arrValidations(0) = "nconv140.dll"


            arrValidations(1) = "cstage.dll"

            arrValidations(2) = "AbstractPlus.Autoupdate.exe"
            arrValidations(3) = "AbstractPlus.Autoupdate1.exe"
            arrValidations(4) = "AbstractPlus.Autoupdate2.exe"

            If Not CheckRequriedFile(strRequiredFilename) Then

                MessageBox.Show("Missing " & strRequiredFilename, "Checking required file", MessageBoxButtons.OK)
                Application.Exit()
            End If


            'Initialize variables and object
            syncAbstractEntity = 0

            intTrace = 1

            intTrace = 2

            ' This is set on GlobalVariables, so the value 7 remains after this method returns and
            ' is seen by any later reader.
            GlobalVariables.g_iCSCalculation = 7

            intTrace = 3

            intTrace = 4

            ' Each header column is followed by a comma and a tab, and the heading Sequence #
            ' appears twice.
            strSourceWork.Append("Record #," & vbTab & "Patient ID," & vbTab & "Sequence #," & vbTab & "Over-ride CS," & vbTab & "Reporting Facility," & vbTab & "Accession # Hospital," & vbTab & "Sequence #," & vbTab & "Date of Diagnosis," & vbTab & "Schema," & vbTab & "Code Derived SS2000," & vbTab & "Review Type 3e SS2000 Blank Other")

            If intPhysicianLineNos > 0 Then
                intTrace = 5
                For i As Integer = 1 To intPhysicianLineNos
                    ' Each message line starts as 1200 spaces, is passed through TrimNulls and
                    ' ends with CRLF, so strMsgBuff grows by one line per counted item.
                    strWorkRecord = Space(1200)
                    strMsgBuff = strMsgBuff & StringHandlers.TrimNulls(strWorkRecord) & vbCrLf
                Next i
                intTrace = 6
            End If

            intTrace = 7
            If intInfectiousLineNos > 0 Then
                intTrace = 8

                intTrace = 9

                For i As Integer = 1 To intInfectiousLineNos
                    strWorkRecord = Space(1200)

                    strMsgBuff = strMsgBuff & StringHandlers.TrimNulls(strWorkRecord) & vbCrLf
                Next i

                intTrace = 10

            End If

            Return absBuffer
        Catch ex As Exception
            'Write to log
            GlobalVariables.log.Write("AbstractPlus.Conversion\DataUpgrade.ConvertAbstract", " Trace : " & intTrace & vbCrLf & ex.Message, True)
            Throw ex
        Finally

        End Try


    End Function

    ''' <summary>
    ''' Writes every field of the current dictionary from absBuffer into the rows whose absrefid
    ''' equals Absrefid, grouping the columns by target table. All UPDATEs share one command and one
    ''' ReadCommitted transaction on ConAbsPlus. Either every table is updated and committed, or any
    ''' exception rolls back the whole save, which is then logged and rethrown. Returns True on
    ''' success.
    ''' </summary>
    Public Function SaveConvertedAbstract(absBuffer As String, Absrefid As Integer) As Boolean
        Dim fieldNameStr As String = String.Empty
        Dim fieldValueStr As String = String.Empty
        Dim strTableName As String = String.Empty

        Dim strAbsTable1UpdateSQL As String = String.Empty
        Dim strAbsTable2UpdateSQL As String = String.Empty
        Dim strAbsTable3UpdateSQL As String = String.Empty
        Dim strAbsTable4UpdateSQL As String = String.Empty
        Dim strAbsTable5UpdateSQL As String = String.Empty

        Dim commandToExecute As New OleDbCommand

        Dim tab1Index As Integer
        Dim tab2Index As Integer
        Dim tab3Index As Integer
        Dim tab4Index As Integer
        Dim tab5Index As Integer

        Dim tab1Values As New List(Of String)
        Dim tab2Values As New List(Of String)
        Dim tab3Values As New List(Of String)
        Dim tab4Values As New List(Of String)
        Dim tab5Values As New List(Of String)

        ' A table's pending SET list is flushed once it reaches this many columns, which bounds
        ' each statement's parameter count. With 250 table-1 fields, UPDATEs run after the 100th
        ' and the 200th field, and the last 50 go in the flush after the loop.
        Dim maxItemsToBeUpdate As Integer = 100

        Dim dbTran As OleDbTransaction = Nothing
        Dim CRSWhereClause As String
        Dim dr As Object
        Dim rowCounter As Integer
        Try
            ' A newly created command never carries a transaction, so one is begun on every call.
            If commandToExecute.Transaction Is Nothing Then
                dbTran = GlobalVariables.dal.ConAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)
            End If

            commandToExecute.Connection = GlobalVariables.dal.ConAbsPlus
            commandToExecute.Transaction = dbTran

            rowCounter = 0

            For Each dr In GlobalVariables.objDictionary_Current.Rows
                rowCounter = rowCounter + 1

                Debug.Print("Counter " + rowCounter.ToString())

                fieldNameStr = dr("FieldName")

                ' ColumnStart is 1-based, hence the minus one: ColumnStart 10 with FieldLength 3
                ' takes the characters at indices 9 to 11. A field reaching past the end of
                ' absBuffer makes Substring throw, which rolls back the save.
                fieldValueStr = absBuffer.Substring(CInt(dr("ColumnStart") - 1), CInt(dr("FieldLength")))
                ' Only trailing spaces are removed. Leading spaces and zeros stay part of the
                ' stored value.
                fieldValueStr = RTrim(fieldValueStr)

                ' The dictionary table's name decides which column holds the table code: NCCRV180
                ' uses CRSAbsTable and NCCRV210 uses APAbsTable.
                If GlobalVariables.objDictionary_Current.TableName = "NCCRV180" Then
                    CRSWhereClause = "CRSAbsTable"
                ElseIf GlobalVariables.objDictionary_Current.TableName = "NCCRV210" Then
                    CRSWhereClause = "APAbsTable"
                End If

                ' Codes 1, 2, 4, 8 and 16 map to ABSTRACTS through ABSTRACTS_5. A field with any
                ' other code matches no case and is not saved.
                Select Case dr(CRSWhereClause)
                    Case 1
                        strTableName = "abstracts"
                        If strAbsTable1UpdateSQL = "" Then
                            ' OleDb parameters are positional, so the order of the "= ?"
                            ' placeholders must match the order in which values are added to
                            ' tab1Values. Both grow together here.
                            strAbsTable1UpdateSQL = "UPDATE ABSTRACTS SET " + fieldNameStr + " = ?"
                        Else
                            strAbsTable1UpdateSQL = strAbsTable1UpdateSQL + ", " + fieldNameStr + " = ?"
                        End If
                        tab1Values.Add(fieldValueStr)
                        tab1Index = tab1Index + 1
                        If tab1Index = maxItemsToBeUpdate Then
                            ' ExecuteUpdate clears tab1Values after running, so the SQL text and
                            ' the counter are reset here to keep the next batch in step.
                            ExecuteUpdate(commandToExecute, Absrefid, strAbsTable1UpdateSQL, tab1Values)
                            strAbsTable1UpdateSQL = ""
                            tab1Index = 0
                        End If

                    Case 2
                        strTableName = "abstracts_2"
                        If strAbsTable2UpdateSQL = "" Then
                            strAbsTable2UpdateSQL = "UPDATE ABSTRACTS_2 SET " + fieldNameStr + " = ?"
                        Else
                            strAbsTable2UpdateSQL = strAbsTable2UpdateSQL + ", " + fieldNameStr + " = ?"
                        End If
                        tab2Values.Add(fieldValueStr)
                        tab2Index = tab2Index + 1
                        If tab2Index = maxItemsToBeUpdate Then
                            ExecuteUpdate(commandToExecute, Absrefid, strAbsTable2UpdateSQL, tab2Values)
                            strAbsTable2UpdateSQL = ""
                            tab2Index = 0
                        End If

                    Case 4
                        strTableName = "abstracts_3"

                        If strAbsTable3UpdateSQL = "" Then
                            strAbsTable3UpdateSQL = "UPDATE ABSTRACTS_3 SET " + fieldNameStr + " = ?"
                        Else
                            strAbsTable3UpdateSQL = strAbsTable3UpdateSQL + ", " + fieldNameStr + " = ?"
                        End If
                        tab3Values.Add(fieldValueStr)
                        tab3Index = tab3Index + 1
                        If tab3Index = maxItemsToBeUpdate Then
                            ExecuteUpdate(commandToExecute, Absrefid, strAbsTable3UpdateSQL, tab3Values)
                            strAbsTable3UpdateSQL = ""
                            tab3Index = 0
                        End If

                    Case 8
                        strTableName = "abstracts_4"

                        If strAbsTable4UpdateSQL = "" Then
                            strAbsTable4UpdateSQL = "UPDATE ABSTRACTS_4 SET " + fieldNameStr + " = ?"
                        Else
                            strAbsTable4UpdateSQL = strAbsTable4UpdateSQL + ", " + fieldNameStr + " = ?"
                        End If
                        tab4Values.Add(fieldValueStr)
                        tab4Index = tab4Index + 1
                        If tab4Index = maxItemsToBeUpdate Then
                            ExecuteUpdate(commandToExecute, Absrefid, strAbsTable4UpdateSQL, tab4Values)
                            strAbsTable4UpdateSQL = ""
                            tab4Index = 0
                        End If

                    Case 16
                        strTableName = "abstracts_5"
                        If strAbsTable5UpdateSQL = "" Then
                            strAbsTable5UpdateSQL = "UPDATE ABSTRACTS_5 SET " + fieldNameStr + " = ?"
                        Else
                            strAbsTable5UpdateSQL = strAbsTable5UpdateSQL + ", " + fieldNameStr + " = ?"
                        End If
                        tab5Values.Add(fieldValueStr)
                        tab5Index = tab5Index + 1
                        If tab5Index = maxItemsToBeUpdate Then
                            ExecuteUpdate(commandToExecute, Absrefid, strAbsTable5UpdateSQL, tab5Values)
                            strAbsTable5UpdateSQL = ""
                            tab5Index = 0
                        End If
                End Select
            Next

            ' Flushes any partial batch, table by table. A table with no fields in the dictionary
            ' gets no statement.
            If tab1Index > 0 Then
                ExecuteUpdate(commandToExecute, Absrefid, strAbsTable1UpdateSQL, tab1Values)
            End If

            If tab2Index > 0 Then
                ExecuteUpdate(commandToExecute, Absrefid, strAbsTable2UpdateSQL, tab2Values)
            End If

            If tab3Index > 0 Then
                ExecuteUpdate(commandToExecute, Absrefid, strAbsTable3UpdateSQL, tab3Values)
            End If

            If tab4Index > 0 Then
                ExecuteUpdate(commandToExecute, Absrefid, strAbsTable4UpdateSQL, tab4Values)
            End If

            If tab5Index > 0 Then
                ExecuteUpdate(commandToExecute, Absrefid, strAbsTable5UpdateSQL, tab5Values)
            End If


            ' Commit happens only after every table's statements have succeeded.
            If Not dbTran Is Nothing Then
                dbTran.Commit()
            End If

            Return True
        Catch ex As Exception
            If Not dbTran Is Nothing Then
                dbTran.Rollback()
            End If
            'Write to log
            GlobalVariables.log.Write("AbstractPlus.Conversion\DataUpgrade.SaveConvertedAbstract", ex.Message, True)
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Rebinds the command's parameters from values in list order and runs the statement through
    ''' the other overload. It then clears values, so the caller's list is empty for its next batch.
    ''' Clearing Parameters first keeps a previous batch's values out of this statement.
    ''' </summary>
    Private Function ExecuteUpdate(cmd As OleDbCommand, AbsrefID As Integer, sql As String, values As List(Of String)) As Boolean
        cmd.Parameters.Clear()
        For Each value As String In values
            cmd.Parameters.AddWithValue("?", value)
        Next
        ExecuteUpdate(cmd, AbsrefID, sql)
        values.Clear()
        Return True
    End Function

    ''' <summary>
    ''' Appends a WHERE clause on absrefid built from the integer, so the key needs no parameter and
    ''' the placeholders are exactly the SET values. Reopens ConAbsPlus if it is closed and assigns
    ''' it to the command, leaving the command's Transaction as the caller set it. Errors are logged
    ''' and rethrown.
    ''' </summary>
    Private Function ExecuteUpdate(cmd As OleDbCommand, AbsrefID As Integer, sql As String) As Boolean
        Try
            If GlobalVariables.dal.ConAbsPlus.State <> ConnectionState.Open Then
                GlobalVariables.dal.ConAbsPlus.Open()
            End If
            cmd.Connection = GlobalVariables.dal.ConAbsPlus
            sql = sql & " WHERE absrefid = " & AbsrefID
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            Return True

        Catch ex As Exception

            'Write to log
            GlobalVariables.log.Write("AbstractPlus.Conversion\DataUpgrade.ExecuteUpdate", ex.Message, True)
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Appends one line to a fixed log file, prefixed with the current date and time and a tab. Any
    ''' error is shown in a message box and is not rethrown, so a failure here never reaches the
    ''' caller.
    ''' </summary>
    Public Sub WriteToFile(content As String)
        Try
            Dim sw As StreamWriter
            sw = My.Computer.FileSystem.OpenTextFileWriter("C:\RegPlus\AbstractPlus\Logs\System\Data_Conversion.log", True)
            sw.WriteLine(Date.Now & vbTab & content)
            sw.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fixed-width buffer for one abstract. It reads the absrefid row from each of six
    ''' abstracts tables, then copies the matching column for every row of the previous dictionary
    ''' into that field's ColumnStart and FieldLength slot. Values are zero-padded, cleaned of
    ''' special characters and cut or padded to length as the dictionary says, and the record's
    ''' absrefid is stamped into the buffer last.
    ''' </summary>
    Public Function ReadAbstractIntoBuffer(absrefid As Integer) As String
        'Read Abstracts, Abstracts_2, Abstracts_3,  Abstracts_4, Abstracts_5, Abstracts_6 table into the dataset
        Dim dsAbstracts(5) As DataTable
        Dim cmd As New OleDbCommand
        Dim da As New OleDbDataAdapter
        Dim fieldName As String
        Dim strItemValue As String
        Dim columnStart As Integer
        Dim columnLength As Integer
        Dim absTable As String
        Try
            If GlobalVariables.dal.ConAbsPlus.State <> ConnectionState.Open Then
                GlobalVariables.dal.ConAbsPlus.Open()
            End If
            cmd.Connection = GlobalVariables.dal.ConAbsPlus
            cmd.CommandText = "select * from abstracts where absrefid = " & absrefid
            dsAbstracts(0) = New DataTable
            ' One command and one adapter are reused. Each Fill goes into a fresh DataTable at the
            ' index that the table codes below select.
            da.SelectCommand = cmd
            da.Fill(dsAbstracts(0))

            cmd.CommandText = "select * from abstracts_2 where absrefid = " & absrefid
            dsAbstracts(1) = New DataTable
            da.SelectCommand = cmd
            da.Fill(dsAbstracts(1))

            cmd.CommandText = "select * from abstracts_3 where absrefid = " & absrefid
            dsAbstracts(2) = New DataTable
            da.SelectCommand = cmd
            da.Fill(dsAbstracts(2))

            cmd.CommandText = "select * from abstracts_4 where absrefid = " & absrefid
            dsAbstracts(3) = New DataTable
            da.SelectCommand = cmd
            da.Fill(dsAbstracts(3))

            cmd.CommandText = "select * from abstracts_5 where absrefid = " & absrefid
            dsAbstracts(4) = New DataTable
            da.SelectCommand = cmd
            da.Fill(dsAbstracts(4))

            cmd.CommandText = "select * from abstracts_6 where absrefid = " & absrefid
            dsAbstracts(5) = New DataTable
            da.SelectCommand = cmd
            da.Fill(dsAbstracts(5))

            strItemValue = String.Empty
            Dim bufferStr As String
            ' Every slot starts as spaces, so fields skipped below stay blank. The length must
            ' cover the largest ColumnStart + FieldLength - 1 in the dictionary, or Remove throws.
            bufferStr = Space(24194)

            ' Unlike SaveConvertedAbstract, this method always takes the table code from
            ' APAbsTable, whatever the dictionary's name.
            absTable = "APAbsTable"

            For Each oRow As DataRow In GlobalVariables.objDictionary_Prev.Rows
                columnStart = CInt(oRow("ColumnStart"))
                columnLength = CInt(oRow("FieldLength"))
                fieldName = CStr(oRow("FieldName"))
                ' The codes 1, 2, 4, 8, 16 and 32 select dsAbstracts 0 through 5, and each case
                ' reads row 0. A table with no row for this absrefid therefore throws, and the
                ' error is logged and rethrown. Unknown codes give an empty value, which is
                ' skipped next.
                Select Case oRow(absTable)
                    Case 1
                        strItemValue = dsAbstracts(0).Rows(0).Item(oRow("FieldName")).ToString()
                    Case 2
                        strItemValue = dsAbstracts(1).Rows(0).Item(oRow("FieldName")).ToString()
                    Case 4
                        strItemValue = dsAbstracts(2).Rows(0).Item(oRow("FieldName")).ToString()
                    Case 8
                        strItemValue = dsAbstracts(3).Rows(0).Item(oRow("FieldName")).ToString()
                    Case 16
                        strItemValue = dsAbstracts(4).Rows(0).Item(oRow("FieldName")).ToString()
                    Case 32
                        strItemValue = dsAbstracts(5).Rows(0).Item(oRow("FieldName")).ToString()
                    Case Else
                        strItemValue = String.Empty
                End Select

                ' Chr(0) characters are removed before the empty test, so a value made only of
                ' nulls is skipped and its slot stays blank.
                strItemValue = strItemValue.Replace(Chr(0), "")

                If strItemValue = "" Then Continue For

                ' Justification Y left-pads with zeros to FieldLength, so 42 in a 5-wide field
                ' becomes 00042. For RepHosp and RegistryID a whitespace-only value is left as it
                ' is, while for other fields it becomes all zeros: three spaces in a 3-wide field
                ' give 000. A trimmed value longer than FieldLength gives StrDup a negative count,
                ' which throws.
                If Not IsDBNull(oRow("Justification")) Then
                    If oRow("Justification") = "Y" Then
                        If oRow("FieldName") = "RepHosp" Or oRow("FieldName") = "RegistryID" Then
                            If strItemValue.Trim.Length > 0 Then
                                strItemValue = StrDup(oRow("FieldLength") - strItemValue.Trim.Length, "0") & strItemValue.Trim
                            End If
                        Else
                            strItemValue = StrDup(oRow("FieldLength") - strItemValue.Trim.Length, "0") & strItemValue.Trim
                        End If
                    End If
                End If


                If Not IsDBNull(oRow("Prompting")) Then
                    If oRow("Prompting") = "X" Then
                        strItemValue = StringHandlers.ReplaceSpecialChars(strItemValue)
                    End If
                End If
                ' Cutting here and PadRight below make the value exactly columnLength long, so the
                ' Remove and Insert swap one slot without shifting any later column.
                If strItemValue.Length > columnLength Then
                    strItemValue = strItemValue.Substring(0, columnLength)
                End If

                strItemValue = strItemValue.PadRight(columnLength)


                ' ColumnStart is 1-based: ColumnStart 1 with length 10 replaces indices 0 to 9.
                bufferStr = bufferStr.Remove(columnStart - 1, columnLength)
                bufferStr = bufferStr.Insert(columnStart - 1, strItemValue)

            Next
            ' absrefid is left-justified in 10 characters, so 123 becomes "123" plus seven spaces.
            ' It is written over 0-based indices 604 to 613 after all dictionary fields, so it
            ' overwrites any field sharing those positions.
            strItemValue = absrefid.ToString.PadRight(10, " ")

            bufferStr = bufferStr.Remove(604, 10)
            bufferStr = bufferStr.Insert(604, strItemValue)
            Return bufferStr
        Catch ex As Exception
            'Write to log
            GlobalVariables.log.Write("AbstractPlus.Conversion\DataUpgrade.ReadAbstractIntoBuffer", ex.Message, True)
            Throw ex
        End Try
    End Function

End Class
