''' <summary>
''' Logs, doctor and hospital codes, the print tables the reports read, field messages, the
''' surgery and neoadjuvant lookups, challenge questions and a few settings.
''' </summary>
Partial Public Class DataManager

#Region "Helpers"

    Private Function FillTable(ByVal cn As OleDbConnection, ByVal sSQL As String, ParamArray values() As Object) As DataTable
        Dim cmd As New OleDbCommand(sSQL, cn)
        Dim da As New OleDbDataAdapter(cmd)
        Dim dt As New DataTable
        Try
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            da.Fill(dt)
            Return dt
        Finally
            da.Dispose()
            cmd.Dispose()
        End Try
    End Function

    Private Function Execute(ByVal cn As OleDbConnection, ByVal sSQL As String, ParamArray values() As Object) As Integer
        Dim cmd As New OleDbCommand(sSQL, cn)
        Try
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            Return cmd.ExecuteNonQuery()
        Finally
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Appends every row of objRows to the table of the same columns.
    ''' </summary>
    Private Sub InsertRows(ByVal sTable As String, ByVal objRows As DataTable)
        Dim sColumns As New List(Of String)
        Dim sMarks As New List(Of String)
        For Each col As DataColumn In objRows.Columns
            sColumns.Add("[" & col.ColumnName & "]")
            sMarks.Add("?")
        Next
        Dim sSQL As String = String.Format("INSERT INTO {0} ({1}) VALUES ({2})", sTable, String.Join(", ", sColumns), String.Join(", ", sMarks))
        For Each drRow As DataRow In objRows.Rows
            Execute(_conAbsPlus, sSQL, drRow.ItemArray)
        Next
    End Sub

    ''' <summary>
    ''' Some screens double the quotes of their texts for SQL text; with parameters the value is
    ''' stored as typed.
    ''' </summary>
    Private Shared Function Unquote(ByVal sValue As String) As String
        Return If(sValue, String.Empty).Replace("''", "'")
    End Function

#End Region

#Region "Import and export logs"

    Public Sub AddImportLog(ByVal iTotalRecords As Integer, ByVal iRecordsImported As Integer, ByVal sUserID As String, ByVal sFileName As String)
        Try
            Execute(_conAbsPlus, "INSERT INTO ImportLog (ImportDate, UserID, FileName, TotalRecords, RecordsImported) VALUES (?, ?, ?, ?, ?)",
                    Date.Now, sUserID, sFileName, iTotalRecords, iRecordsImported)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.AddImportLog", ex.Message, True)
            Throw
        End Try
    End Sub

    Public Function GetImportLog() As DataTable
        Try
            Return FillTable(_conAbsPlus, "SELECT ImportDate AS DateImported, UserID AS AuthID, FileName, TotalRecords AS AbsCount, RecordsImported AS AbsImported FROM ImportLog ORDER BY ImportDate DESC")
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetImportLog", ex.Message, True)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The imports from the start date through the whole of the end date (dates as M/D/YYYY).
    ''' </summary>
    Public Function GetImportLog(ByVal sStartDate As String, ByVal sEndDate As String) As DataTable
        Try
            Return FillTable(_conAbsPlus, "SELECT ImportDate AS DateImported, UserID AS AuthID, FileName, TotalRecords AS AbsCount, RecordsImported AS AbsImported FROM ImportLog WHERE ImportDate >= ? AND ImportDate < ? ORDER BY ImportDate DESC",
                             CDate(sStartDate).Date, CDate(sEndDate).Date.AddDays(1))
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetImportLog", ex.Message, True)
            Throw
        End Try
    End Function

    Private Const EXPORT_LOG_SELECT As String = "SELECT DateExported, UserID AS AuthID, Type, ExportFieldsID, RecordCount AS AbsCount, RecordCount AS Marked, FileName, SQLtext, RegIDs, Comments, ExportLogID AS OffloadID FROM ExportLog"

    Public Function GetExportLog() As DataTable
        Try
            Return FillTable(_conAbsPlus, EXPORT_LOG_SELECT & " ORDER BY DateExported DESC")
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetExportLog", ex.Message, True)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' One export by its log number.
    ''' </summary>
    Public Function GetExportLog(ByVal iLogID As Integer) As DataTable
        Try
            Return FillTable(_conAbsPlus, EXPORT_LOG_SELECT & " WHERE ExportLogID = ?", iLogID)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetExportLog", ex.Message, True)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The exports that held the abstract (RegIDs lists the exported abstract numbers).
    ''' </summary>
    Public Function GetExportLog(ByVal sAbsRefID As String) As DataTable
        Return KeepExportsOf(GetExportLog(), sAbsRefID)
    End Function

    Public Function GetExportLog(ByVal sFromDate As String, ByVal sToDate As String) As DataTable
        Try
            Return FillTable(_conAbsPlus, EXPORT_LOG_SELECT & " WHERE DateExported >= ? AND DateExported < ? ORDER BY DateExported DESC",
                             CDate(sFromDate).Date, CDate(sToDate).Date.AddDays(1))
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetExportLog", ex.Message, True)
            Throw
        End Try
    End Function

    Public Function GetExportLog(ByVal sFromDate As String, ByVal sToDate As String, ByVal sAbsRefID As String) As DataTable
        Return KeepExportsOf(GetExportLog(sFromDate, sToDate), sAbsRefID)
    End Function

    Private Shared Function KeepExportsOf(ByVal dtLog As DataTable, ByVal sAbsRefID As String) As DataTable
        For Each drLog As DataRow In dtLog.Select()
            Dim sIDs() As String = drLog("RegIDs").ToString.Split(","c)
            If Not sIDs.Any(Function(s) s.Trim = sAbsRefID.Trim) Then dtLog.Rows.Remove(drLog)
        Next
        Return dtLog
    End Function

