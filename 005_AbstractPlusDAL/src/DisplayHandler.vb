' Data access for display definitions, field layouts, extract definitions, sections, projects and
' audit lookup tables, run as OleDb commands against three connections kept for the life of the
' object. _conCustom holds display settings, display fields, critical fields, edit exceptions,
' sections and extract fields, and supplies the name of the current control table. _conAbsPlus
' holds projects, abstracts and audit tables, and _conMaster supplies field messages. The layout
' builders read the control table name, join it to displayfields or ExtractFields, and copy reader
' columns into a DataTable built column by column, adding a hidden AbsRefID row when the
' definition lacks one. Catch blocks log the message through GlobalVariables.log and rethrow;
' GetDisplayIndex rethrows without logging, and GetDisplayFields has no handler.
Imports System.Data.OleDb

Partial Public Class DisplayHandler
#Region "Properties"
       Public Property pApp() As ApplicationSetting
           Get
               Return app
           End Get
           Set(ByVal value As ApplicationSetting)
               app = value
           End Set
       End Property
#End Region

#Region " Variables "
	Private app As ApplicationSetting
       ''' <summary>
       ''' Connection for Projects, Abstracts, AuditDiscrepancyTables and AuditDatabases, and for
       ''' the audit lookup tables that callers name; the constructor fills it from conLocal.
       ''' </summary>
       Private _conAbsPlus As OleDbConnection
       ''' <summary>
       ''' Connection for PREFERENCES, displayfields, criticalfields, sections, ExtractFields,
       ''' EditConfigExceptions and naaccrparameters, which supplies the current control table name;
       ''' AddExtractFields and SaveCriticalFields begin their transactions on it.
       ''' </summary>
       Private _conCustom As OleDbConnection
       ''' <summary>
       ''' Used only by GetAuditCommentDataEntryTable, for its FieldMessages lookups.
       ''' </summary>
       Private _conMaster As OleDbConnection
       ''' <summary>
       ''' Edit set name that AddDisplay writes into editsetname for every new display; a Nothing
       ''' value is stored as an empty string.
       ''' </summary>
       Private _defaultDisplaySet As String

       ''' <summary>
       ''' The connections the program hands over are new and closed: they are opened here, as
       ''' the members run their commands on them as given. The transactional methods need no
       ''' transaction pending on _conCustom.
       ''' </summary>
       Public Sub New(ByVal DefaultDisplaySet As String, ByVal conLocal As OleDbConnection, ByVal conCustom As OleDbConnection, ByVal conMaster As OleDbConnection)
           ' The members use the objects OpenConnection returns, and conLocal becomes _conAbsPlus
           ' rather than a connection of its own name.
           _conAbsPlus = OpenConnection(conLocal)
           _conCustom = OpenConnection(conCustom)
           _conMaster = OpenConnection(conMaster)
           _defaultDisplaySet = DefaultDisplaySet
       End Sub

       ''' <summary>
       ''' Edit-exception codes decoded by SaveEditExceptions. EE_NOSKIP and EE_SUPPRESS are matched
       ''' as whole values, and EE_SKIPEMPTY, EE_SKIPFAIL and EE_SUPPRESSWARN are tested as bits of
       ''' any other value, so 131 (128+2+1) sets suppresswarn, skipfail and skipempty together.
       ''' </summary>
       Const EE_NOSKIP = 0
       Const EE_SKIPEMPTY = 1
       Const EE_SKIPFAIL = 2
       Const EE_MULTIFIELD = 4
       Const EE_SUPPRESSWARN = 128
       Const EE_SUPPRESS = 8
       Const EE_NEVEREMPTY = 4
       Const EE_EDSETOPTION = 512
#End Region


