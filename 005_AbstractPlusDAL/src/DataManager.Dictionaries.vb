' Builds DataTables that describe record-layout fields from a dictionary table read through the
' shared _conCustom OleDb connection, keeping rows by their ctl_array_ap value. The display-aware
' GetDictionary overload also reads DisplayFields and CriticalFields for one display ID to fill in
' defaults and a critical flag, while the other GetDictionary overload and GetCaseDictionary copy
' dictionary rows without those lookups. GetControlTable returns raw dictionary rows,
' GetExtractDictionary turns field names into empty columns, and GetPrintDataCountDictionary lists
' audited display fields with zeroed error counters. Each Try block logs through Log.Write and
' rethrows. The reader-based methods need _conCustom already open, since only the first
' GetDictionary opens it.
Imports System.Data.OleDb
Imports AbstractPlus.Entities
Imports AbstractPlus.Utility
Imports XMLExchangePlus
Imports System.IO
Imports AbstractPlus.Logger

Partial Public Class DataManager
#Region " Fields "

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' This procedure adds display list information for a user and Template to the  data table 
    '''  which becomes part of the customizable dataset.
    ''' </summary>
    Public Function GetDictionary(strDictionaryTable As String, iDisplayID As Integer, User As String) As DataTable
        ' The result table is named after the display ID as text, so display 7 yields a table
        ' named "7". Every column below is created with a name only, which makes its DataType
        ' String, so numbers, booleans and dates assigned later are stored as text.
        Dim dtConfiguration As New DataTable(CStr(iDisplayID))
        Dim dcFieldName As New DataColumn("FieldName")
        Dim dcFieldNumber As New DataColumn("FieldNumber")
        Dim dcFieldDescription As New DataColumn("FieldDescription")
        Dim dcFieldStart As New DataColumn("FieldStart")
        Dim dcFieldLength As New DataColumn("FieldLength")
        Dim dcFieldStop As New DataColumn("FieldStop")
        Dim dcFieldGridRow As New DataColumn("FieldGridRow")
        Dim dcFieldJustify As New DataColumn("FieldJustify")
        Dim dcFieldPromptType As New DataColumn("FieldPromptType")
        Dim dcFieldPromptIndex As New DataColumn("FieldPromptIndex")
        Dim dcAuditPromptValue As New DataColumn("AuditPromptValue")
        Dim dcFieldAbstractTable As New DataColumn("FieldAbstractTable")
        Dim dcFieldInvisible As New DataColumn("FieldInvisible")
        Dim dcFieldProtected As New DataColumn("FieldProtected")
        Dim dcFieldValue As New DataColumn("FieldValue")
        Dim dcFieldAlias As New DataColumn("FieldAlias")
        Dim dcFieldEditHandle As New DataColumn("FieldEditHandle")
        Dim dcCritial As New DataColumn("FieldCritical")
        Dim dcDefault As New DataColumn("FieldDefault")

        Dim drConfiguration As DataRow
        Dim oDBcommand As OleDbCommand
        Dim dsCustom As New DataSet("NAACCRDataset")
        Dim dtDictionary As New DataTable("DictionaryTable")
        Dim drFixedRecordTable As DataRow
        Dim dtDisplayFields As New DataTable("DisplayFields")
        Dim dtCriticalFields As New DataTable("CriticalFields")
        Dim strFieldName As String
        Dim iFindCtl As Integer

        Try
            ' This overload opens the shared connection itself when it is closed. The adapters
            ' then leave it open, because Fill closes only a connection that it opened itself.
            If _conCustom.State = ConnectionState.Closed Then _conCustom.Open()
            ' ADD RECORD FROM NEW DICTIONARY (TABLE) WHICH HAS  A COLUMN SPECIFYING THE CONTROL ARRAY INDEX (ctl_array_ap)
            oDBcommand = New OleDbCommand("SELECT * " &
                                          "FROM " & strDictionaryTable.Trim() & " " &
                                           "WHERE  ctl_array_ap <> 0", _conCustom)
            ' The trimmed table name is concatenated into the SQL text, so strDictionaryTable must
            ' name an existing table. Rows whose ctl_array_ap is zero or null fail the WHERE test
            ' and never reach the result.
            Dim oDBAdapter As New OleDbDataAdapter(oDBcommand)
            oDBAdapter.Fill(dtDictionary)
            
            ' Each following query re-checks the connection state before it runs.
            If _conCustom.State = ConnectionState.Closed Then _conCustom.Open()
            oDBcommand.Connection = _conCustom

            ' Loads the field list for the display. Only its DisplayID and Naaccr_Item_No columns
            ' are used below, to decide which dictionary rows receive defaults.
            oDBcommand = New OleDbCommand("SELECT * FROM DisplayFields WHERE displayfields.displayID = " & iDisplayID, _conCustom)
            Dim oDBAdapter2 As New OleDbDataAdapter(oDBcommand)

            oDBAdapter2.Fill(dtDisplayFields)

            If _conCustom.State = ConnectionState.Closed Then _conCustom.Open()
            oDBcommand.Connection = _conCustom
            ' Critical fields for the same display drive the FieldCritical flag in the last loop.
            oDBcommand = New OleDbCommand("SELECT * FROM CriticalFields WHERE displayid = " & iDisplayID, _conCustom)
            Dim oDBAdapter3 As New OleDbDataAdapter(oDBcommand)

            oDBAdapter3.Fill(dtCriticalFields)

            dtConfiguration.Columns.Add(dcFieldName)
            dtConfiguration.Columns.Add(dcFieldNumber)
            dtConfiguration.Columns.Add(dcFieldDescription)
            dtConfiguration.Columns.Add(dcFieldStart)
            dtConfiguration.Columns.Add(dcFieldLength)
            dtConfiguration.Columns.Add(dcFieldStop)
            dtConfiguration.Columns.Add(dcFieldGridRow)
            dtConfiguration.Columns.Add(dcFieldJustify)
            dtConfiguration.Columns.Add(dcFieldPromptType)
            dtConfiguration.Columns.Add(dcFieldPromptIndex)
            dtConfiguration.Columns.Add(dcAuditPromptValue)
            dtConfiguration.Columns.Add(dcFieldAbstractTable)
            dtConfiguration.Columns.Add(dcFieldInvisible)
            dtConfiguration.Columns.Add(dcFieldProtected)
            dtConfiguration.Columns.Add(dcFieldValue)
            dtConfiguration.Columns.Add(dcFieldAlias)
            dtConfiguration.Columns.Add(dcFieldEditHandle)
            dtConfiguration.Columns.Add(dcCritial)
            dtConfiguration.Columns.Add(dcDefault)

            ' The table is added to dsCustom and returned from there, so it stays attached to that
            ' DataSet. A caller must remove it from dsCustom's Tables before adding it to a
            ' different DataSet.
            dsCustom.Tables.Add(dtConfiguration)
            
            ' Copies each dictionary row into the configuration shape. FieldValue starts empty,
            ' FieldInvisible is False, and FieldGridRow and FieldEditHandle start at -1. A null
            ' APAbsTable or Alias becomes an empty string, while the other columns copy as they
            ' come, DBNull included.
            For Each drFixedRecordTable In dtDictionary.Rows
                drConfiguration = dtConfiguration.NewRow

                drConfiguration.Item("FieldName") = drFixedRecordTable.Item("FieldName")
                drConfiguration.Item("FieldNumber") = drFixedRecordTable.Item("NAACCR_Item_No")
                drConfiguration.Item("FieldDescription") = drFixedRecordTable.Item("Description")
                drConfiguration.Item("FieldValue") = String.Empty
                drConfiguration.Item("FieldLength") = drFixedRecordTable.Item("FieldLength")
                drConfiguration.Item("FieldStart") = drFixedRecordTable.Item("ColumnStart")
                drConfiguration.Item("FieldStop") = drFixedRecordTable.Item("ColumnStop")
                drConfiguration.Item("FieldJustify") = drFixedRecordTable.Item("Justification")
                drConfiguration.Item("FieldPromptType") = drFixedRecordTable.Item("Prompting")
                drConfiguration.Item("FieldPromptIndex") = drFixedRecordTable.Item("PromptingValue")
                drConfiguration.Item("AuditPromptValue") = drFixedRecordTable.Item("AuditPromptValue")
                drConfiguration.Item("FieldAbstractTable") = IIf(IsDBNull(drFixedRecordTable.Item("APAbsTable")),
                                                                 String.Empty, drFixedRecordTable.Item("APAbsTable"))
                drConfiguration.Item("FieldInvisible") = False
                drConfiguration.Item("FieldProtected") = drFixedRecordTable.Item("Protected")
                drConfiguration.Item("FieldGridRow") = -1
                drConfiguration.Item("FieldAlias") = IIf(IsDBNull(drFixedRecordTable.Item("Alias")),
                                                         String.Empty, drFixedRecordTable.Item("Alias"))
                drConfiguration.Item("FieldEditHandle") = -1
                dtConfiguration.Rows.Add(drConfiguration)
            Next

            ' iFindCtl starts at zero and is incremented at the end of each pass, so
            ' Rows(iFindCtl) and drConfiguration refer to the same row throughout this loop.
            For Each drConfiguration In dtConfiguration.Rows
                ' A field counts as displayed when DisplayFields holds a row with this display ID
                ' and item number. For display 3 and FieldNumber " 390" the filter becomes
                ' "DisplayID = 3 AND Naaccr_Item_No= 390". Rows not on the display keep a null
                ' FieldDefault and an empty FieldValue.
                If dtDisplayFields.Select("DisplayID = " & iDisplayID & " AND Naaccr_Item_No= " & dtConfiguration.Rows(iFindCtl)("fieldnumber").ToString.Trim).Length <> 0 Then
                    ' No row has had FieldDefault set yet, so this stores an empty string, and the
                    ' emptiness test that follows passes for every displayed field.
                    dtConfiguration.Rows(iFindCtl)("FieldDefault") = IIf(IsDBNull(drConfiguration.Item("FieldDefault")), String.Empty, drConfiguration.Item("FieldDefault").ToString())

                    'Fill in creation control fields
                    If String.IsNullOrEmpty(drConfiguration("FieldDefault").ToString()) Then

                        strFieldName = drConfiguration.Item("fieldnumber")

                        ' Only the item numbers listed get a generated default. Any other number
                        ' leaves FieldDefault empty, and FieldValue is still set from it after the
                        ' Select.
                        Select Case strFieldName
                            Case "10"
                                dtConfiguration.Rows(iFindCtl)("FieldDefault") = "A"
                            Case "50"
                                dtConfiguration.Rows(iFindCtl)("FieldDefault") = App.RecordVersion
                            Case "570"
                                ' The user name passed in becomes the default only when the
                                ' application setting allows auto-fill. Otherwise the default
                                ' stays empty.
                                If App.AutoFillAbstractor Then
                                    dtConfiguration.Rows(iFindCtl)("FieldDefault") = User
                                End If
                            Case "2100"
                                ' Today's date as eight digits: four for the year, then two each
                                ' for the month and the day.
                                dtConfiguration.Rows(iFindCtl)("FieldDefault") = Format(Today, "yyyyMMdd")
                            Case "2170"
                                If String.Format("{0}", dtConfiguration.Rows(iFindCtl)("FieldDefault")) = String.Empty Then
                                    ' Builds "AP " followed by the running application's Major,
                                    ' Minor, Build and MinorRevision numbers, separated by dots.
                                    dtConfiguration.Rows(iFindCtl)("FieldDefault") = "AP " & String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)
                                End If
                            Case "10011"
                                ' Because the column is String typed, the current date and time is
                                ' kept as text, and the 0 below is kept as "0".
                                dtConfiguration.Rows(iFindCtl)("FieldDefault") = Date.Now
                            Case "10012"
                                dtConfiguration.Rows(iFindCtl)("FieldDefault") = 0
                        End Select

                        ' Copies the default, generated or empty, into FieldValue. String.Format
                        ' turns a null or DBNull into an empty string, so FieldValue is never null
                        ' for displayed rows.
                        dtConfiguration.Rows(iFindCtl)("FieldValue") = String.Format("{0}", drConfiguration.Item("FieldDefault"))
                    End If
                End If
                iFindCtl += 1
            Next
            'LOOP THROUGH AND LABEL CRITICAL FIELDS

            For iFindCtl = 0 To dtConfiguration.Rows.Count - 1
                ' iFindCtl is reused from zero as a plain index. A field gets 1 when
                ' CriticalFields lists its item number for this display and 0 otherwise, so every
                ' row ends with a FieldCritical value. Here the item number goes into the filter
                ' untrimmed, unlike the display filter above.
                If dtCriticalFields.Select("displayID = " & iDisplayID & " AND naaccr_item_no= " & dtConfiguration.Rows(iFindCtl)("fieldnumber")).Length > 0 Then
                    dtConfiguration.Rows(iFindCtl)("FieldCritical") = 1
                Else
                    dtConfiguration.Rows(iFindCtl)("FieldCritical") = 0
                End If
            Next

            ' Tables(0) is dtConfiguration, the only table added to dsCustom.
            Return dsCustom.Tables(0)
        Catch ex As Exception
            ' Logs under the method's name and then rethrows, so callers still receive the
            ' failure.
            Log.Write("AbstractPlus.DAL\DataManager.GetDictionary", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Retrieves control table from user DB
    ''' </summary>
    ''' <param name="ControlTableName">Name of control table</param>
    Public Function GetControlTable(ControlTableName As String) As DataTable
        ' Relies on the adapter to open and close _conCustom when it is closed, so this works
        ' whether or not another method has opened the connection.
        Dim command As New OleDbCommand
        Dim dt As New DataTable
        Dim adapter As New OleDbDataAdapter

        Try
            ' Because of the OR, a row is returned whenever ctl_array_ap is not null, zero
            ' included. Only null rows are dropped, which differs from the nonzero filter used by
            ' the other methods.
            command.CommandText = String.Format("SELECT * FROM {0} WHERE ctl_array_ap <> 0 OR  ctl_array_ap Is Not Null", ControlTableName)
            command.Connection = _conCustom

            adapter.SelectCommand = command

            adapter.Fill(dt)

            Return dt
        Catch ex As Exception
            ' The log entry adds the SQL text after the message, which records the table name that
            ' was requested.
            Log.Write("AbstractPlus.DAL\DataManager.GetControlTable", ex.Message + vbCrLf + adapter.SelectCommand.CommandText, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' GET DICTIONARY INFORMATION FOR A REQUESTED DEPARTMENT THAT IS ON THE APPRIPA.MDB FILE
    ''' </summary>
    Public Function GetDictionary(strDictionaryTable As String, User As String) As DataTable
        ' Reads the dictionary through a forward-only reader, so _conCustom must already be open
        ' when this is called. The reader is closed in Finally even when reading fails.
        Dim drCol As OleDbDataReader = Nothing
        Dim dssam As New DataSet("NAACCRDataset")
        ' The result is a free-standing table named Dictionary with eighteen columns. It has no
        ' FieldEditHandle, FieldCritical or FieldDefault column, which the other overload and
        ' GetCaseDictionary provide.
        Dim dtConfiguration As New DataTable("Dictionary")
        Dim dcFieldName As New DataColumn("FieldName")
        Dim dcFieldNumber As New DataColumn("FieldNumber")
        Dim dcFieldDescription As New DataColumn("FieldDescription")
        Dim dcFieldStart As New DataColumn("FieldStart")
        Dim dcFieldLength As New DataColumn("FieldLength")
        Dim dcFieldStop As New DataColumn("FieldStop")
        Dim dcFieldGridRow As New DataColumn("FieldGridRow")
        Dim dcFieldJustify As New DataColumn("FieldJustify")
        Dim dcFieldPromptType As New DataColumn("FieldPromptType")
        Dim dcFieldPromptIndex As New DataColumn("FieldPromptIndex")
        Dim dcAuditPromptValue As New DataColumn("AuditPromptValue")
        Dim dcFieldPatientTable As New DataColumn("FieldPatientTable")
        Dim dcFieldMedicalsumTable As New DataColumn("FieldMedicalsumTable")
        Dim dcFieldAbstractTable As New DataColumn("FieldAbstractTable")
        Dim dcFieldInvisible As New DataColumn("FieldInvisible")
        Dim dcFieldProtected As New DataColumn("FieldProtected")
        Dim dcFieldValue As New DataColumn("FieldValue")
        Dim dcFieldAlias As New DataColumn("FieldAlias")
        Dim dcFieldEditHandle As New DataColumn("FieldEditHandle")
        Dim dcCritial As New DataColumn("FieldCritical")
        Dim dcDefault As New DataColumn("FieldDefault")
        Dim drConfiguration As DataRow
        ' Holds the name of the row being read, so the error log can point at the field that
        ' failed.
        Dim strField As String = ""

        Try
            Dim cmaccr As OleDbCommand = New OleDbCommand(String.Format("SELECT * FROM {0} WHERE  ctl_array_ap <> 0", strDictionaryTable), _conCustom)
            
            drCol = cmaccr.ExecuteReader()
            
            dtConfiguration.Columns.Add(dcFieldName)
            dtConfiguration.Columns.Add(dcFieldNumber)
            dtConfiguration.Columns.Add(dcFieldDescription)
            dtConfiguration.Columns.Add(dcFieldStart)
            dtConfiguration.Columns.Add(dcFieldLength)
            dtConfiguration.Columns.Add(dcFieldStop)
            dtConfiguration.Columns.Add(dcFieldGridRow)
            dtConfiguration.Columns.Add(dcFieldJustify)
            dtConfiguration.Columns.Add(dcFieldPromptType)
            dtConfiguration.Columns.Add(dcFieldPromptIndex)
            dtConfiguration.Columns.Add(dcAuditPromptValue)
            dtConfiguration.Columns.Add(dcFieldAbstractTable)
            dtConfiguration.Columns.Add(dcFieldPatientTable)
            dtConfiguration.Columns.Add(dcFieldMedicalsumTable)
            dtConfiguration.Columns.Add(dcFieldInvisible)
            dtConfiguration.Columns.Add(dcFieldProtected)
            dtConfiguration.Columns.Add(dcFieldValue)
            dtConfiguration.Columns.Add(dcFieldAlias)

            While drCol.Read()
                drConfiguration = dtConfiguration.NewRow()
                strField = drCol("FieldName").ToString
                drConfiguration.Item("FieldName") = drCol.Item("FieldName")
                drConfiguration.Item("FieldNumber") = drCol.Item("NAACCR_Item_No")
                drConfiguration.Item("FieldDescription") = drCol.Item("Description")
                drConfiguration.Item("FieldValue") = String.Empty
                drConfiguration.Item("FieldLength") = drCol.Item("FieldLength")
                drConfiguration.Item("FieldStart") = drCol.Item("ColumnStart")
                drConfiguration.Item("FieldStop") = drCol.Item("ColumnStop")
                ' Unlike the other builders, this overload turns a null Justification, Prompting
                ' or PromptingValue into an empty string instead of copying DBNull.
                drConfiguration.Item("FieldJustify") = IIf(IsDBNull(drCol.Item("Justification")),
                                                           "", drCol.Item("Justification"))
                drConfiguration.Item("FieldPromptType") = IIf(IsDBNull(drCol.Item("Prompting")),
                                                              "", drCol.Item("Prompting"))
                drConfiguration.Item("FieldPromptIndex") = IIf(IsDBNull(drCol.Item("PromptingValue")),
                                                               "", drCol.Item("PromptingValue"))
                drConfiguration.Item("AuditPromptValue") = IIf(IsDBNull(drCol.Item("AuditPromptValue")),
                                                               String.Empty, drCol.Item("AuditPromptValue"))
                drConfiguration.Item("FieldAbstractTable") = IIf(IsDBNull(drCol.Item("APAbsTable")),
                                                                 String.Empty, drCol.Item("APAbsTable"))
                drConfiguration.Item("FieldInvisible") = False
                drConfiguration.Item("FieldProtected") = drCol.Item("Protected")
                drConfiguration.Item("FieldGridRow") = -1
                drConfiguration.Item("FieldAlias") = IIf(IsDBNull(drCol.Item("Alias")),
                                                         String.Empty, drCol.Item("Alias"))
                ' FieldPatientTable and FieldMedicalsumTable exist only in this overload. They
                ' always start as 0, stored as the text "0".
                drConfiguration.Item("FieldPatientTable") = 0
                drConfiguration.Item("FieldMedicalsumTable") = 0
                dtConfiguration.Rows.Add(drConfiguration)
            End While

            ' Closing here frees the connection before the table is returned. The close in Finally
            ' guards the failure path.
            drCol.Close()
            Return dtConfiguration
        Catch ex As Exception
            ' Appends the last field name read, or an empty string if the failure came before the
            ' first row.
            Log.Write("AbstractPlus.DAL\DataManager.GetDictionary", ex.Message + vbCrLf + strField, True)
            Throw ex
        Finally
            If drCol IsNot Nothing Then drCol.Close()
        End Try
    End Function

    ''' <summary>
    ''' THE DICTIONARY PROVIDES PROPERTIES ABOUT EACH FIELD, AND IS DOWNLOADED FROM AN APSAM FILE THAT HAS BEEN 
    ''' UPDATED TO THE LATEST RELEASE.
    ''' </summary>
    ''' <param name="strDictionaryTable">DICTIONARY TABLE NAME (e.g., dictionary_new)</param>
    Public Function GetCaseDictionary(strDictionaryTable As String) As DataTable
        ' Produces the same nineteen columns as the display-aware GetDictionary, but with no
        ' display lookups: FieldDefault is always an empty string and FieldCritical is left null.
        ' _conCustom must already be open for ExecuteReader.
        Dim dsDictionary As New DataSet("NAACCRDataset")
        Dim drCol As OleDbDataReader = Nothing
        Dim dtDictionary As New DataTable("Dictionary")
        Dim drDictionaryRecord As DataRow
        Dim dcFieldName As New DataColumn("FieldName")
        Dim dcFieldNumber As New DataColumn("FieldNumber")
        Dim dcFieldDescription As New DataColumn("FieldDescription")
        Dim dcFieldStart As New DataColumn("FieldStart")
        Dim dcFieldLength As New DataColumn("FieldLength")
        Dim dcFieldStop As New DataColumn("FieldStop")
        Dim dcFieldGridRow As New DataColumn("FieldGridRow")
        Dim dcFieldJustify As New DataColumn("FieldJustify")
        Dim dcFieldPromptType As New DataColumn("FieldPromptType")
        Dim dcFieldPromptIndex As New DataColumn("FieldPromptIndex")
        Dim dcAuditPromptValue As New DataColumn("AuditPromptValue")
        Dim dcFieldAbstractTable As New DataColumn("FieldAbstractTable")
        Dim dcFieldInvisible As New DataColumn("FieldInvisible")
        Dim dcFieldProtected As New DataColumn("FieldProtected")
        Dim dcFieldValue As New DataColumn("FieldValue")
        Dim dcFieldAlias As New DataColumn("FieldAlias")
        Dim dcFieldEditHandle As New DataColumn("FieldEditHandle")
        Dim dcCritial As New DataColumn("FieldCritical")
        Dim dcDefault As New DataColumn("FieldDefault")

        Try
            'read fields from apsams
            Dim cmaccr As OleDbCommand = New OleDbCommand(String.Format("SELECT * FROM {0} WHERE ctl_array_ap <> 0", strDictionaryTable), _conCustom)
            drCol = cmaccr.ExecuteReader()
            
            dtDictionary.Columns.Add(dcFieldName)
            dtDictionary.Columns.Add(dcFieldNumber)
            dtDictionary.Columns.Add(dcFieldDescription)
            dtDictionary.Columns.Add(dcFieldStart)
            dtDictionary.Columns.Add(dcFieldLength)
            dtDictionary.Columns.Add(dcFieldStop)
            dtDictionary.Columns.Add(dcFieldGridRow)
            dtDictionary.Columns.Add(dcFieldJustify)
            dtDictionary.Columns.Add(dcFieldPromptType)
            dtDictionary.Columns.Add(dcFieldPromptIndex)
            dtDictionary.Columns.Add(dcAuditPromptValue)
            dtDictionary.Columns.Add(dcFieldAbstractTable)
            dtDictionary.Columns.Add(dcFieldInvisible)
            dtDictionary.Columns.Add(dcFieldProtected)
            dtDictionary.Columns.Add(dcFieldValue)
            dtDictionary.Columns.Add(dcFieldAlias)
            dtDictionary.Columns.Add(dcFieldEditHandle)
            dtDictionary.Columns.Add(dcCritial)
            dtDictionary.Columns.Add(dcDefault)

            ' Adding the table to dsDictionary means the returned table belongs to that DataSet,
            ' as in the display-aware overload.
            dsDictionary.Tables.Add(dtDictionary)


            While drCol.Read
                drDictionaryRecord = dtDictionary.NewRow()

                drDictionaryRecord("FieldName") = drCol("FieldName")
                drDictionaryRecord("FieldNumber") = drCol("NAACCR_Item_No")
                drDictionaryRecord("FieldDescription") = drCol("Description")
                drDictionaryRecord("FieldValue") = String.Empty
                drDictionaryRecord("FieldLength") = drCol("FieldLength")
                drDictionaryRecord("FieldStart") = drCol("ColumnStart")
                drDictionaryRecord("FieldStop") = drCol("ColumnStop")
                ' Justification, Prompting, PromptingValue and AuditPromptValue are copied without
                ' null checks, so a DBNull in the dictionary stays DBNull here.
                drDictionaryRecord("FieldJustify") = drCol("Justification")
                drDictionaryRecord("FieldPromptType") = drCol("Prompting")
                drDictionaryRecord("FieldPromptIndex") = drCol("PromptingValue")
                drDictionaryRecord("AuditPromptValue") = drCol("AuditPromptValue")

                drDictionaryRecord("FieldAbstractTable") = IIf(IsDBNull(drCol("APAbsTable")),
                                                               String.Empty, drCol("APAbsTable"))
                drDictionaryRecord("FieldDefault") = String.Empty
                drDictionaryRecord("FieldInvisible") = False
                drDictionaryRecord("FieldProtected") = drCol("Protected")
                drDictionaryRecord("FieldGridRow") = -1
                drDictionaryRecord("FieldAlias") = IIf(IsDBNull(drCol("Alias")),
                                                       String.Empty, drCol("Alias"))
                drDictionaryRecord("FieldEditHandle") = -1

                dtDictionary.Rows.Add(drDictionaryRecord)

            End While

            drCol.Close()

            Return dsDictionary.Tables(0)

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetCaseDictionary", ex.Message, True)
            ' There is no Finally block, so the reader is closed here on failure before
            ' rethrowing, and on the success path just before returning.
            If drCol IsNot Nothing Then drCol.Close()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Thid method creates an empty datatable containing the field name entries as defined by the dictionary.
    ''' </summary>
    ''' <param name="strDictionaryTable">DICTIONARY TABLE NAME (e.g., dictionary_new)</param>
    Public Function GetExtractDictionary(strDictionaryTable As String) As DataTable
        ' The result has no rows, only one String column per dictionary field, named by FieldName
        ' and added in reader order.
        Dim dtExtract As New DataTable("Extract")
        Dim dcFieldName As DataColumn
        Dim drCol As OleDbDataReader = Nothing

        Dim sqlcmd As New OleDbCommand

        Try
            ' Runs on _conCustom, which must already be open for ExecuteReader.
            sqlcmd.Connection = _conCustom
            sqlcmd.CommandText = String.Format("SELECT FieldName FROM {0} WHERE ctl_array_ap <> 0", strDictionaryTable)

            drCol = sqlcmd.ExecuteReader()

            While drCol.Read
                ' CStr fails on a null FieldName, and Columns.Add rejects a name already in the
                ' table. The dictionary's field names must therefore be non-null and distinct.
                dcFieldName = New DataColumn(CStr(drCol.Item("FieldName")))
                dtExtract.Columns.Add(dcFieldName)
            End While

            drCol.Close()
            Return dtExtract
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetExtractDictionary", ex.Message, True)
            ' Throw without an argument rethrows the caught exception with its original stack
            ' trace.
            Throw
        Finally
            dtExtract.Dispose()
            If drCol IsNot Nothing Then drCol.Close()
            sqlcmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' creates a datatable from an empty dictionary datatable
    ''' </summary>
    Public Function GetPrintDataCountDictionary(strDictionaryTable As String, DisplayID As Integer) As DataTable
        ' Joins DisplayFields with the dictionary on item number and keeps this display's fields
        ' that have a positive fieldsequence, a nonzero AuditField and a Prompting other than X,
        ' ordered by fieldsequence. Rows with a null Prompting are excluded too, since the
        ' comparison is unknown for null. DisplayID is formatted into the SQL as a number.
        Dim sqlcmd As New OleDbCommand(String.Format("SELECT FieldName, APAbsTable FROM displayfields, {0} WHERE {0}.naaccr_item_no = displayfields.naaccr_item_no AND displayid = {1} AND fieldsequence > 0 AND (AuditField <> 0) AND Prompting <> 'X' ORDER BY fieldsequence",
                                          strDictionaryTable, DisplayID), _conCustom)
        
        ' The reader is opened before the Try. A failing query or a closed connection therefore
        ' raises its error without the log entry written in Catch, and the Finally cleanup does
        ' not run.
        Dim drCol As OleDbDataReader = sqlcmd.ExecuteReader()
        Dim dtExtract As New DataTable("Extract")
        Dim dcFieldName = New DataColumn("FieldName")
        ' MinorErrors and MajorErrors are String columns, set to "0" for each field listed.
        Dim dcMinorErrors = New DataColumn("MinorErrors")
        Dim dcMajorErrors = New DataColumn("MajorErrors")
        Dim dcAbstractTable = New DataColumn("APAbsTable")
        dtExtract.Columns.Add(dcFieldName)
        dtExtract.Columns.Add(dcMinorErrors)
        dtExtract.Columns.Add(dcMajorErrors)
        dtExtract.Columns.Add(dcAbstractTable)
        Try
            While drCol.Read()
                Dim drRow = dtExtract.NewRow
                drRow("FieldName") = drCol.Item("FieldName")
                drRow("MinorErrors") = 0
                drRow("MajorErrors") = 0
                ' APAbsTable is copied without a null check, so a missing table name stays DBNull.
                drRow("APAbsTable") = drCol.Item("APAbsTable")
                dtExtract.Rows.Add(drRow)
            End While
            drCol.Close()

            Return dtExtract
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetPrintDataCountDictionary", ex.Message, True)
            Throw
        Finally
            dtExtract.Dispose()
            ' The reader may already be closed by the success path. This call repeats the close so
            ' that the failure path also releases the connection.
            drCol.Close()
            sqlcmd.Dispose()
        End Try
    End Function

#End Region
End Class