#End Region

#Region "Doctors and hospitals"

    Public Sub DeleteDoctorRecords()
        Try
            Execute(_conLocal, "DELETE FROM DoctorQuery")
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.DeleteDoctorRecords", ex.Message, True)
            Throw
        End Try
    End Sub

    Public Sub DeleteDoctorRecord(ByVal sDocID As String)
        Try
            Execute(_conLocal, "DELETE FROM DoctorQuery WHERE DOCID = ?", sDocID)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.DeleteDoctorRecord", ex.Message, True)
            Throw
        End Try
    End Sub

    Public Sub DeleteDoctorRecordByNPICode(ByVal sNPICode As String)
        Try
            Execute(_conLocal, "DELETE FROM DoctorQuery WHERE NPICode = ?", sNPICode)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.DeleteDoctorRecordByNPICode", ex.Message, True)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Stores a doctor. When editing (bUpdate) a doctor of the same code (or NPI code, without a
    ''' code) is replaced; an import returns False for a code already there and stores nothing.
    ''' </summary>
    Public Function SaveDQSRecord(ByVal objDoc As Doctors, ByVal bUpdate As Boolean) As Boolean
        Try
            Dim sKeyColumn As String = If(String.IsNullOrEmpty(objDoc.DocID), "NPICode", "DOCID")
            Dim sKey As String = If(String.IsNullOrEmpty(objDoc.DocID), objDoc.NPICode, objDoc.DocID)
            Dim iFound As Integer = FillTable(_conLocal, String.Format("SELECT DOCID FROM DoctorQuery WHERE {0} = ?", sKeyColumn), sKey).Rows.Count
            If iFound > 0 Then
                If Not bUpdate Then Return False
                Execute(_conLocal, String.Format("DELETE FROM DoctorQuery WHERE {0} = ?", sKeyColumn), sKey)
            End If
            With objDoc
                ' The suppress-letter flag comes as the file's or the grid's text (Y, 1, True).
                Dim bSuppress As Boolean = {"Y", "1", "-1", "TRUE"}.Contains(If(.SurpressLet, String.Empty).Trim.ToUpper)
                Execute(_conLocal, "INSERT INTO DoctorQuery (DOCID, LASTNAME, FIRSTNAME, ADDRESS1, ADDRESS2, ADDRESSNAME, CITY, STATE, ZIPCODE, PHONE, SPECIALTY, PRACTICE, PATHLOC, SUPRESSLET, NPICode) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                        .DocID, Unquote(.LastName), Unquote(.FirstName), Unquote(.Addr1), Unquote(.Addr2), Unquote(.AddrName), Unquote(.City), .State, .ZipCode, .Phone,
                        Unquote(.Specialty), Unquote(.Practice), Unquote(.PathLoc), bSuppress, .NPICode)
            End With
            Return True
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.SaveDQSRecord", ex.Message, True)
            Throw
        End Try
    End Function

    Public Sub DeleteHospitalRecords()
        Try
            Execute(_conLocal, "DELETE FROM HospCodes")
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.DeleteHospitalRecords", ex.Message, True)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Stores a facility; False when its code is there already.
    ''' </summary>
    Public Function SaveFacilityRecord(ByVal objHospital As Hospitals) As Boolean
        Try
            If FillTable(_conLocal, "SELECT [Value] FROM HospCodes WHERE [Value] = ?", objHospital.Code).Rows.Count > 0 Then Return False
            Execute(_conLocal, String.Format("INSERT INTO HospCodes ([Value], [{0}], ContactName, Phone, NPICode) VALUES (?, ?, ?, ?, ?)", My.Resources.LabelField),
                    objHospital.Code, Unquote(objHospital.HospitalName), Unquote(objHospital.ContactName), objHospital.Phone, objHospital.NPICode)
            Return True
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.SaveFacilityRecord", ex.Message, True)
            Throw
        End Try
    End Function

#End Region

#Region "Print tables"

    ''' <summary>
    ''' PrtFile holds the lines of the abstracts being printed; the report reads all of it.
    ''' </summary>
    Public Sub DeletePrintRecords()
        Try
            Execute(_conAbsPlus, "DELETE FROM PrtFile")
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.DeletePrintRecords", ex.Message, True)
            Throw
        End Try
    End Sub

    Public Sub SavePrintRecord(ByVal objPrint As DataTable)
        Try
            InsertRows("PrtFile", objPrint)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.SavePrintRecord", ex.Message, True)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The values come with their quotes doubled; they are stored as they read.
    ''' </summary>
    Public Sub SaveAuditPrintRecord(ByVal objPrint As DataTable)
        Try
            If objPrint.Columns.Contains("Value") Then
                For Each drRow As DataRow In objPrint.Rows
                    drRow("Value") = Unquote(drRow("Value").ToString)
                Next
            End If
            InsertRows("AuditPrintFile", objPrint)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.SaveAuditPrintRecord", ex.Message, True)
            Throw
        End Try
    End Sub

    Public Sub DeleteAuditCasefindingResultsRecords()
        Try
            Execute(_conAbsPlus, "DELETE FROM AuditCasefindingResults")
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.DeleteAuditCasefindingResultsRecords", ex.Message, True)
            Throw
        End Try
    End Sub

    Public Sub SaveAuditCasefindingResultsRecords(ByVal sCaption As String, ByVal iTotal As Integer, ByVal dPercent As Double)
        Try
            Execute(_conAbsPlus, "INSERT INTO AuditCasefindingResults (Caption, Total, Percents) VALUES (?, ?, ?)", sCaption, iTotal, dPercent)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.SaveAuditCasefindingResultsRecords", ex.Message, True)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' How many of the audited abstracts the case source found: one row, caption and Total.
    ''' </summary>
    Public Function ReadCasefindingCaseSourceCounts(ByVal sCaseSource As String) As DataTable
        Try
            Return FillTable(_conAbsPlus, "SELECT CaseSource AS caption, COUNT(*) AS Total FROM Abstracts WHERE CaseSource = ? GROUP BY CaseSource", sCaseSource)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.ReadCasefindingCaseSourceCounts", ex.Message, True)
            Throw
        End Try
    End Function