#Region " Functions "
	''' <summary>
	''' Builds the audit-comment entry layout for one display. It adds one row per displayfields
	''' entry that is joined to the current control table, has a nonzero CTL_Array_AP and has a
	''' positive fieldsequence, in fieldsequence order. Each row carries its joined field messages
	''' and a 0 or 1 critical flag. A hidden AbsRefID row follows when the display has none.
	''' FieldValue and FieldDefault start empty, and display rows get a fixed FieldLength of 255.
	''' </summary>
	Public Function GetAuditCommentDataEntryTable(ByVal DisplayID As Integer) As DataTable
		Dim dtTable As New DataTable("ACommDisplayEntry")
		Dim colFieldName As New DataColumn("FieldName")
		Dim colFieldNumber As New DataColumn("FieldNumber")
		Dim colFieldValue As New DataColumn("FieldValue")
		Dim colFieldDefault As New DataColumn("FieldDefault")
		Dim colFieldIndex As New DataColumn("FieldIndex")
		Dim colFieldSection As New DataColumn("FieldSection")
		Dim colFieldInvisible As New DataColumn("FieldInvisible")
		Dim colFieldProtected As New DataColumn("FieldProtected")
		Dim colFieldLabel As New DataColumn("FieldLabel")
		Dim colFieldMessage As New DataColumn("FieldMessage")
		Dim colFieldCritical As New DataColumn("FieldCritical")
		Dim colFieldPrompting As New DataColumn("FieldPrompting")
		Dim colFieldLength As New DataColumn("FieldLength")
		Dim colFieldStart As New DataColumn("FieldStart")
		Dim colFieldStop As New DataColumn("FieldStop")
		Dim colPromptingValue As New DataColumn("PromptingValue")
		Dim colAuditPromptValue As New DataColumn("AuditPromptValue")
		Dim colFieldJustify As New DataColumn("FieldJustify")
		Dim colFieldAbstractTable As New DataColumn("FieldAbstractTable")

		Dim drRow As DataRow
		Dim iIndex As Integer
		Dim rdrDisplay, rdrMessages As OleDbDataReader
		rdrDisplay = Nothing : rdrMessages = Nothing

		' Column positions follow this Add order rather than the declaration order, which puts
		' FieldDefault after FieldProtected; anything reading these columns by index sees this
		' order.
		dtTable.Columns.Add(colFieldName)
		dtTable.Columns.Add(colFieldNumber)
		dtTable.Columns.Add(colFieldValue)
		dtTable.Columns.Add(colFieldIndex)
		dtTable.Columns.Add(colFieldSection)
		dtTable.Columns.Add(colFieldInvisible)
		dtTable.Columns.Add(colFieldProtected)
		dtTable.Columns.Add(colFieldDefault)
		dtTable.Columns.Add(colFieldLabel)
		dtTable.Columns.Add(colFieldMessage)
		dtTable.Columns.Add(colFieldCritical)
		dtTable.Columns.Add(colFieldPrompting)
		dtTable.Columns.Add(colFieldLength)
		dtTable.Columns.Add(colFieldStart)
		dtTable.Columns.Add(colFieldStop)
		dtTable.Columns.Add(colPromptingValue)
		dtTable.Columns.Add(colAuditPromptValue)
		dtTable.Columns.Add(colFieldJustify)
		dtTable.Columns.Add(colFieldAbstractTable)

           Dim comDisplay As New OleDbCommand("SELECT controltablename FROM naaccrparameters WHERE [current] = 1", _conCustom)
           ' comDisplay's reader stays open while messages are fetched, so messages go through
           ' this second command, on the master database that holds FieldMessages; its text is
           ' replaced for each field.
           Dim comMessages As New OleDbCommand("SELECT controltablename FROM naaccrparameters WHERE [current] = 1", _conMaster)
           Try

               ' sTable is placed into the later SQL as a table name, so every join here uses
               ' whichever control table is flagged current at call time.
               Dim sTable As String = comDisplay.ExecuteScalar
               Dim iFieldNumber As Integer
               Dim sFieldName, sMsg, sMessages As String
               Dim bHasAbsRefID As Boolean = False
               ' SELECT * over the join returns same-named columns from both tables, so
               ' displayfields' item number and protect flag are also selected under the aliases
               ' naaccr_item_no1 and Protected1, and the loop reads them through those aliases.
               comDisplay.CommandText = _
                   String.Format("SELECT *, displayfields.naaccr_item_no as naaccr_item_no1, displayfields.Protected as Protected1 FROM displayfields, {0} " & _
                       "WHERE {0}.naaccr_item_no = displayfields.naaccr_item_no AND displayid = {1} AND {0}.CTL_Array_AP <> 0 AND fieldsequence > 0 ORDER BY fieldsequence", sTable, DisplayID)

               ' Rows arrive in fieldsequence order and are appended in that order, so a display
               ' row's index in dtTable follows its sequence position.
               rdrDisplay = comDisplay.ExecuteReader
               While rdrDisplay.Read
                   iFieldNumber = rdrDisplay("naaccr_item_no1")
                   sFieldName = rdrDisplay("FieldName")
                   drRow = dtTable.NewRow
                   drRow("FieldNumber") = rdrDisplay("naaccr_item_no1")
                   drRow("FieldName") = rdrDisplay("FieldName")
                   drRow("FieldDefault") = String.Empty
                   drRow("FieldValue") = String.Empty
                   drRow("FieldInvisible") = rdrDisplay("Invisible")
                   ' sectionname, Description, Prompting and both prompt values are null-guarded
                   ' with IIf, and a missing label or prompting falls back to the field name.
                   ' Invisible, ColumnStart, ColumnStop, Justification and APAbsTable are copied
                   ' as they are, nulls included.
                   drRow("FieldSection") = IIf(IsDBNull(rdrDisplay("sectionname")), String.Empty, rdrDisplay("sectionname"))
                   ' A field is protected when the column read as Protected is true; otherwise the
                   ' display's own Protected1 setting decides. A display can therefore add
                   ' protection but cannot remove it where that column already sets it.
                   If CBool(rdrDisplay("Protected")) Then
                       drRow("FieldProtected") = rdrDisplay("Protected")
                   Else
                       drRow("FieldProtected") = rdrDisplay("Protected1")
                   End If

                   drRow("FieldLabel") = IIf(IsDBNull(rdrDisplay("Description")), sFieldName, rdrDisplay("Description"))
                   drRow("FieldPrompting") = IIf(IsDBNull(rdrDisplay("Prompting")), sFieldName, rdrDisplay("Prompting"))
                   ' Display rows always get 255 here, whatever FieldLength the control table
                   ' holds; only the AbsRefID fallback row copies the stored FieldLength.
                   drRow("FieldLength") = 255
                   drRow("FieldStart") = rdrDisplay("ColumnStart")
                   drRow("FieldStop") = rdrDisplay("ColumnStop")
                   drRow("PromptingValue") = IIf(IsDBNull(rdrDisplay("PromptingValue")), String.Empty, rdrDisplay("PromptingValue"))
                   drRow("AuditPromptValue") = IIf(IsDBNull(rdrDisplay("AuditPromptValue")), String.Empty, rdrDisplay("AuditPromptValue"))
                   drRow("FieldJustify") = rdrDisplay("Justification")
                   drRow("FieldAbstractTable") = rdrDisplay("APAbsTable")
                   ' Messages are joined with a newline before each one, so messages A and B give
                   ' newline+A+newline+B, and a field without messages gets an empty string.
                   sMsg = String.Empty
                   comMessages.CommandText = "SELECT Message FROM FieldMessages WHERE NAACCR_ITEM_NO = " & rdrDisplay("naaccr_item_no1")
                   ' Each rdrMessages is closed before the next field runs ExecuteReader on the
                   ' same command; if an exception interrupts the loop, the Finally closes the
                   ' last one.
                   rdrMessages = comMessages.ExecuteReader
                   While rdrMessages.Read
                       sMsg &= vbNewLine & rdrMessages("Message")
                   End While
                   drRow("FieldMessage") = sMsg
                   rdrMessages.Close()
                   dtTable.Rows.Add(drRow)
                   ' The check uses FieldName, so the fallback below runs only when no display row
                   ' is named exactly AbsRefID.
                   If rdrDisplay("FieldName") = "AbsRefID" Then
                       bHasAbsRefID = True
                   End If
               End While
               ' The display reader is closed before the critical-field pass because comDisplay is
               ' reused for those counts, and an OleDb command cannot run another statement while
               ' its reader is open.
               rdrDisplay.Close()
               For iIndex = 0 To dtTable.Rows.Count - 1
                   ' One COUNT query runs per row already in the table, and a count above zero
                   ' marks the field critical with 1, otherwise 0. Rows added by the AbsRefID
                   ' fallback come after this pass and keep a null FieldCritical.
                   comDisplay.CommandText = String.Format("SELECT COUNT(*) FROM criticalfields WHERE naaccr_item_no = {0} AND displayid = {1}", dtTable.Rows(iIndex).Item("fieldnumber"), DisplayID)
                   If comDisplay.ExecuteScalar > 0 Then
                       dtTable.Rows(iIndex).Item("FieldCritical") = 1
                   Else
                       dtTable.Rows(iIndex).Item("FieldCritical") = 0
                   End If
               Next

               ' The fallback reads AbsRefID straight from the control table, without the
               ' CTL_Array_AP or fieldsequence filters, and adds it invisible in section HIDDEN.
               ' It leaves FieldProtected, FieldDefault and AuditPromptValue unset, keeps the
               ' control table's FieldLength, and copies Description and Prompting without null
               ' guards.
               If Not bHasAbsRefID Then
                   comDisplay.CommandText = String.Format("SELECT * FROM {0} WHERE fieldname = 'AbsRefID'", sTable)
                   rdrDisplay = comDisplay.ExecuteReader

                   ' Every control-table row named AbsRefID is appended, one hidden row each.
                   While rdrDisplay.Read
                       drRow = dtTable.NewRow
                       drRow("FieldName") = rdrDisplay("FieldName")
                       drRow("FieldNumber") = rdrDisplay("NAACCR_Item_No")
                       drRow("FieldLabel") = rdrDisplay("Description")
                       drRow("FieldLength") = rdrDisplay("FieldLength")
                       drRow("FieldStart") = rdrDisplay("ColumnStart")
                       drRow("FieldStop") = rdrDisplay("ColumnStop")
                       drRow("FieldJustify") = rdrDisplay("Justification")
                       drRow("FieldPrompting") = rdrDisplay("Prompting")
                       drRow("PromptingValue") = rdrDisplay("PromptingValue")
                       drRow("FieldAbstractTable") = rdrDisplay("APAbsTable")
                       drRow("FieldInvisible") = True
                       drRow("FieldSection") = "HIDDEN"
                       drRow("FieldValue") = String.Empty
                       sMsg = String.Empty
                       comMessages.CommandText = "SELECT Message FROM FieldMessages WHERE NAACCR_ITEM_NO = " & rdrDisplay("naaccr_item_no")
                       rdrMessages = comMessages.ExecuteReader
                       While rdrMessages.Read
                           sMsg &= vbNewLine & rdrMessages("Message")
                       End While
                       drRow("FieldMessage") = sMsg
                       rdrMessages.Close()
                       dtTable.Rows.Add(drRow)
                   End While
                   rdrDisplay.Close()
               End If

			Return dtTable
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetAuditCommentDataEntryTable" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               dtTable.Dispose()
			If Not rdrDisplay Is Nothing Then rdrDisplay.Close()
			If Not rdrMessages Is Nothing Then rdrMessages.Close()
			comDisplay.Dispose()
               comMessages.Dispose()
           End Try
	End Function

	''' <summary>
	''' Removes a display's rows from displayfields, PREFERENCES, criticalfields and
	''' EditConfigExceptions, one DELETE after another with no transaction, so a failure partway
	''' leaves the earlier deletes in place. An ID with no rows is not an error; each statement
	''' simply affects nothing.
	''' </summary>
	Public Sub DeleteDisplay(ByVal DisplayID As Int32)
           Dim comDelete As New OleDbCommand("DELETE FROM displayfields WHERE displayid = " & DisplayID, _conCustom)
           Try
               comDelete.ExecuteNonQuery()
               comDelete.CommandText = "DELETE FROM PREFERENCES WHERE displayid = " & DisplayID
               comDelete.ExecuteNonQuery()
               comDelete.CommandText = "DELETE FROM criticalfields WHERE displayid = " & DisplayID
               comDelete.ExecuteNonQuery()
               comDelete.CommandText = "DELETE FROM EditConfigExceptions WHERE displayid = " & DisplayID
               comDelete.ExecuteNonQuery()
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.DeleteDisplay" & vbNewLine & ex.Message, True, False)
               Throw
           Finally

               comDelete.Dispose()
           End Try
	End Sub

       ''' <summary>
       ''' Lists displayid, displayname and StagingLibrary for one display type. IDs of 9000 and
       ''' above are left out unless bIncludeAll is set, the same cutoff GetNextDisplayID uses when
       ''' it chooses new IDs.
       ''' </summary>
       Public Function GetDisplayTypes(ByVal lDisplayType As Int64, Optional ByVal bIncludeAll As Boolean = False) As DataTable
           Dim comGetList As New OleDbCommand()
           comGetList.Connection = _conCustom
           Dim adGetList As New OleDbDataAdapter(comGetList)
           Dim dtList As New DataTable()
           Try
               If bIncludeAll Then
                   comGetList.CommandText = "SELECT displayid, displayname, StagingLibrary FROM PREFERENCES WHERE DisplayType = " & lDisplayType
               Else
                   comGetList.CommandText = "SELECT displayid, displayname, StagingLibrary FROM PREFERENCES WHERE DisplayID < 9000 AND DisplayType = " & lDisplayType
               End If
               adGetList.Fill(dtList)
               Return dtList
           Catch ex As Exception
               ' This call passes the command text along with the message, so a failing query is
               ' logged together with its SQL.
               GlobalVariables.log.Write("AbstractPlus.DAL\DisplayHandler.GetDisplayTypes", ex.Message & vbNewLine & comGetList.CommandText, True)
               Throw
           Finally
               dtList.Dispose()
               adGetList.Dispose()
               comGetList.Dispose()
           End Try
       End Function


       ''' <summary>
       ''' Returns one more than the highest display ID below 9000, so with IDs 1, 2 and 9001
       ''' present it returns 3; IDs of 9000 and up never enter the maximum. AddDisplay and
       ''' CopyDisplay call it just before their INSERT, and nothing reserves the number between the
       ''' two steps.
       ''' </summary>
       Public Function GetNextDisplayID() As Integer
           Dim comGetDisplayID As New OleDbCommand("SELECT max(displayid) FROM PREFERENCES WHERE DisplayID < 9000", _conCustom)
           Try
               Dim iDisplayID As Integer = comGetDisplayID.ExecuteScalar
               iDisplayID += 1
               Return iDisplayID
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetNextDisplayID" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comGetDisplayID.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' True when no PREFERENCES row has this exact name, whatever its DisplayType; a Nothing
       ''' name is checked as the empty string.
       ''' </summary>
       Public Function UniqueDisplayName(ByVal DisplayName As String) As Boolean
           Dim comNameCheck As New OleDbCommand("SELECT COUNT(*) FROM PREFERENCES WHERE DisplayName = ?", _conCustom)
           comNameCheck.Parameters.AddWithValue("@DisplayName", If(DisplayName, String.Empty))
           Try
               If comNameCheck.ExecuteScalar > 0 Then
                   Return False
               Else
                   Return True
               End If
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.UniqueDisplayName" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comNameCheck.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Creates a display of the given type under the next free ID and returns that ID, without
       ''' creating any displayfields rows. The fixed values set apdefault and ppdefault to 0, and
       ''' skipfail, runonopen, runonsave, BlindAudit and BlindAuditText to 1. They set
       ''' cscalculation to 2 and the remaining flags to 0, and editsetname comes from
       ''' _defaultDisplaySet.
       ''' </summary>
       Public Function AddDisplay(ByVal DisplayName As String, ByVal lDisplayType As Int64) As Integer
           Dim comAdd As New OleDbCommand()
           comAdd.Connection = _conCustom
           Try
               Dim iDisplayID As Integer = GetNextDisplayID()
               comAdd.CommandText = String.Format("INSERT INTO PREFERENCES (DisplayType, DisplayName, displayid, apdefault, ppdefault, skipfail, skipempty, suppresswarn, editsetname, cscalculation, runonopen, runonsave, runsingle, runonmove, runmulti, BlindAudit, BlindAuditText,SuppressInit) SELECT {0}, ?, {1}, 0, 0, 1, 0, 0, ?, 2, 1, 1, 0, 0, 0,1,1,0", lDisplayType, iDisplayID)
               ' OleDb binds ? placeholders by position, not by name, so these two AddWithValue
               ' calls must stay in the SQL's order: DisplayName, then editsetname.
               comAdd.Parameters.AddWithValue("@DisplayName", If(DisplayName, String.Empty))
               comAdd.Parameters.AddWithValue("@editsetname", If(_defaultDisplaySet, String.Empty))
               comAdd.ExecuteNonQuery()
               Return iDisplayID
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.AddDisplay" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comAdd.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Copies display DisplayID to a new ID under the given name and type and returns the new
       ''' ID. It copies the PREFERENCES settings with apdefault reset to 0, then the displayfields,
       ''' criticalfields and EditConfigExceptions rows. If the source has no PREFERENCES row, every
       ''' INSERT adds nothing, yet the new ID is still returned. The four statements run without a
       ''' transaction.
       ''' </summary>
       Public Function CopyDisplay(ByVal DisplayName As String, ByVal DisplayID As Integer, ByVal lDisplayType As Int64) As Integer
           Dim comAdd As New OleDbCommand()
           comAdd.Connection = _conCustom
           Try
               Dim iNewDisplayID As Integer = GetNextDisplayID()
               ' INSERT ... SELECT reads the source PREFERENCES row and replaces only type, name
               ' and ID. Every other setting, StagingLibrary included, carries over, except
               ' apdefault, which starts at 0.
               comAdd.CommandText = String.Format("INSERT INTO PREFERENCES (DisplayType, DisplayName, displayid, apdefault, ppdefault, skipfail, skipempty, suppresswarn, editsetname, cscalculation, runonopen, runonsave, runsingle, runonmove, runmulti, BlindAudit, BlindAuditText, SuppressInit, StagingLibrary) SELECT {0}, ?, {1}, 0, ppdefault, skipfail, skipempty, suppresswarn, editsetname, cscalculation, runonopen, runonsave, runsingle, runonmove, runmulti, BlindAudit, BlindAuditText, SuppressInit, StagingLibrary FROM PREFERENCES WHERE displayid = {2}", lDisplayType, iNewDisplayID, DisplayID)
               comAdd.Parameters.AddWithValue("@DisplayName", If(DisplayName, String.Empty))
               comAdd.ExecuteNonQuery()
               ' The later statements have no placeholders, so the DisplayName parameter is
               ' cleared before they run.
               comAdd.Parameters.Clear()
               ' Field rows keep their sequence, protection, default, visibility, section, label
               ' and audit flags; only DisplayID changes.
               comAdd.CommandText = String.Format("INSERT INTO displayfields (DisplayID, naaccr_item_no, fieldsequence, protected, DefaultVal, invisible, Sectionname, DisplayLabel, AuditField, AuditComments, AuditDiscrepancy ) SELECT {0}, naaccr_item_no, fieldsequence, protected, defaultval, invisible, Sectionname, DisplayLabel, AuditField, AuditComments, AuditDiscrepancy FROM displayfields WHERE displayid = {1}", iNewDisplayID, DisplayID)
               comAdd.ExecuteNonQuery()
               comAdd.CommandText = String.Format("INSERT INTO criticalfields (DisplayID, naaccr_item_no) SELECT {0}, naaccr_item_no FROM criticalfields WHERE displayid = {1}", iNewDisplayID, DisplayID)
               comAdd.ExecuteNonQuery()
               comAdd.CommandText = String.Format("INSERT INTO EditConfigExceptions (DisplayID, EditName, NoSkip, SkipEmpty, SkipFail, Suppress, SuppressWarn ) SELECT {0}, EditName, NoSkip, SkipEmpty, SkipFail, Suppress, SuppressWarn FROM EditConfigExceptions WHERE displayid = {1}", iNewDisplayID, DisplayID)
               comAdd.ExecuteNonQuery()
               Return iNewDisplayID
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.CopyDisplay" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comAdd.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Returns the display's name, or Nothing when no row matches; the shared connection is
       ''' reopened first if it has been closed.
       ''' </summary>
       Public Function GetDisplayName(ByVal DisplayID As Integer) As String
           Dim comGet As New OleDbCommand("SELECT displayname FROM PREFERENCES WHERE displayid = " & DisplayID, _conCustom)
           Try
               If _conCustom.State = ConnectionState.Closed Then _conCustom.Open()
               Return comGet.ExecuteScalar
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetDisplayName" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comGet.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Looks up a display ID by name and type. When nothing matches, ExecuteScalar yields
       ''' Nothing and the Integer conversion returns 0. Errors are rethrown without being logged.
       ''' </summary>
       Public Function GetDisplayIndex(ByVal DisplayName As String, ByVal lDisplayType As Int64) As Integer
           Dim comDisplayID As New OleDbCommand(String.Format("SELECT DisplayID FROM PREFERENCES WHERE displayname = ? AND DisplayType = {0}", lDisplayType), _conCustom)
           comDisplayID.Parameters.AddWithValue("@DisplayName", If(DisplayName, String.Empty))
           Try
               Return comDisplayID.ExecuteScalar
           Catch ex As Exception
               Throw
           Finally
               comDisplayID.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Replaces the field list of extract iExtract inside one transaction. It deletes all the
       ''' extract's rows, splits strItems on '|', and inserts each piece with a 1-based seq. The
       ''' last piece is never inserted, so the list must end with a bar. For example, '23|45|'
       ''' inserts 23 as seq 1 and 45 as seq 2, while '23' alone has no bar and is rejected before
       ''' anything is deleted.
       ''' </summary>
       Public Function AddExtractFields(ByVal iExtract As Int32, ByVal strItems As String, ByVal sExtractName As String) As Boolean
           Dim comDelete As New OleDbCommand("DELETE FROM ExtractFields WHERE ExtractID = " & iExtract, _conCustom)
           Dim sql As String, strInput As Object
           Dim traDisplay As OleDbTransaction
           Dim iNextItem As Integer
           ' The transaction starts before the Try so the Catch can always roll it back. Every
           ' statement runs through comDelete, whose Transaction is set once and stays attached as
           ' its CommandText changes.
           traDisplay = _conCustom.BeginTransaction()
           Dim iCount As Int32
           Try
               strInput = strItems.Split("|")
               ' UBound is 0 only when strItems contains no '|'. A Nothing strItems fails at Split
               ' inside the Try and is logged and rolled back like any other error.
               If UBound(strInput) = 0 Then
                   Throw New Exception("AddExtractFields: This Extract definition does not have any fields selected and cannot be saved.")
               End If
               comDelete.Transaction = traDisplay
               comDelete.ExecuteNonQuery()
               For iNextItem = 0 To UBound(strInput) - 1
                   ' Only iExtract and the sequence number go into the SQL text; the field and
                   ' extract name are positional parameters, cleared and added again for each row.
                   sql = iExtract & ", ?, ?, " & iNextItem + 1
                   comDelete.CommandText = String.Format("INSERT INTO ExtractFields (ExtractID, Field, ExtractName, seq) VALUES ({0})", sql)
                   comDelete.Parameters.Clear()
                   comDelete.Parameters.AddWithValue("@Field", CStr(strInput(iNextItem)))
                   comDelete.Parameters.AddWithValue("@ExtractName", If(sExtractName, String.Empty))

                   comDelete.ExecuteNonQuery()
                   iCount += 1
               Next
               If iCount > 0 Then
                   traDisplay.Commit()
                   Return True
               Else
                   traDisplay.Rollback()
                   Throw New Exception("AddExtractFields: Unexpected error encountered. No items were found to add to the Extract definition.")
               End If
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.AddExtractFields" & vbNewLine & ex.Message, True, False)
               GlobalVariables.log.Write("Transaction is rolling back", True, False)
               traDisplay.Rollback()
               Throw
           Finally
               comDelete.Dispose()
           End Try
       End Function


       ''' <summary>
       ''' Lists each distinct ExtractID and ExtractName pair in ExtractFields, ordered by ID; an
       ''' extract whose rows carry different names appears once per name.
       ''' </summary>
       Public Function GetExtractDefinitions() As DataTable
           Dim comGet As New OleDbCommand("SELECT Distinct ExtractID, ExtractName FROM ExtractFields ORDER BY ExtractID", _conCustom)
           Dim adGet As New OleDbDataAdapter(comGet)
           Dim dtDefinitions As New DataTable()
           Try
               adGet.Fill(dtDefinitions)
               Return dtDefinitions
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetExtractDefinitions" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               dtDefinitions.Dispose()
               adGet.Dispose()
               comGet.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Returns all sections rows as the only table of a new DataSet.
       ''' </summary>
       Public Function GetSections() As DataSet
           Dim comGet As New OleDbCommand("SELECT * FROM sections", _conCustom)
           Dim adGet As New OleDbDataAdapter(comGet)
           Dim dtList As New DataTable()
           Dim dsList As New DataSet()
           Try
               adGet.Fill(dtList)
               dsList.Tables.Add(dtList)
               Return dsList
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetSections" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               dsList.Dispose()
               adGet.Dispose()
               comGet.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' True when at least one DisplayFields row uses this section name; only the first row is
       ''' read. The reader is opened before the Try, so a failing query is not logged here.
       ''' </summary>
       Public Function CheckIfSectionUsed(ByVal sSectionname As String) As Boolean
           Dim comCheck As New OleDbCommand("SELECT SectionName FROM DisplayFields WHERE SectionName = ?", _conCustom)
           comCheck.Parameters.AddWithValue("@SectionName", If(sSectionname, String.Empty))
           Dim rdrCheck As OleDbDataReader
           rdrCheck = comCheck.ExecuteReader
           Try
               If rdrCheck.Read() Then Return True Else Return False
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.CheckIfSectionUsed" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               rdrCheck.Close()
               comCheck.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Returns all Projects rows, read through _conAbsPlus, as the only table of a new DataSet.
       ''' </summary>
       Public Function GetProjects() As DataSet
           Dim comGet As New OleDbCommand("SELECT * FROM Projects", _conAbsPlus)
           Dim adGet As New OleDbDataAdapter(comGet)
           Dim dtList As New DataTable()
           Dim dsList As New DataSet()
           Try
               adGet.Fill(dtList)
               dsList.Tables.Add(dtList)
               Return dsList
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetProjects" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               dtList.Dispose()
               dsList.Dispose()
               adGet.Dispose()
               comGet.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Returns the project's name, or an empty string when no Projects row has this ID. The
       ''' reader is opened before the Try, so a failing query is not logged.
       ''' </summary>
       Public Function GetProjectName(ByVal iProjectID As Integer) As String
           Dim comGet As New OleDbCommand("SELECT ProjectName FROM Projects WHERE ProjectID = " & iProjectID, _conAbsPlus)
           Dim rdrGet As OleDbDataReader = comGet.ExecuteReader
           Dim strReturn As String = String.Empty
           Try
               If rdrGet.Read() Then
                   strReturn = rdrGet("ProjectName")
               Else
                   strReturn = String.Empty
               End If
               Return strReturn
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetProjectName" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               rdrGet.Close()
               comGet.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Checks for any abstract whose column named PROJECT plus the ID holds that same ID; for
       ''' example, project 3 is tested as PROJECT3 = 3. It returns True as soon as one row is read.
       ''' </summary>
       Public Function CheckIfProjectUsed(ByVal iProjectID As Integer) As Boolean
           Dim comCheck As New OleDbCommand(String.Format("SELECT AbsRefID FROM Abstracts WHERE PROJECT{0} = {0}", iProjectID), _conAbsPlus)
           Dim rdrCheck As OleDbDataReader = comCheck.ExecuteReader
           Try
               If rdrCheck.Read() Then
                   Return True
               Else
                   Return False
               End If
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.CheckIfProjectUsed" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               rdrCheck.Close()
               comCheck.Dispose()
           End Try
       End Function


	''' <summary>
	''' Resolves the display ID by name and type, then returns all of its criticalfields rows. With
	''' no matching display the ID is 0, and the criticalfields query then runs for DisplayID = 0.
	''' </summary>
	Public Function LoadCriticalFields(ByVal DisplayName As String, ByVal lDisplayType As Int64) As DataTable
		Dim comGet As New OleDbCommand(String.Format("SELECT displayid FROM PREFERENCES WHERE displayname = ? AND DisplayType = {0}", lDisplayType), _conCustom)
		comGet.Parameters.AddWithValue("@DisplayName", If(DisplayName, String.Empty))
		Dim dtFields As New DataTable
		Try
			Dim iDisplayID As Integer = comGet.ExecuteScalar
			comGet.Parameters.Clear()
			comGet.CommandText = "SELECT * FROM criticalfields WHERE DisplayID = " & iDisplayID
			' The adapter wraps comGet after its text has been switched to the criticalfields
			' query and its name parameter cleared, so Fill runs that query.
			Dim adFields As New OleDbDataAdapter(comGet)
			adFields.Fill(dtFields)
			Return dtFields
		Catch ex As Exception
			GlobalVariables.log.Write("Problem found in DisplayHandler.LoadCriticalFields" & vbNewLine & ex.Message, True, False)
			Throw
		Finally
			dtFields.Dispose()
			comGet.Dispose()
		End Try
	End Function

	''' <summary>
	''' Rewrites a display's critical fields in one transaction. It deletes all the display's rows,
	''' then inserts each '|'-separated item in Fields. As in AddExtractFields, the last piece is
	''' skipped, so Fields must end with '|'. An empty Fields splits into one piece and leaves the
	''' display with no critical fields.
	''' </summary>
	Public Sub SaveCriticalFields(ByVal iDisplay As Integer, ByVal Fields As String)
		Dim comDelete As New OleDbCommand("DELETE FROM criticalfields WHERE displayid = " & iDisplay, _conCustom)
		Dim traDisplay As OleDbTransaction
		traDisplay = _conCustom.BeginTransaction()
		Try
			comDelete.Transaction = traDisplay
			comDelete.ExecuteNonQuery()
			Dim iIndex As Integer
			' Split keeps empty pieces, so '10||12|' yields an empty middle item, which is passed
			' to the delete and insert as an empty string.
			Dim strInput() As String = Fields.Split("|")
			Dim strFieldNumber As String
			For iIndex = 0 To UBound(strInput) - 1
				strFieldNumber = strInput(iIndex)
				' Deleting the item just before inserting it keeps one row per item even when
				' Fields repeats it: '10|10|' inserts 10, deletes it, and inserts it again.
				comDelete.CommandText = String.Format("DELETE FROM criticalfields WHERE displayid = {0} AND naaccr_item_no = ?", iDisplay)
				comDelete.Parameters.Clear()
				comDelete.Parameters.AddWithValue("@naaccr_item_no", If(strFieldNumber, String.Empty))
				comDelete.ExecuteNonQuery()
				comDelete.CommandText = String.Format("INSERT INTO criticalfields (displayid, naaccr_item_no) VALUES ({0}, ?)", _
				iDisplay)
				comDelete.Parameters.Clear()
				comDelete.Parameters.AddWithValue("@naaccr_item_no", If(strFieldNumber, String.Empty))
				comDelete.ExecuteNonQuery()
				comDelete.Parameters.Clear()
			Next
			' Commits only when every delete and insert has succeeded; the Catch rolls all of them
			' back, including the initial delete.
			traDisplay.Commit()
		Catch ex As Exception
			GlobalVariables.log.Write("Problem found in DisplayHandler.SaveCriticalFields" & vbNewLine & ex.Message, True, False)
			GlobalVariables.log.Write("Transcation is rolloing back" & ex.Message, True, False)
			traDisplay.Rollback()
			Throw
		Finally
			comDelete.Dispose()
		End Try
       End Sub

       ''' <summary>
       ''' Returns the AuditDiscrepancyTables list sorted by TableDescription.
       ''' </summary>
       Public Function GetAuditDiscrepancyTables() As DataTable
           Dim comTables As New OleDbCommand("SELECT * FROM AuditDiscrepancyTables ORDER BY TableDescription", _conAbsPlus)
           Dim adTables As New OleDbDataAdapter(comTables)
           Dim dtTables As New DataTable
           Try
               adTables.Fill(dtTables)
               Return dtTables
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetAuditDiscrepancyTables" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               dtTables.Dispose()
               adTables.Dispose()
               comTables.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Reads the single column named by My.Resources.LabelField from the table strTableName,
       ''' sorted by that column; strTableName is placed in the SQL text as given.
       ''' </summary>
       Public Function GetAuditDiscrepancyTableValues(ByVal strTableName As String) As DataTable
           Dim comValues As New OleDbCommand(String.Format("SELECT [{0}] FROM {1} ORDER BY {0}", My.Resources.LabelField, strTableName), _conAbsPlus)
           Dim adValues As New OleDbDataAdapter(comValues)
           Dim dtValues As New DataTable
           Try
               adValues.Fill(dtValues)
               Return dtValues
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetAuditDiscrepancyTableValues" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               dtValues.Dispose()
               adValues.Dispose()
               comValues.Dispose()
           End Try

       End Function

       ''' <summary>
       ''' Empties the whole table named by strTableName. SaveAuditDiscrepancyTableValues only
       ''' inserts, so replacing a table's values takes this call first and the save after it.
       ''' </summary>
       Public Sub DeleteAuditDiscrepancyTableValues(ByVal strTableName As String)
           Dim comDelete As New OleDbCommand("DELETE FROM " & strTableName, _conAbsPlus)
           Try
               comDelete.ExecuteNonQuery()
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.DeleteAuditDiscrepancyTableValues" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comDelete.Dispose()
           End Try
       End Sub

       ''' <summary>
       ''' Inserts one row per row of objvalues, taking the LabelField column as text; a null value
       ''' becomes an empty string through DBNull.ToString. Each INSERT runs separately without a
       ''' transaction, so after a failure the rows already inserted stay.
       ''' </summary>
       Public Sub SaveAuditDiscrepancyTableValues(ByVal objvalues As DataTable, ByVal strTableName As String)
           Dim comSave As New OleDbCommand()
           comSave.Connection = _conAbsPlus
           Try
               Dim drValue As DataRow
               For Each drValue In objvalues.Rows
                   comSave.CommandText = String.Format("INSERT INTO {0} ( [{1}]) VALUES (?)", strTableName, My.Resources.LabelField)
                   comSave.Parameters.Clear()
                   comSave.Parameters.AddWithValue("@Value", drValue(My.Resources.LabelField).ToString())
                   comSave.ExecuteNonQuery()
               Next
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.SaveAuditDiscrepancyTableValues" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comSave.Dispose()
           End Try

       End Sub

	''' <summary>
	''' Returns every PREFERENCES column for displays with this name and type, one row per match.
	''' </summary>
	Public Function GetEditsetOptions(ByVal DisplayName As String, ByVal lDisplayType As Int64) As DataTable
		Dim comOptions As New OleDbCommand(String.Format("SELECT * FROM Preferences WHERE displayname = ? AND DisplayType = {0}", lDisplayType), _conCustom)
		comOptions.Parameters.AddWithValue("@DisplayName", If(DisplayName, String.Empty))
		Dim adOptions As New OleDbDataAdapter(comOptions)
		Dim dtOptions As New DataTable
		Try
			adOptions.Fill(dtOptions)
			Return dtOptions
		Catch ex As Exception
			GlobalVariables.log.Write("Problem found in DisplayHandler.GetEditsetOptions" & vbNewLine & ex.Message, True, False)
			Throw
		Finally
			dtOptions.Dispose()
			adOptions.Dispose()
			comOptions.Dispose()
		End Try
	End Function

       ''' <summary>
       ''' Returns the display's BlindAudit flag; when no display matches, ExecuteScalar yields
       ''' Nothing, which converts to False.
       ''' </summary>
       Public Function GetBlindState(ByVal DisplayName As String, ByVal lDisplayType As Int64) As Boolean
           Dim comBlindState As New OleDbCommand(String.Format("SELECT BlindAudit FROM PREFERENCES WHERE displayname = ? AND DisplayType = {0}", lDisplayType), _conCustom)
           comBlindState.Parameters.AddWithValue("@DisplayName", If(DisplayName, String.Empty))
           Try
               Return comBlindState.ExecuteScalar()
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetBlindState" & vbNewLine & ex.Message, True, False)
               Throw
           End Try
       End Function

       ''' <summary>
       ''' Same lookup as GetBlindState, for the BlindAuditText flag.
       ''' </summary>
       Public Function GetBlindTextState(ByVal DisplayName As String, ByVal lDisplayType As Int64) As Boolean
           Dim comBlindTextState As New OleDbCommand(String.Format("SELECT BlindAuditText FROM PREFERENCES WHERE displayname = ? AND DisplayType = {0}", lDisplayType), _conCustom)
           comBlindTextState.Parameters.AddWithValue("@DisplayName", If(DisplayName, String.Empty))
           Try
               Return comBlindTextState.ExecuteScalar()
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetBlindTextState" & vbNewLine & ex.Message, True, False)
               Throw
           End Try
       End Function

       ''' <summary>
       ''' Returns the display's cscalculation value, or 0 when no row matches; AddDisplay stores 2
       ''' for new displays.
       ''' </summary>
       Public Function GetCSPreference(ByVal DisplayID As Integer) As Integer
           Dim comGet As New OleDbCommand("SELECT cscalculation FROM PREFERENCES WHERE displayid=" & DisplayID, _conCustom)
           Try
               Return comGet.ExecuteScalar
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetCSPreference" & vbNewLine & ex.Message, True, False)
               Throw
           End Try
       End Function

       ''' <summary>
       ''' True when no sections row carries this name.
       ''' </summary>
       Public Function UniqueSectionName(ByVal SectionName As String) As Boolean
           Dim comNameCheck As New OleDbCommand("SELECT COUNT(*) FROM sections WHERE sectionname = ?", _conCustom)
           comNameCheck.Parameters.AddWithValue("@sectionname", If(SectionName, String.Empty))
           Try
               If comNameCheck.ExecuteScalar > 0 Then
                   Return False
               Else
                   Return True
               End If
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.UniqueSectionName" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comNameCheck.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Inserts a section by name only; nothing here rejects duplicates, which UniqueSectionName
       ''' checks for.
       ''' </summary>
       Public Sub AddSection(ByVal SectionName As String)
           Dim comAdd As New OleDbCommand("INSERT INTO sections (sectionname) VALUES (?)", _conCustom)
           comAdd.Parameters.AddWithValue("@sectionname", If(SectionName, String.Empty))
           Try
               comAdd.ExecuteNonQuery()
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.AddSection" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comAdd.Dispose()
           End Try
       End Sub

       ''' <summary>
       ''' True when no Projects row carries this name, checked through _conAbsPlus.
       ''' </summary>
       Public Function UniqueProjectName(ByVal ProjectName As String) As Boolean
           Dim comNameCheck As New OleDbCommand("SELECT COUNT(*) FROM projects WHERE projectname = ?", _conAbsPlus)
           comNameCheck.Parameters.AddWithValue("@projectname", If(ProjectName, String.Empty))
           Try
               If comNameCheck.ExecuteScalar > 0 Then
                   Return False
               Else
                   Return True
               End If
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.UniqueProjectName" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comNameCheck.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Assigns the next project ID as one more than the current maximum (a highest ID of 4 gives
       ''' 5) and inserts the name under it, reusing one command for both steps. The name parameter
       ''' is added only after the SELECT has run, because the INSERT is the first statement with a
       ''' placeholder.
       ''' </summary>
       Public Sub AddProject(ByVal ProjectName As String)
           Dim comAdd As New OleDbCommand("SELECT max(projectID) FROM projects", _conAbsPlus)
           Dim iProjectid As Integer
           Try
               iProjectid = comAdd.ExecuteScalar
               iProjectid += 1
               ' The project ID goes into the SQL text as a number; only the name is a parameter.
               comAdd.CommandText = String.Format("INSERT INTO projects (projectname, projectID) VALUES (?, {0})", iProjectid)
               comAdd.Parameters.AddWithValue("@projectname", If(ProjectName, String.Empty))
               comAdd.ExecuteNonQuery()
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.AddProject" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comAdd.Dispose()
           End Try
       End Sub

       ''' <summary>
       ''' Deletes a section by number; DisplayFields rows that name it keep that name, and
       ''' CheckIfSectionUsed can detect such rows beforehand.
       ''' </summary>
       Public Sub DeleteSection(ByVal SectionNumber As Integer)
           Dim comDelete As New OleDbCommand("DELETE FROM sections WHERE number = " & SectionNumber, _conCustom)
           Try
               comDelete.ExecuteNonQuery()
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.DeleteSection" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comDelete.Dispose()
           End Try
       End Sub

       ''' <summary>
       ''' Deletes a project by ID; Abstracts rows that reference it are untouched, and
       ''' CheckIfProjectUsed can detect such rows beforehand.
       ''' </summary>
       Public Sub DeleteProject(ByVal ProjectID As Integer)
           Dim comDelete As New OleDbCommand("DELETE FROM Projects WHERE ProjectID = " & ProjectID, _conAbsPlus)
           Try
               comDelete.ExecuteNonQuery()
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.DeleteProject" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comDelete.Dispose()
           End Try
       End Sub

       ''' <summary>
       ''' Returns the first display of the type with APdefault set, reopening the connection if it
       ''' is closed. Without an ORDER BY, the database decides which flagged row comes first when
       ''' several are set. SaveDefaultDisplayID clears the flag on the type's other displays.
       ''' </summary>
       Public Function GetDefaultDisplayID(ByVal lDisplayType As Int64) As Integer
           Dim comGet As New OleDbCommand()
           Dim rdrSelect As OleDbDataReader = Nothing
           Dim iDisplayID As Integer
           Try
               If _conCustom.State = ConnectionState.Closed Then _conCustom.Open()
               With comGet
                   .Connection = _conCustom
                   .CommandText = "SELECT DisplayID FROM PREFERENCES WHERE APdefault <> 0 AND DisplayType = " & lDisplayType
               End With
               rdrSelect = comGet.ExecuteReader()
               If rdrSelect.Read() Then
                   iDisplayID = rdrSelect("DisplayID")
               Else
                   ' Thrown inside the Try, so the Catch below logs it before it reaches the
                   ' caller.
                   Throw New ApplicationException("Default Display not found.")
               End If
               Return iDisplayID
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetDefaultDisplayID" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               If Not rdrSelect Is Nothing Then rdrSelect.Close()
               comGet.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Returns the first display of the type regardless of its default flag, and throws 'Default
       ''' Display not found.' when the type has none. There is no ORDER BY, so with several
       ''' displays the database decides which is returned.
       ''' </summary>
       Public Function GetAuditDisplayID(ByVal lDisplayType As Int64) As Integer
           Dim comGet As New OleDbCommand()
           Dim rdrSelect As OleDbDataReader = Nothing
           Try
               With comGet
                   .Connection = _conCustom
                   .CommandText = "SELECT DisplayID FROM PREFERENCES WHERE DisplayType = " & lDisplayType
               End With
               If _conCustom.State = ConnectionState.Closed Then _conCustom.Open()
               rdrSelect = comGet.ExecuteReader()
               If rdrSelect.Read() Then
                   Return rdrSelect("DisplayID")
               Else
                   Throw New ApplicationException("Default Display not found.")
               End If
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetAuditDisplayID" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               rdrSelect.Close()
               comGet.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Returns the DisplayID recorded in AuditDatabases for an audit database name. When no row
       ''' matches, the function ends without a Return and yields 0, the Integer default.
       ''' </summary>
       Public Function GetAuditDefaultDisplayID(ByVal sDatabaseName As String) As Integer
           Dim comGet As New OleDbCommand("SELECT DisplayID FROM AuditDatabases WHERE AuditDBName = ?", _conAbsPlus)
           comGet.Parameters.AddWithValue("@AuditDBName", If(sDatabaseName, String.Empty))
           Dim rdrSelect As OleDbDataReader = comGet.ExecuteReader()
           Try
               If rdrSelect.Read() Then
                   Return rdrSelect("DisplayID")
               End If
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetAuditDefaultDisplayID" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               rdrSelect.Close()
               comGet.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Marks lDisplayID as the default, then clears the flag on every other display of
       ''' lDisplayType. Setting the flag first and excluding the ID from the second UPDATE keeps
       ''' the chosen display flagged; the first UPDATE does not check the type.
       ''' </summary>
       Public Sub SaveDefaultDisplayID(ByVal lDisplayID As Int64, ByVal lDisplayType As Int64)
           Dim comSave As New OleDbCommand("UPDATE PREFERENCES SET APdefault = 1 WHERE DisplayID = " & lDisplayID, _conCustom)
           Try
               comSave.ExecuteNonQuery()
               comSave.CommandText = String.Format("UPDATE PREFERENCES SET APdefault = 0 WHERE DisplayID <> {0} AND DisplayType = {1}", lDisplayID, lDisplayType)
               comSave.ExecuteNonQuery()
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.SaveDefaultDisplayID" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comSave.Dispose()
           End Try
       End Sub

       ''' <summary>
       ''' Replaces a display's edit-configuration exceptions. It deletes the existing rows, then
       ''' inserts one row per code in Exceptions, with the edit name at the same index in Names.
       ''' The loop stops at UBound - 1, so the last element of both arrays is not written, and
       ''' Names needs at least as many entries as the indices read. The statements run one by one
       ''' without a transaction.
       ''' </summary>
       Public Sub SaveEditExceptions(ByVal Exceptions() As Integer, ByVal Names() As String, ByVal DisplayID As Integer)
           Dim comSave As New OleDbCommand()
           Try
               comSave = New OleDbCommand()
               ' The delete command is disposed right after it runs, and comSave is then replaced
               ' for each row; the Finally disposes whichever command was created last.
               comSave.CommandText = "DELETE FROM editconfigexceptions WHERE DisplayID = " & DisplayID
               comSave.Connection = _conCustom
               comSave.ExecuteNonQuery()
               comSave.Dispose()

               Dim iIndex As Integer
               Dim bNoSkip, bSuppress, bSkipEmpty, bSkipFail, bSuppressWarn As Byte
               For iIndex = 0 To UBound(Exceptions) - 1
                   bNoSkip = 0
                   bSuppress = 0
                   bSkipEmpty = 0
                   bSkipFail = 0
                   bSuppressWarn = 0
                   ' Decoding examples: 0 sets only noskip, and 8 sets only suppress. 3 sets
                   ' skipempty and skipfail, and 130 sets skipfail and suppresswarn. 9 is not 8,
                   ' so it falls through to the bit tests and sets only skipempty.
                   If Exceptions(iIndex) = EE_NOSKIP Then
                       bNoSkip = 1
                   ElseIf Exceptions(iIndex) = EE_SUPPRESS Then
                       bSuppress = 1
                   Else
                       If Exceptions(iIndex) And EE_SKIPEMPTY Then bSkipEmpty = 1
                       If Exceptions(iIndex) And EE_SKIPFAIL Then bSkipFail = 1
                       If Exceptions(iIndex) And EE_SUPPRESSWARN Then bSuppressWarn = 1
                   End If
                   Dim sql As String = _
                       String.Format("INSERT INTO editconfigexceptions (DisplayID, editname, noskip, suppress, skipempty, skipfail, suppresswarn) VALUES ({0}, '{1}', {2}, {3}, {4}, {5}, {6})", _
                          DisplayID, Names(iIndex), bNoSkip, bSuppress, bSkipEmpty, bSkipFail, bSuppressWarn)

                   ' A fresh command is created for each row and disposed after use; the seven
                   ' parameters fill the seven ? placeholders by position.
                   comSave = New OleDbCommand()
                   comSave.Connection = _conCustom
                   comSave.CommandText = _
                       String.Format("INSERT INTO editconfigexceptions (DisplayID, editname, noskip, suppress, skipempty, skipfail, suppresswarn) VALUES (?, ?, ?, ?, ?, ?, ?)")
                   With comSave.Parameters
                       .AddWithValue("@DisplayID", DisplayID)
                       .AddWithValue("@editname", Names(iIndex))
                       .AddWithValue("@noskip", bNoSkip)
                       .AddWithValue("@suppress", bSuppress)
                       .AddWithValue("@skipempty", bSkipEmpty)
                       .AddWithValue("@skipfail", bSkipFail)
                       .AddWithValue("@suppresswarn", bSuppressWarn)
                   End With
                   comSave.ExecuteNonQuery()
                   comSave.Dispose()
               Next
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.SaveEditExceptions" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comSave.Dispose()
           End Try
       End Sub

       ''' <summary>
       ''' Builds the editable field list for a display found by name and type. It holds the
       ''' display's displayfields rows joined to ControlTable in fieldsequence order, then every
       ''' ControlTable item with Prompting 'X' that the display lacks, under section TEXT FIELDS.
       ''' The table is named after DisplayName. When no display matches, it is returned with its
       ''' columns and no rows.
       ''' </summary>
       Public Function LoadDisplayFields(ByVal DisplayName As String, ByVal lDisplayType As Int64, ByVal ControlTable As String) As DataTable
           Dim dtFields As DataTable
           Dim iDisplayID As Integer
           dtFields = New DataTable(DisplayName)
           Dim rdrDisplayIDs As OleDbDataReader = Nothing

           Dim drRow As DataRow
           Dim colName As New DataColumn("FieldName")
           Dim colNumber As New DataColumn("NAACCR_Item_No")
           Dim colDescription As New DataColumn("Description")
           Dim colSectionName As New DataColumn("SectionName")
           Dim colDefaultVal As New DataColumn("DefaultVal")
           Dim colInvisible As New DataColumn("Invisible")
           Dim colProtected As New DataColumn("Protected")
           Dim colAuditField As New DataColumn("AuditField")
           Dim colAuditComments As New DataColumn("AuditComments")
           Dim colAuditDiscrepancy As New DataColumn("AuditDiscrepancy")
           Dim colDisplayLabel As New DataColumn("DisplayLabel")
           Dim colPrompting As New DataColumn("Prompting")
           Dim colPromptingValue As New DataColumn("PromptingValue")
           Dim colAuditPromptValue As New DataColumn("AuditPromptValue")
           Dim colFieldLength As New DataColumn("FieldLength")
           Dim colFieldJustification As New DataColumn("Justification")

           dtFields.Columns.Add(colName)
           dtFields.Columns.Add(colNumber)
           dtFields.Columns.Add(colDescription)
           dtFields.Columns.Add(colSectionName)
           dtFields.Columns.Add(colDefaultVal)
           dtFields.Columns.Add(colInvisible)
           dtFields.Columns.Add(colProtected)
           dtFields.Columns.Add(colAuditField)
           dtFields.Columns.Add(colAuditComments)
           dtFields.Columns.Add(colAuditDiscrepancy)
           dtFields.Columns.Add(colDisplayLabel)
           dtFields.Columns.Add(colPrompting)
           dtFields.Columns.Add(colPromptingValue)
           dtFields.Columns.Add(colAuditPromptValue)
           dtFields.Columns.Add(colFieldLength)
           dtFields.Columns.Add(colFieldJustification)
           Dim com As New OleDbCommand(String.Format("SELECT DisplayID FROM PREFERENCES WHERE DisplayName = ? AND DisplayType = {0}", lDisplayType), _conCustom)
           com.Parameters.AddWithValue("@DisplayName", If(DisplayName, String.Empty))
           Try
               rdrDisplayIDs = com.ExecuteReader
               If rdrDisplayIDs.Read() Then
                   iDisplayID = rdrDisplayIDs("DisplayID")
               Else
                   ' A name and type without a display return the empty table early; the Finally
                   ' still closes the reader.
                   Return dtFields
               End If
               rdrDisplayIDs.Close()
               com.Parameters.Clear()
               ' Unlike the entry-table builders, this join keeps rows with any fieldsequence,
               ' including 0 and below, and uses ControlTable as passed rather than reading it
               ' from naaccrparameters. The control table's Protected and displayfields'
               ' Protected1 are both selected so the loop can combine them.
               com.CommandText = _
                   String.Format("SELECT displayfields.NAACCR_Item_No, [description], fieldname, displayfields.sectionname, displayfields.defaultval, displayfields.invisible, " & _
                       "displayfields.Protected as Protected1, displayfields.AuditField, displayfields.AuditComments, " & _
                        "displayfields.AuditDiscrepancy, displayfields.DisplayLabel, Prompting, PromptingValue, AuditPromptValue, FieldLength, Justification, {0}.Protected " & _
                       "FROM displayfields, {0} WHERE displayfields.displayid = {1} AND {0}.NAACCR_Item_No = displayfields.NAACCR_Item_No ORDER BY displayfields.fieldsequence", ControlTable, iDisplayID)

               ' The ID reader was closed and the name parameter cleared first, because the same
               ' command runs this join, which has no placeholders.
               rdrDisplayIDs = com.ExecuteReader
               While rdrDisplayIDs.Read
                   drRow = dtFields.NewRow
                   drRow.BeginEdit()
                   drRow("NAACCR_Item_No") = rdrDisplayIDs("NAACCR_Item_No")
                   drRow("Description") = rdrDisplayIDs("Description")
                   drRow("FieldName") = rdrDisplayIDs("FieldName")
                   drRow("sectionname") = rdrDisplayIDs("SectionName")
                   drRow("defaultval") = rdrDisplayIDs("DefaultVal")
                   drRow("invisible") = rdrDisplayIDs("Invisible")
                   ' The control table's Protected wins when it is true; otherwise the display's
                   ' own setting is used.
                   If CBool(rdrDisplayIDs("Protected")) Then
                       drRow("Protected") = rdrDisplayIDs("Protected")
                   Else
                       drRow("Protected") = rdrDisplayIDs("Protected1")
                   End If

                   drRow("AuditField") = rdrDisplayIDs("AuditField")
                   drRow("AuditComments") = rdrDisplayIDs("AuditComments")
                   drRow("AuditDiscrepancy") = rdrDisplayIDs("AuditDiscrepancy")
                   drRow("DisplayLabel") = rdrDisplayIDs("DisplayLabel")
                   drRow("Prompting") = rdrDisplayIDs("Prompting")
                   drRow("PromptingValue") = rdrDisplayIDs("PromptingValue")
                   drRow("AuditPromptValue") = rdrDisplayIDs("AuditPromptValue")
                   drRow("FieldLength") = rdrDisplayIDs("FieldLength")
                   drRow("Justification") = rdrDisplayIDs("Justification")

                   drRow.EndEdit()
                   dtFields.Rows.Add(drRow)
               End While

               rdrDisplayIDs.Close()
               ' A second pass over prompting-'X' items, in item-number order. An item already in
               ' the display gets the control table's Alias as its DisplayLabel only when its
               ' label is empty; a null label counts as empty because concatenating it with
               ' String.Empty gives an empty string. Items not found are appended visible, with an
               ' empty default, no audit flags and Alias as the label.
               com.CommandText = String.Format("SELECT * FROM {0} WHERE Prompting = 'X' ORDER BY naaccr_item_no", ControlTable)
               rdrDisplayIDs = com.ExecuteReader
               While rdrDisplayIDs.Read
                   For iIndex As Integer = 0 To dtFields.Rows.Count - 1
                       If dtFields.Rows(iIndex).Item("naaccr_item_no") = rdrDisplayIDs("NAACCR_Item_No") Then
                           If dtFields.Rows(iIndex).Item("DisplayLabel") & String.Empty = String.Empty Then
                               dtFields.Rows(iIndex).Item("DisplayLabel") = rdrDisplayIDs("Alias")
                           End If
                           ' GoTo skips the append for an item already in the table, whether or
                           ' not its label was filled just above.
                           GoTo GetNext
                       End If
                   Next
                   drRow = dtFields.NewRow
                   drRow.BeginEdit()
                   drRow("NAACCR_Item_No") = rdrDisplayIDs("NAACCR_Item_No")
                   drRow("Description") = rdrDisplayIDs("Description")
                   drRow("FieldName") = rdrDisplayIDs("FieldName")
                   drRow("sectionname") = "TEXT FIELDS"
                   drRow("defaultval") = String.Empty
                   drRow("invisible") = False
                   drRow("Protected") = rdrDisplayIDs("Protected")
                   drRow("AuditField") = False
                   drRow("AuditComments") = False
                   drRow("AuditDiscrepancy") = False
                   drRow("DisplayLabel") = rdrDisplayIDs("Alias")
                   drRow("Prompting") = rdrDisplayIDs("Prompting")
                   drRow("PromptingValue") = rdrDisplayIDs("PromptingValue")
                   drRow("AuditPromptValue") = rdrDisplayIDs("AuditPromptValue")
                   drRow("FieldLength") = rdrDisplayIDs("FieldLength")
                   drRow("Justification") = rdrDisplayIDs("Justification")
                   drRow.EndEdit()
                   dtFields.Rows.Add(drRow)
