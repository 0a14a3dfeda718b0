''' <summary>
''' The entry, print and edit-set members the screens call.
''' </summary>
Partial Public Class DisplayHandler

    ''' <summary>
    ''' The data-entry table of a display for a user: its fields with their sections, labels,
    ''' defaults, messages and XML ids. The common dictionary builds it.
    ''' </summary>
    Public Function GetDataEntryTable(ByVal DisplayID As Integer, ByVal User As String) As DataTable
        Return AbstractPlus.Common.NAACCRDictionary.GetDataEntryTable(DisplayID, User)
    End Function

    ''' <summary>
    ''' The fields of a display as the print screens lay them out (section, label, prompting,
    ''' table); the hidden ones only when bIncludeInvisible.
    ''' </summary>
    Public Function GetPrintDataTable(ByVal DisplayID As Integer, ByVal bIncludeInvisible As Boolean) As DataTable
        Dim dtTable As DataTable = GetAuditCommentDataEntryTable(DisplayID)
        dtTable.TableName = "Print"
        If Not bIncludeInvisible Then
            For Each drRow As DataRow In dtTable.Select()
                If drRow("FieldName").ToString.ToUpper <> "ABSREFID" AndAlso CBool(If(IsDBNull(drRow("FieldInvisible")), False, drRow("FieldInvisible"))) Then
                    dtTable.Rows.Remove(drRow)
                End If
            Next
        End If
        Return dtTable
    End Function

    Public Function GetAuditPrintDataTable(ByVal DisplayID As Integer, ByVal bIncludeInvisible As Boolean) As DataTable
        Return GetPrintDataTable(DisplayID, bIncludeInvisible)
    End Function

    Public Function GetTumorPrintDataTable(ByVal DisplayID As Integer, ByVal bIncludeInvisible As Boolean) As DataTable
        Return GetPrintDataTable(DisplayID, bIncludeInvisible)
    End Function

    ''' <summary>
    ''' Replaces the fields of a display. Fields holds the screen's list, each entry ended by |:
    ''' "%s=Section" starts a section, "%n=item%p=protected%i=invisible%v=default%l= label" is a
    ''' field of it. A field's audit settings are kept from before.
    ''' </summary>
    Public Sub AddDisplayFields(ByVal DisplayID As Integer, ByVal Fields As String)
        Dim trnSave As OleDbTransaction = _conCustom.BeginTransaction()
        Dim comSave As New OleDbCommand("SELECT * FROM displayfields WHERE displayid = ?", _conCustom, trnSave)
        Dim daOld As New OleDbDataAdapter(comSave)
        Dim dtOld As New DataTable
        Try
            comSave.Parameters.AddWithValue("@displayid", DisplayID)
            daOld.Fill(dtOld)
            comSave.CommandText = "DELETE FROM displayfields WHERE displayid = ?"
            comSave.ExecuteNonQuery()

            Dim sSection As String = String.Empty
            Dim iSequence As Integer = 0
            For Each sEntry As String In Fields.Split("|"c)
                If sEntry.StartsWith("%s=") Then
                    sSection = sEntry.Substring(3)
                ElseIf sEntry.StartsWith("%n=") Then
                    Dim sValues As New Dictionary(Of String, String)
                    For Each sPart As String In sEntry.Split(New String() {"%"}, StringSplitOptions.RemoveEmptyEntries)
                        If sPart.Length >= 2 AndAlso sPart(1) = "="c Then sValues(sPart.Substring(0, 1)) = sPart.Substring(2)
                    Next
                    Dim iItem As Integer = CInt(sValues("n"))
                    iSequence += 1
                    Dim drOld() As DataRow = dtOld.Select("naaccr_item_no = " & iItem)
                    comSave.Parameters.Clear()
                    comSave.CommandText = "INSERT INTO displayfields (displayid, naaccr_item_no, fieldsequence, sectionname, Protected, invisible, defaultval, DisplayLabel, AuditField, AuditComments, AuditDiscrepancy) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                    comSave.Parameters.AddWithValue("@displayid", DisplayID)
                    comSave.Parameters.AddWithValue("@naaccr_item_no", iItem)
                    comSave.Parameters.AddWithValue("@fieldsequence", iSequence)
                    comSave.Parameters.AddWithValue("@sectionname", sSection)
                    comSave.Parameters.AddWithValue("@Protected", ToFlag(If(sValues.ContainsKey("p"), sValues("p"), "")))
                    comSave.Parameters.AddWithValue("@invisible", ToFlag(If(sValues.ContainsKey("i"), sValues("i"), "")))
                    comSave.Parameters.AddWithValue("@defaultval", If(sValues.ContainsKey("v"), sValues("v"), ""))
                    comSave.Parameters.AddWithValue("@DisplayLabel", If(sValues.ContainsKey("l"), sValues("l").Trim, ""))
                    For Each sAudit As String In {"AuditField", "AuditComments", "AuditDiscrepancy"}
                        comSave.Parameters.AddWithValue("@" & sAudit, If(drOld.Length > 0 AndAlso dtOld.Columns.Contains(sAudit), drOld(0)(sAudit), False))
                    Next
                    comSave.ExecuteNonQuery()
                End If
            Next
            trnSave.Commit()
        Catch ex As Exception
            GlobalVariables.log.Write("Problem found in DisplayHandler.AddDisplayFields" & vbNewLine & ex.Message, True, False)
            trnSave.Rollback()
            Throw
        Finally
            daOld.Dispose()
            comSave.Dispose()
        End Try
    End Sub

    Private Shared Function ToFlag(ByVal sValue As String) As Boolean
        Dim bValue As Boolean
        If Boolean.TryParse(sValue.Trim, bValue) Then Return bValue
        Return Val(sValue) <> 0
    End Function

    ''' <summary>
    ''' Stores the edit-set preference of a display: the CS calculation options (bit flags), the
    ''' edit set and its run and skip settings, and for audit displays the blind settings.
    ''' </summary>
    Public Sub SaveEditsetOptions(ByVal iCSOptions As Integer, ByVal DisplayID As Integer, ByVal objEditsetPref As Object, ByVal bAudit As Boolean, ByVal bBlindAudit As Boolean, ByVal bBlindAuditText As Boolean)
        Dim comSave As New OleDbCommand With {.Connection = _conCustom}
        Try
            Dim sSQL As String = "UPDATE Preferences SET cscalculation = ?"
            comSave.Parameters.AddWithValue("@cscalculation", iCSOptions)
            If objEditsetPref IsNot Nothing Then
                sSQL &= ", editsetname = ?, runmulti = ?, runonmove = ?, runonopen = ?, runonsave = ?, runsingle = ?, skipempty = ?, skipfail = ?, suppresswarn = ?, SuppressInit = ?"
                With objEditsetPref
                    comSave.Parameters.AddWithValue("@editsetname", CStr(.EditsetName))
                    comSave.Parameters.AddWithValue("@runmulti", CBool(.RunMulti))
                    comSave.Parameters.AddWithValue("@runonmove", CBool(.RunOnMove))
                    comSave.Parameters.AddWithValue("@runonopen", CBool(.RunOnOpen))
                    comSave.Parameters.AddWithValue("@runonsave", CBool(.RunOnSave))
                    comSave.Parameters.AddWithValue("@runsingle", CBool(.RunSingle))
                    comSave.Parameters.AddWithValue("@skipempty", CBool(.SkipEmpty))
                    comSave.Parameters.AddWithValue("@skipfail", CBool(.SkipFail))
                    comSave.Parameters.AddWithValue("@suppresswarn", CBool(.SuppressWarning))
                    comSave.Parameters.AddWithValue("@SuppressInit", CBool(.SuppressInit))
                End With
            End If
            If bAudit Then
                sSQL &= ", BlindAudit = ?, BlindAuditText = ?"
                comSave.Parameters.AddWithValue("@BlindAudit", bBlindAudit)
                comSave.Parameters.AddWithValue("@BlindAuditText", bBlindAuditText)
            End If
            comSave.CommandText = sSQL & " WHERE displayid = ?"
            comSave.Parameters.AddWithValue("@displayid", DisplayID)
            comSave.ExecuteNonQuery()
        Catch ex As Exception
            GlobalVariables.log.Write("Problem found in DisplayHandler.SaveEditsetOptions" & vbNewLine & ex.Message, True, False)
            Throw
        Finally
            comSave.Dispose()
        End Try
    End Sub

End Class