#End Region

#Region "Field messages, capitalization and sections"

    ''' <summary>
    ''' Sets the message of a field (its quotes come doubled), adding it when the field has none.
    ''' </summary>
    Public Sub UpdateFieldMessage(ByVal sMessage As String, ByVal iNAACCRItemNo As Integer)
        Try
            Dim sField As String = My.Resources.MessageField
            If Execute(_conMaster, String.Format("UPDATE FieldMessages SET [{0}] = ? WHERE NAACCR_ITEM_NO = ?", sField), Unquote(sMessage), iNAACCRItemNo) = 0 Then
                Execute(_conMaster, String.Format("INSERT INTO FieldMessages (NAACCR_ITEM_NO, [{0}]) VALUES (?, ?)", sField), iNAACCRItemNo, Unquote(sMessage))
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.UpdateFieldMessage", ex.Message, True)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The fields to be kept in capitals (NAACCR_ITEM_NO, Capitalization = 'Upper').
    ''' </summary>
    Public Function GetFieldCapitalization() As DataTable
        Try
            Return FillTable(_conCustom, "SELECT NAACCR_ITEM_NO, Capitalization FROM FieldCapitalization")
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetFieldCapitalization", ex.Message, True)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' For each section of the display, how many of its fields have each prompting type
    ''' (SECTION, ItemType, TypeCount).
    ''' </summary>
    Public Function GetSectionInfoByPrompting(ByVal DisplayID As Integer) As DataTable
        Try
            Dim sTable As String = CStr(GetNAACCRParameters(1).Rows(0)("ControlTableName"))
            Return FillTable(_conCustom, String.Format("SELECT displayfields.sectionname AS SECTION, {0}.Prompting AS ItemType, COUNT(*) AS TypeCount FROM displayfields, {0} WHERE {0}.naaccr_item_no = displayfields.naaccr_item_no AND displayfields.displayid = ? AND displayfields.fieldsequence > 0 GROUP BY displayfields.sectionname, {0}.Prompting", sTable), DisplayID)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetSectionInfoByPrompting", ex.Message, True)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The registry the package was customized for ("Standard Edition" when none).
    ''' </summary>
    Public Function GetCancerRegistryName(ByVal objConn As OleDbConnection) As String
        Try
            OpenConnection(objConn)
            Dim dt As DataTable = FillTable(objConn, "SELECT CancerRegistryName FROM CUSTOMIZATIONINFO")
            If dt.Rows.Count = 0 Then Return String.Empty
            Return dt.Rows(0)("CancerRegistryName").ToString
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetCancerRegistryName", ex.Message, True)
            Throw
        End Try
    End Function

#End Region

#Region "Surgery and neoadjuvant lookups"

    ' A lookup is named by its table (e.g. Surgery_STOMACH, neoadjuvTherapyRxEffect_Breast): its
    ' codes and its texts (Title, Heading, Note, Footnote) are the rows of that name.

    Private Function GetLookupTitle(ByVal sTextTable As String, ByVal sName As String) As String
        Dim dt As DataTable = GetLookupTexts(sTextTable, sName, "Title")
        If dt.Rows.Count = 0 Then Return String.Empty
        Return dt.Rows(0)(0).ToString
    End Function

    Private Function GetLookupTexts(ByVal sTextTable As String, ByVal sName As String, ByVal sTextType As String) As DataTable
        Try
            Return FillTable(_conMaster, String.Format("SELECT TextValue FROM {0} WHERE TableName = ? AND TextType = ? ORDER BY Seq", sTextTable), sName, sTextType)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetLookupTexts", ex.Message, True)
            Throw
        End Try
    End Function

    Private Function GetLookupCodes(ByVal sCodeTable As String, ByVal sName As String) As DataTable
        Try
            Return FillTable(_conMaster, String.Format("SELECT Code, Description FROM {0} WHERE TableName = ? ORDER BY Seq", sCodeTable), sName)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetLookupCodes", ex.Message, True)
            Throw
        End Try
    End Function

    Public Function GetSurgeryTitle(ByVal sTable As String) As String
        Return GetLookupTitle("SurgeryText", sTable)
    End Function

    Public Function GetSurgeryHeadings(ByVal sTable As String) As DataTable
        Return GetLookupTexts("SurgeryText", sTable, "Heading")
    End Function

    Public Function GetSurgeryNotes(ByVal sTable As String) As DataTable
        Return GetLookupTexts("SurgeryText", sTable, "Note")
    End Function

    Public Function GetSurgeryFootnotes(ByVal sTable As String) As DataTable
        Return GetLookupTexts("SurgeryText", sTable, "Footnote")
    End Function

    Public Function GetSurgeryLookup(ByVal sTable As String) As DataTable
        Return GetLookupCodes("SurgeryLookup", sTable)
    End Function

    Public Function GetNeoadjuvantTitle(ByVal sTable As String) As String
        Return GetLookupTitle("NeoadjuvantText", sTable)
    End Function

    Public Function GetNeoadjuvantHeadings(ByVal sTable As String) As DataTable
        Return GetLookupTexts("NeoadjuvantText", sTable, "Heading")
    End Function

    Public Function GetNeoadjuvantNotes(ByVal sTable As String) As DataTable
        Return GetLookupTexts("NeoadjuvantText", sTable, "Note")
    End Function

    Public Function GetNeoadjuvantFootnotes(ByVal sTable As String) As DataTable
        Return GetLookupTexts("NeoadjuvantText", sTable, "Footnote")
    End Function

    Public Function GetNeoadjuvantLookup(ByVal sTable As String) As DataTable
        Return GetLookupCodes("NeoadjuvantLookup", sTable)
    End Function

#End Region

#Region "Challenge questions"

    ''' <summary>
    ''' The questions users may pick (ID, Question).
    ''' </summary>
    Public Function GetChallengeQuestions() As DataTable
        Try
            Return FillTable(_conAbsPlus, "SELECT ID, Question FROM ChallengeQuestions ORDER BY ID")
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetChallengeQuestions", ex.Message, True)
            Throw
        End Try
    End Function

    Public Sub AddChallengeQuestion(ByVal sQuestion As String)
        Try
            Execute(_conAbsPlus, "INSERT INTO ChallengeQuestions (Question) VALUES (?)", sQuestion)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.AddChallengeQuestion", ex.Message, True)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Removes a question; one a user has answered stays unless bRemoveAnswers, which removes
    ''' the answers too. False when it stays.
    ''' </summary>
    Public Function RemoveChallengeQuestion(ByVal iQuestionID As Integer, ByVal bRemoveAnswers As Boolean) As Boolean
        Try
            If FillTable(_conAbsPlus, "SELECT UserID FROM ChallengeAnswers WHERE ChallengeID = ?", iQuestionID).Rows.Count > 0 Then
                If Not bRemoveAnswers Then Return False
                Execute(_conAbsPlus, "DELETE FROM ChallengeAnswers WHERE ChallengeID = ?", iQuestionID)
            End If
            Execute(_conAbsPlus, "DELETE FROM ChallengeQuestions WHERE ID = ?", iQuestionID)
            Return True
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.RemoveChallengeQuestion", ex.Message, True)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The user's answers (ChallengeID, Answer as a hash).
    ''' </summary>
    Public Function GetUsersChallengeQuestions(ByVal sUserID As String) As DataTable
        Try
            Return FillTable(_conAbsPlus, "SELECT ChallengeID, Answer FROM ChallengeAnswers WHERE UserID = ? ORDER BY ChallengeID", sUserID)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetUsersChallengeQuestions", ex.Message, True)
            Throw
        End Try
    End Function

    Public Sub SaveChallengeAnswers(ByVal sUserID As String, ByVal iChallengeID As Integer, ByVal sAnswer As String)
        Try
            Execute(_conAbsPlus, "DELETE FROM ChallengeAnswers WHERE UserID = ? AND ChallengeID = ?", sUserID, iChallengeID)
            Execute(_conAbsPlus, "INSERT INTO ChallengeAnswers (UserID, ChallengeID, Answer) VALUES (?, ?, ?)", sUserID, iChallengeID, sAnswer)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.SaveChallengeAnswers", ex.Message, True)
            Throw
        End Try
    End Sub

    Public Sub RemoveAllUsersChallengeAnswers(ByVal sUserID As String)
        Try
            Execute(_conAbsPlus, "DELETE FROM ChallengeAnswers WHERE UserID = ?", sUserID)
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.RemoveAllUsersChallengeAnswers", ex.Message, True)
            Throw
        End Try
    End Sub

    Public Function IsAnyUserExists() As Boolean
        Try
            Return GetUserCount() > 0
        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.IsAnyUserExists", ex.Message, True)
            Throw
        End Try
    End Function

#End Region

End Class