GetNext:
               End While
               Return dtFields
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.LoadDisplayFields" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               rdrDisplayIDs.Close()
               dtFields.Dispose()
               com.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Returns the field number and name for each field of an extract, joined to ControlTable by
       ''' item number and ordered by seq; fields absent from ControlTable drop out of the join.
       ''' </summary>
       Public Function LoadExtractFields(ByVal iExtractID As Integer, ByVal ControlTable As String) As DataTable

           Dim dtFields As New DataTable
           Dim comFields As New OleDbCommand(String.Format("SELECT field, fieldname FROM ExtractFields, {0} WHERE ExtractID = {1} AND {0}.NAACCR_Item_No = ExtractFields.Field ORDER BY seq", ControlTable, iExtractID), _conCustom)
           Dim adFields As New OleDbDataAdapter(comFields)

           Try
               adFields.Fill(dtFields)
               Return dtFields
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.LoadExtractFields" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               dtFields.Dispose()
               comFields.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Returns a display's EditConfigExceptions rows. The count query runs first, and the
       ''' adapter, which holds the same command, fills only after the text is switched to the
       ''' SELECT. With no exceptions, the table comes back with no columns at all.
       ''' </summary>
       Public Function GetEditExceptions(ByVal DisplayID As Integer) As DataTable
           Dim comEEs As New OleDbCommand("SELECT COUNT(*) FROM EditConfigExceptions WHERE DisplayID =" & DisplayID, _conCustom)
           Dim adEEs As New OleDbDataAdapter(comEEs)
           Dim dtEEs As New DataTable
           Try
               Dim iCount As Integer = comEEs.ExecuteScalar
               If iCount > 0 Then
                   comEEs.CommandText = "SELECT * FROM EditConfigExceptions WHERE DisplayID =" & DisplayID
                   adEEs.Fill(dtEEs)
               End If
               Return dtEEs
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetEditExceptions" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               dtEEs.Dispose()
               adEEs.Dispose()
               comEEs.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Renames section SectionNumber, then moves every DisplayFields row from OldSectionName to
       ''' the new name in a separate statement. OldSectionName comes from the caller, not from the
       ''' sections row, so it must be the section's current name for the display fields to follow.
       ''' </summary>
       Public Sub UpdateSection(ByVal SectionNumber As Integer, ByVal OldSectionName As String, ByVal NewSectionName As String)
           Dim comUpdate As New OleDbCommand(String.Format("UPDATE Sections SET SectionName = ? WHERE Number = {0}", SectionNumber), _conCustom)
           comUpdate.Parameters.AddWithValue("@SectionName", If(NewSectionName, String.Empty))
           Try
               comUpdate.ExecuteNonQuery()
               comUpdate.CommandText = "UPDATE DisplayFields SET SectionName = ? WHERE SectionName = ?"
               comUpdate.Parameters.Clear()
               comUpdate.Parameters.AddWithValue("@NewSectionName", If(NewSectionName, String.Empty))
               comUpdate.Parameters.AddWithValue("@OldSectionName", If(OldSectionName, String.Empty))
               comUpdate.ExecuteNonQuery()
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.UpdateSection" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comUpdate.Dispose()
           End Try
       End Sub

       ''' <summary>
       ''' Renames project ProjectID, then changes DisplayLabel from the old name to the new one in
       ''' every display, for displayfields rows with item numbers 10021 through 10040 inclusive.
       ''' OldProjectName comes from the caller, so it must match the labels as stored.
       ''' </summary>
       Public Sub UpdateProject(ByVal NewProjectName As String, ByVal OldProjectName As String, ByVal ProjectID As Integer)
           Dim comUpdate As New OleDbCommand(String.Format("UPDATE Projects SET ProjectName = ? WHERE ProjectID = {0}", ProjectID), _conAbsPlus)
           comUpdate.Parameters.AddWithValue("@ProjectName", If(NewProjectName, String.Empty))
           Try
               comUpdate.ExecuteNonQuery()
               comUpdate.CommandText = "UPDATE DisplayFields SET DisplayLabel = ? WHERE DisplayLabel = ? AND NAACCR_Item_No BETWEEN 10021 AND 10040"
               comUpdate.Parameters.Clear()
               comUpdate.Parameters.AddWithValue("@NewProjectName", If(NewProjectName, String.Empty))
               comUpdate.Parameters.AddWithValue("@OldProjectName", If(OldProjectName, String.Empty))
               comUpdate.ExecuteNonQuery()
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.UpdateProject" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               comUpdate.Dispose()
           End Try
       End Sub

       ''' <summary>
       ''' Returns the item numbers of a display's displayfields rows as integers, in the order the
       ''' database returns them. There is no Try block, so failures reach the caller unlogged.
       ''' </summary>
       Public Function GetDisplayFields(ByVal DisplayID As Int32) As System.Collections.Generic.List(Of Int32)
           Dim cmdFindFields As New OleDbCommand
           Dim fields As New System.Collections.Generic.List(Of Int32)

           cmdFindFields.CommandText = "select NAACCR_Item_No from displayfields where DisplayId = " + DisplayID.ToString
           cmdFindFields.Connection = _conCustom

           Dim dtFields As New DataTable
           Dim odbFields As New OleDbDataAdapter
           odbFields.SelectCommand = cmdFindFields
           odbFields.Fill(dtFields)

           For Each dr As DataRow In dtFields.Rows
               fields.Add(Integer.Parse(dr(0)))
           Next

           Return fields
       End Function

       ''' <summary>
       ''' Builds the fixed-width layout for a display. It holds every displayfields row with a
       ''' positive fieldsequence, joined to the current control table, all visible and in
       ''' fieldsequence order. A hidden AbsRefID row from the control table follows when the
       ''' display has none. Unlike GetAuditCommentDataEntryTable, there is no CTL_Array_AP filter,
       ''' FieldLength comes from the control table, and the table has no message or critical
       ''' columns.
       ''' </summary>
       Public Function GetDisplayEntryTable(ByVal DisplayID As Int32) As DataTable
           Dim dtTable As New DataTable("Export")
           Dim colFieldName As New DataColumn("FieldName")
           Dim colFieldNumber As New DataColumn("FieldNumber")
           Dim colFieldDescription As New DataColumn("FieldDescription")
           Dim colFieldStart As New DataColumn("FieldStart")
           Dim colFieldLength As New DataColumn("FieldLength")
           Dim colFieldStop As New DataColumn("FieldStop")
           Dim colFieldJustify As New DataColumn("FieldJustify")
           Dim colFieldPromptType As New DataColumn("FieldPromptType")
           Dim colFieldPromptIndex As New DataColumn("FieldPromptIndex")
           Dim colAuditPromptValue As New DataColumn("AuditPromptValue")
           Dim colFieldAbstractTable As New DataColumn("FieldAbstractTable")
           Dim colFieldInvisible As New DataColumn("FieldInvisible")
           Dim colFieldValue As New DataColumn("FieldValue")
           Dim colFieldIndex As New DataColumn("FieldIndex")
           Dim drRow As DataRow
           Dim rdrField As OleDbDataReader = Nothing
           Dim comField As New OleDbCommand("SELECT controltablename FROM naaccrparameters WHERE [current] = 1", _conCustom)

           dtTable.Columns.Add(colFieldName)
           dtTable.Columns.Add(colFieldNumber)
           dtTable.Columns.Add(colFieldDescription)
           dtTable.Columns.Add(colFieldStart)
           dtTable.Columns.Add(colFieldLength)
           dtTable.Columns.Add(colFieldStop)
           dtTable.Columns.Add(colFieldJustify)
           dtTable.Columns.Add(colFieldPromptType)
           dtTable.Columns.Add(colFieldPromptIndex)
           dtTable.Columns.Add(colAuditPromptValue)
           dtTable.Columns.Add(colFieldAbstractTable)
           dtTable.Columns.Add(colFieldInvisible)
           dtTable.Columns.Add(colFieldValue)
           dtTable.Columns.Add(colFieldIndex)

           ' The control-table lookup runs before the Try, so a failure there is not logged by
           ' this method.
           Dim sTable As String = comField.ExecuteScalar
           comField.CommandText = _
               String.Format("SELECT *, displayfields.NAACCR_Item_No as NAACCR_Item_No1 FROM displayfields, {0} " & _
                   "WHERE {0}.naaccr_item_no = displayfields.naaccr_item_no AND displayid = {1} AND fieldsequence > 0 ORDER BY fieldsequence", sTable, DisplayID)

           Dim bHasAbsRefID As Boolean
           Try
               rdrField = comField.ExecuteReader
               ' Display rows are all visible and start with an empty FieldValue; FieldIndex is
               ' not set by this method.
               Do While rdrField.Read
                   drRow = dtTable.NewRow
                   drRow("FieldName") = rdrField("FieldName")
                   drRow("FieldNumber") = rdrField("NAACCR_Item_No1")
                   drRow("FieldDescription") = rdrField("Description")
                   drRow("FieldLength") = rdrField("FieldLength")
                   drRow("FieldStart") = rdrField("ColumnStart")
                   drRow("FieldStop") = rdrField("ColumnStop")
                   drRow("FieldJustify") = rdrField("Justification")
                   drRow("FieldPromptType") = rdrField("Prompting")
                   drRow("FieldPromptIndex") = rdrField("PromptingValue")
                   drRow("AuditPromptValue") = rdrField("AuditPromptValue")
                   drRow("FieldAbstractTable") = rdrField("APAbsTable")
                   drRow("FieldInvisible") = False
                   drRow("FieldValue") = String.Empty
                   dtTable.Rows.Add(drRow)
                   If rdrField("FieldName") = "AbsRefID" Then
                       bHasAbsRefID = True
                   End If
               Loop
               rdrField.Close()
               ' The fallback row is AbsRefID with FieldInvisible True, so AbsRefID is in the
               ' layout whenever the control table defines it.
               If Not bHasAbsRefID Then
                   comField.CommandText = String.Format("SELECT * FROM {0} WHERE fieldname = 'AbsRefID'", sTable)
                   rdrField = comField.ExecuteReader
                   Do While rdrField.Read
                       drRow = dtTable.NewRow
                       drRow("FieldName") = rdrField("FieldName")
                       drRow("FieldNumber") = rdrField("NAACCR_Item_No")
                       drRow("FieldDescription") = rdrField("Description")
                       drRow("FieldLength") = rdrField("FieldLength")
                       drRow("FieldStart") = rdrField("ColumnStart")
                       drRow("FieldStop") = rdrField("ColumnStop")
                       drRow("FieldJustify") = rdrField("Justification")
                       drRow("FieldPromptType") = rdrField("Prompting")
                       drRow("FieldPromptIndex") = rdrField("PromptingValue")
                       drRow("AuditPromptValue") = rdrField("AuditPromptValue")
                       drRow("FieldAbstractTable") = rdrField("APAbsTable")
                       drRow("FieldInvisible") = True
                       drRow("FieldValue") = String.Empty
                       dtTable.Rows.Add(drRow)
                   Loop
                   rdrField.Close()
               End If
               Return dtTable
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetDisplayEntryTable" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               dtTable.Dispose()
               rdrField.Close()
               comField.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Same layout as GetDisplayEntryTable, without the FieldIndex column. It also returns
       ''' through sFields the names of the display's fields other than AbsRefID, in fieldsequence
       ''' order.
       ''' </summary>
       Public Function GetExportEntryTable(ByVal DisplayID As Int32, ByRef sFields() As String) As DataTable
           Dim dtTable As New DataTable("Export")
           Dim colFieldName As New DataColumn("FieldName")
           Dim colFieldNumber As New DataColumn("FieldNumber")
           Dim colFieldDescription As New DataColumn("FieldDescription")
           Dim colFieldStart As New DataColumn("FieldStart")
           Dim colFieldLength As New DataColumn("FieldLength")
           Dim colFieldStop As New DataColumn("FieldStop")
           Dim colFieldJustify As New DataColumn("FieldJustify")
           Dim colFieldPromptType As New DataColumn("FieldPromptType")
           Dim colFieldPromptIndex As New DataColumn("FieldPromptIndex")
           Dim colAuditPromptValue As New DataColumn("AuditPromptValue")
           Dim colFieldAbstractTable As New DataColumn("FieldAbstractTable")
           Dim colFieldInvisible As New DataColumn("FieldInvisible")
           Dim colFieldValue As New DataColumn("FieldValue")
           Dim drRow As DataRow
           Dim rdrField As OleDbDataReader = Nothing
           Dim iApItems As Integer
           Dim comField As New OleDbCommand("SELECT controltablename FROM naaccrparameters WHERE [current] = 1", _conCustom)

           dtTable.Columns.Add(colFieldName)
           dtTable.Columns.Add(colFieldNumber)
           dtTable.Columns.Add(colFieldDescription)
           dtTable.Columns.Add(colFieldStart)
           dtTable.Columns.Add(colFieldLength)
           dtTable.Columns.Add(colFieldStop)
           dtTable.Columns.Add(colFieldJustify)
           dtTable.Columns.Add(colFieldPromptType)
           dtTable.Columns.Add(colFieldPromptIndex)
           dtTable.Columns.Add(colAuditPromptValue)
           dtTable.Columns.Add(colFieldAbstractTable)
           dtTable.Columns.Add(colFieldInvisible)
           dtTable.Columns.Add(colFieldValue)
           Dim sTable As String = comField.ExecuteScalar
           comField.CommandText = _
               String.Format("SELECT *, displayfields.NAACCR_Item_No as NAACCR_Item_No1 FROM displayfields, {0} " & _
                   "WHERE {0}.naaccr_item_no = displayfields.naaccr_item_no AND displayid = {1} AND fieldsequence > 0 ORDER BY fieldsequence", sTable, DisplayID)

           Dim bHasAbsRefID As Boolean
           Try
               rdrField = comField.ExecuteReader
               iApItems = 0
               ' sFields always has one slot more than the names stored, and that last slot is
               ' left Nothing. Display fields A, AbsRefID and B give {A, B, Nothing}, and a
               ' display with no fields gives a single Nothing slot, so UBound equals the number
               ' of names.
               ReDim sFields(iApItems)
               Do While rdrField.Read
                   drRow = dtTable.NewRow
                   drRow("FieldName") = rdrField("FieldName")
                   drRow("FieldNumber") = rdrField("NAACCR_Item_No1")
                   drRow("FieldDescription") = rdrField("Description")
                   drRow("FieldLength") = rdrField("FieldLength")
                   drRow("FieldStart") = rdrField("ColumnStart")
                   drRow("FieldStop") = rdrField("ColumnStop")
                   drRow("FieldJustify") = rdrField("Justification")
                   drRow("FieldPromptType") = rdrField("Prompting")
                   drRow("FieldPromptIndex") = rdrField("PromptingValue")
                   drRow("AuditPromptValue") = rdrField("AuditPromptValue")
                   drRow("FieldAbstractTable") = rdrField("APAbsTable")
                   drRow("FieldInvisible") = False
                   drRow("FieldValue") = String.Empty
                   dtTable.Rows.Add(drRow)
                   If rdrField("FieldName") = "AbsRefID" Then
                       bHasAbsRefID = True
                   Else
                       ' The name is stored at the current index before the array grows by one,
                       ' which keeps the empty slot at the end.
                       sFields(iApItems) = rdrField("FieldName")
                       iApItems += 1
                       ReDim Preserve sFields(iApItems)
                   End If
               Loop

               rdrField.Close()

               ' The hidden AbsRefID row is added as in GetDisplayEntryTable; whichever path adds
               ' AbsRefID, its name never goes into sFields.
               If Not bHasAbsRefID Then
                   comField.CommandText = String.Format("SELECT * FROM {0} WHERE fieldname = 'AbsRefID'", sTable)
                   rdrField = comField.ExecuteReader
                   Do While rdrField.Read
                       drRow = dtTable.NewRow
                       drRow("FieldName") = rdrField("FieldName")
                       drRow("FieldNumber") = rdrField("NAACCR_Item_No")
                       drRow("FieldDescription") = rdrField("Description")
                       drRow("FieldLength") = rdrField("FieldLength")
                       drRow("FieldStart") = rdrField("ColumnStart")
                       drRow("FieldStop") = rdrField("ColumnStop")
                       drRow("FieldJustify") = rdrField("Justification")
                       drRow("FieldPromptType") = rdrField("Prompting")
                       drRow("FieldPromptIndex") = rdrField("PromptingValue")
                       drRow("AuditPromptValue") = rdrField("AuditPromptValue")
                       drRow("FieldAbstractTable") = rdrField("APAbsTable")
                       drRow("FieldInvisible") = True
                       drRow("FieldValue") = String.Empty
                       dtTable.Rows.Add(drRow)
                   Loop
                   rdrField.Close()
               End If
               Return dtTable
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetExportEntryTable" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               dtTable.Dispose()
               rdrField.Close()
               comField.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Builds an export layout from an extract definition instead of a display, using DisplayID
       ''' as the ExtractID. It includes only control-table fields with APAbsTable above 0 and a
       ''' positive seq, ordered by seq, and selects only control-table columns. sFields gets the
       ''' same list of non-AbsRefID names with a trailing empty slot, and AbsRefID is appended
       ''' hidden when the extract lacks it.
       ''' </summary>
       Public Function GetDelimitedExportEntryTable(ByVal DisplayID As Int32, ByRef sFields() As String) As DataTable
           Dim dtTable As New DataTable("Export")
           Dim colFieldName As New DataColumn("FieldName")
           Dim colFieldNumber As New DataColumn("FieldNumber")
           Dim colFieldDescription As New DataColumn("FieldDescription")
           Dim colFieldStart As New DataColumn("FieldStart")
           Dim colFieldLength As New DataColumn("FieldLength")
           Dim colFieldStop As New DataColumn("FieldStop")
           Dim colFieldJustify As New DataColumn("FieldJustify")
           Dim colFieldPromptType As New DataColumn("FieldPromptType")
           Dim colFieldPromptIndex As New DataColumn("FieldPromptIndex")
           Dim colAuditPromptValue As New DataColumn("AuditPromptValue")
           Dim colFieldAbstractTable As New DataColumn("FieldAbstractTable")
           Dim colFieldInvisible As New DataColumn("FieldInvisible")
           Dim colFieldValue As New DataColumn("FieldValue")
           Dim drRow As DataRow
           Dim rdrField As OleDbDataReader = Nothing
           Dim iApItems As Integer
           Dim comField As New OleDbCommand("SELECT controltablename FROM naaccrparameters WHERE [current] = 1", _conCustom)

           dtTable.Columns.Add(colFieldName)
           dtTable.Columns.Add(colFieldNumber)
           dtTable.Columns.Add(colFieldDescription)
           dtTable.Columns.Add(colFieldStart)
           dtTable.Columns.Add(colFieldLength)
           dtTable.Columns.Add(colFieldStop)
           dtTable.Columns.Add(colFieldJustify)
           dtTable.Columns.Add(colFieldPromptType)
           dtTable.Columns.Add(colFieldPromptIndex)
           dtTable.Columns.Add(colAuditPromptValue)
           dtTable.Columns.Add(colFieldAbstractTable)
           dtTable.Columns.Add(colFieldInvisible)
           dtTable.Columns.Add(colFieldValue)
           Dim sTable As String = comField.ExecuteScalar
           comField.CommandText = _
               String.Format("SELECT {0}.* FROM ExtractFields, {0} " & _
                   "WHERE {0}.naaccr_item_no = ExtractFields.Field AND ExtractID = {1} AND APAbsTable > 0 AND seq > 0 ORDER BY seq", sTable, DisplayID)


           Dim bHasAbsRefID As Boolean
           Try
               rdrField = comField.ExecuteReader
               iApItems = 0
               ReDim sFields(iApItems)
               Do While rdrField.Read
                   drRow = dtTable.NewRow
                   drRow("FieldName") = rdrField("FieldName")
                   drRow("FieldNumber") = rdrField("NAACCR_Item_No")
                   drRow("FieldDescription") = rdrField("Description")
                   drRow("FieldLength") = rdrField("FieldLength")
                   drRow("FieldStart") = rdrField("ColumnStart")
                   drRow("FieldStop") = rdrField("ColumnStop")
                   drRow("FieldJustify") = rdrField("Justification")
                   drRow("FieldPromptType") = rdrField("Prompting")
                   drRow("FieldPromptIndex") = rdrField("PromptingValue")
                   drRow("AuditPromptValue") = rdrField("AuditPromptValue")
                   drRow("FieldAbstractTable") = rdrField("APAbsTable")
                   drRow("FieldInvisible") = False
                   drRow("FieldValue") = String.Empty
                   dtTable.Rows.Add(drRow)
                   If rdrField("FieldName") = "AbsRefID" Then
                       bHasAbsRefID = True
                   Else
                       sFields(iApItems) = rdrField("FieldName")
                       iApItems += 1
                       ReDim Preserve sFields(iApItems)
                   End If
               Loop

               rdrField.Close()

               If Not bHasAbsRefID Then
                   comField.CommandText = String.Format("SELECT * FROM {0} WHERE fieldname = 'AbsRefID'", sTable)
                   rdrField = comField.ExecuteReader
                   Do While rdrField.Read
                       drRow = dtTable.NewRow
                       drRow("FieldName") = rdrField("FieldName")
                       drRow("FieldNumber") = rdrField("NAACCR_Item_No")
                       drRow("FieldDescription") = rdrField("Description")
                       drRow("FieldLength") = rdrField("FieldLength")
                       drRow("FieldStart") = rdrField("ColumnStart")
                       drRow("FieldStop") = rdrField("ColumnStop")
                       drRow("FieldJustify") = rdrField("Justification")
                       drRow("FieldPromptType") = rdrField("Prompting")
                       drRow("FieldPromptIndex") = rdrField("PromptingValue")
                       drRow("AuditPromptValue") = rdrField("AuditPromptValue")
                       drRow("FieldAbstractTable") = rdrField("APAbsTable")
                       drRow("FieldInvisible") = True
                       drRow("FieldValue") = String.Empty
                       dtTable.Rows.Add(drRow)
                   Loop
                   rdrField.Close()
               End If
               Return dtTable
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetDelimitedExportEntryTable" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               dtTable.Dispose()
               rdrField.Close()
               comField.Dispose()
           End Try
       End Function

       ''' <summary>
       ''' Builds the audit-comment export layout: displayfields rows with a nonzero CTL_Array_AP, a
       ''' Prompting other than 'X' and a positive fieldsequence, every row hidden, plus the
       ''' AbsRefID fallback. sFields follows the same trailing-empty-slot rule as
       ''' GetExportEntryTable.
       ''' </summary>
       Public Function GetAuditCommentExportEntryTable(ByVal DisplayID As Int32, ByRef sFields() As String) As DataTable
           Dim dtTable As New DataTable("Export")
           Dim colFieldName As New DataColumn("FieldName")
           Dim colFieldNumber As New DataColumn("FieldNumber")
           Dim colFieldDescription As New DataColumn("FieldDescription")
           Dim colFieldStart As New DataColumn("FieldStart")
           Dim colFieldLength As New DataColumn("FieldLength")
           Dim colFieldStop As New DataColumn("FieldStop")
           Dim colFieldJustify As New DataColumn("FieldJustify")
           Dim colFieldPromptType As New DataColumn("FieldPromptType")
           Dim colFieldPromptIndex As New DataColumn("FieldPromptIndex")
           Dim colAuditPromptValue As New DataColumn("AuditPromptValue")
           Dim colFieldAbstractTable As New DataColumn("FieldAbstractTable")
           Dim colFieldInvisible As New DataColumn("FieldInvisible")
           Dim colFieldValue As New DataColumn("FieldValue")
           Dim drRow As DataRow
           Dim rdrField As OleDbDataReader = Nothing
           Dim iApItems As Integer
           Dim comField As New OleDbCommand("SELECT controltablename FROM naaccrparameters WHERE [current] = 1", _conCustom)

           ' The table is renamed to the display ID as text, so 12 becomes '12', replacing the
           ' 'Export' name it was created with.
           dtTable.TableName = DisplayID
           dtTable.Columns.Add(colFieldName)
           dtTable.Columns.Add(colFieldNumber)
           dtTable.Columns.Add(colFieldDescription)
           dtTable.Columns.Add(colFieldStart)
           dtTable.Columns.Add(colFieldLength)
           dtTable.Columns.Add(colFieldStop)
           dtTable.Columns.Add(colFieldJustify)
           dtTable.Columns.Add(colFieldPromptType)
           dtTable.Columns.Add(colFieldPromptIndex)
           dtTable.Columns.Add(colAuditPromptValue)
           dtTable.Columns.Add(colFieldAbstractTable)
           dtTable.Columns.Add(colFieldInvisible)
           dtTable.Columns.Add(colFieldValue)
           Dim sTable As String = comField.ExecuteScalar
           ' displayfields.naaccr_item_no is aliased directly to FieldNumber, which the loop
           ' reads.
           comField.CommandText = _
               String.Format("SELECT *, displayfields.naaccr_item_no as FieldNumber FROM displayfields, {0} " & _
                   "WHERE {0}.naaccr_item_no = displayfields.naaccr_item_no AND displayid = {1} AND {0}.CTL_Array_AP <> 0  AND Prompting <> 'X' AND fieldsequence > 0 ORDER BY fieldsequence", sTable, DisplayID)

           Dim bHasAbsRefID As Boolean
           Try
               rdrField = comField.ExecuteReader
               iApItems = 0
               ReDim sFields(iApItems)
               Do While rdrField.Read
                   drRow = dtTable.NewRow
                   drRow("FieldName") = rdrField("FieldName")
                   drRow("FieldNumber") = rdrField("FieldNumber")
                   drRow("FieldDescription") = rdrField("Description")
                   drRow("FieldLength") = rdrField("FieldLength")
                   drRow("FieldStart") = rdrField("ColumnStart")
                   drRow("FieldStop") = rdrField("ColumnStop")
                   drRow("FieldJustify") = rdrField("Justification")
                   drRow("FieldPromptType") = rdrField("Prompting")
                   drRow("FieldPromptIndex") = rdrField("PromptingValue")
                   drRow("AuditPromptValue") = rdrField("AuditPromptValue")
                   drRow("FieldAbstractTable") = rdrField("APAbsTable")
                   ' Rows here are hidden, whereas display rows are visible in the other export
                   ' builders.
                   drRow("FieldInvisible") = True
                   drRow("FieldValue") = String.Empty
                   dtTable.Rows.Add(drRow)
                   If rdrField("FieldName") = "AbsRefID" Then
                       bHasAbsRefID = True
                   Else
                       sFields(iApItems) = rdrField("FieldName")
                       iApItems += 1
                       ReDim Preserve sFields(iApItems)
                   End If
               Loop

               rdrField.Close()

               If Not bHasAbsRefID Then
                   comField.CommandText = String.Format("SELECT * FROM {0} WHERE fieldname = 'AbsRefID'", sTable)
                   rdrField = comField.ExecuteReader
                   Do While rdrField.Read
                       drRow = dtTable.NewRow
                       drRow("FieldName") = rdrField("FieldName")
                       drRow("FieldNumber") = rdrField("NAACCR_Item_No")
                       drRow("FieldDescription") = rdrField("Description")
                       drRow("FieldLength") = rdrField("FieldLength")
                       drRow("FieldStart") = rdrField("ColumnStart")
                       drRow("FieldStop") = rdrField("ColumnStop")
                       drRow("FieldJustify") = rdrField("Justification")
                       drRow("FieldPromptType") = rdrField("Prompting")
                       drRow("FieldPromptIndex") = rdrField("PromptingValue")
                       drRow("AuditPromptValue") = rdrField("AuditPromptValue")
                       drRow("FieldAbstractTable") = rdrField("APAbsTable")
                       drRow("FieldInvisible") = True
                       drRow("FieldValue") = String.Empty
                       dtTable.Rows.Add(drRow)
                   Loop
                   rdrField.Close()
               End If
               Return dtTable
           Catch ex As Exception
               GlobalVariables.log.Write("Problem found in DisplayHandler.GetAuditCommentExportEntryTable" & vbNewLine & ex.Message, True, False)
               Throw
           Finally
               dtTable.Dispose()
               rdrField.Close()
               comField.Dispose()
           End Try
       End Function

#End Region

   End Class
