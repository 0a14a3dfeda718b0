' Holds three groups of DataManager helpers. The audit-print methods empty AuditDataQualityPrt and
' AuditPrintFile and write DataTable rows into AuditDataQualityPrt over the shared _conAbsPlus
' connection, which they never open or close. The date functions turn slash-separated date text
' into eight-digit CCYYMMDD text and return an empty string for anything they reject. Two of them
' check day ranges and the 88 and 99 codes against the year constants declared here, and
' x_ConvertDateFormatToNAACCRFormat uses GetDigitOnly to strip stray characters. The copy methods
' clear tables on a target connection and refill them from a source, through a Jet IN clause when
' App.DBType is Access and through CopySQLTablestoAccess otherwise.
Option Strict On
Option Explicit On

Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports AbstractPlus.Logger

Partial Public Class DataManager

#Region "Global Declaration Section"

#End Region


#Region " Audit Print Chart Data Count Function "


    ''' <summary>
    ''' Four-digit year values that the date checks single out. Year 9999 rejects day 99 in months 1
    ''' to 12 and rejects an ordinary day in month 99. Month 88 passes only with day 88 and year
    ''' 8888. Both years skip the final H check.
    ''' </summary>
    Private Const VAL_CS_UNKNOW_YEAR As Integer = 9999
    Private Const VAL_CS_NOT_APPLICABLE As Integer = 8888

    ''' <summary>
    ''' Empties AuditDataQualityPrt on _conAbsPlus, which must already be open because nothing here
    ''' opens it; any error goes back to the caller unchanged.
    ''' </summary>
    Public Sub DeleteAuditPrintDataCountRecords()
        Dim cmdDelete As New OleDbCommand("DELETE FROM AuditDataQualityPrt", _conAbsPlus)

        Try
            cmdDelete.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        Finally
            cmdDelete.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Inserts one AuditDataQualityPrt record for each row of objPrt, so every row needs the seven
    ''' columns read below, and an empty table writes nothing. There is no transaction, so when a
    ''' row fails, the rows already inserted stay and the exception goes to the caller.
    ''' </summary>
    Public Sub SaveAuditPrintDataCountRecords(ByVal objPrt As DataTable)
        Dim cmdInsert As New OleDbCommand With {.Connection = _conAbsPlus}
        Dim drRow As DataRow

        Try
            For Each drRow In objPrt.Rows
                cmdInsert.CommandText = "INSERT INTO AuditDataQualityPrt ([FieldName], [MinorCount], [MajorCount],[Percents], [Section], [FieldOrder], [SectionOrder]) VALUES(?, ?, ?, ?, ?, ?, ?)"
                ' OleDb binds the ? placeholders by position, not by the @ names, so the
                ' AddWithValue calls must stay in the same order as the column list; clearing
                ' first stops the previous row's seven values from piling up.
                cmdInsert.Parameters.Clear()
                cmdInsert.Parameters.AddWithValue("@FieldName", drRow("FieldName"))
                cmdInsert.Parameters.AddWithValue("@MinorCount", drRow("MinorCount"))
                cmdInsert.Parameters.AddWithValue("@MajorCount", drRow("MajorCount"))
                cmdInsert.Parameters.AddWithValue("@Percents", drRow("Percents"))
                cmdInsert.Parameters.AddWithValue("@Section", drRow("Section"))
                cmdInsert.Parameters.AddWithValue("@FieldOrder", drRow("FieldOrder"))
                cmdInsert.Parameters.AddWithValue("@SectionOrder", drRow("SectionOrder"))
                cmdInsert.ExecuteNonQuery()
            Next

        Catch ex As Exception
            Throw
        Finally
            cmdInsert.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Empties AuditPrintFile on the already-open _conAbsPlus connection.
    ''' </summary>
    Public Sub DeleteAuditPrintRecords()
        Dim cmdDelete As New OleDbCommand("DELETE FROM AuditPrintFile", _conAbsPlus)

        Try
            cmdDelete.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        Finally
            cmdDelete.Dispose()
        End Try

    End Sub

#End Region


#Region "Dates Functions"

    ''' <summary>
    ''' Validates a date at fixed MM/DD/YYYY positions (month at 0, day at 3, year at 6) and returns
    ''' it as CCYYMMDD, so "03/07/2015" gives "20150307". Any runtime error, such as input shorter
    ''' than ten characters or a non-numeric part, jumps to L1 and yields an empty string, as do
    ''' blank input and every rejected combination.
    ''' </summary>
    Public Function ConvertDateToNAACCRFormat(ByVal DateIn As String) As String
        On Error GoTo L1

        DateIn = DateIn.Trim()

        If DateIn.Length <> 0 Then
            Dim iDay, iMonth, iYear, iCentury, iFullYear As Integer
            Dim strDay, strMonth As String
            Dim strYear As String = DateIn.Trim().Substring(6, 4)

            Select Case strYear.Length
                Case 2
                    MessageBox.Show(My.Resources.YearFormat, My.Resources.YearFormatTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                Case 4
                    ' The year is split into a two-digit century and a two-digit year, and the
                    ' month checks below use the two-digit part; 2015 gives century 20 and year
                    ' 15.
                    Dim strCentury As String = strYear.Substring(0, 2)
                    strYear = strYear.Substring(2, 2)
                    strDay = DateIn.Trim().Substring(3, 2)
                    strMonth = DateIn.Trim().Substring(0, 2)

                    iDay = CInt(strDay)
                    iMonth = CInt(strMonth)
                    iYear = CInt(strYear)
                    iCentury = CInt(strCentury)

                    ' An all-zero date such as "00/00/0000" is returned at once as "00000000",
                    ' before the month checks.
                    If iDay = 0 And iMonth = 0 And iCentury = 0 And iYear = 0 Then
                        Return String.Format("{0}{1}{2}{3}", strCentury, strYear, strMonth, strDay)
                    End If

                    ' Each month case either returns empty for a bad day or falls through to the
                    ' formatting below. Month 0 passes only with day 0 and a two-digit year of 0,
                    ' so "00/00/2000" gives "20000000" but "00/00/2015" is rejected.
                    Select Case iMonth
                        Case 0
                            If iDay <> 0 Then Return String.Empty
                            If iYear <> 0 Then Return String.Empty

                        Case 1, 3, 5, 7, 8, 10, 12
                            ' Day 99 is allowed in any real month unless the full year is 9999;
                            ' otherwise the day must be within the month's range, here 1 to 31.
                            If iDay = 99 Then
                                If CDbl(strCentury & strYear) = VAL_CS_UNKNOW_YEAR Then Return String.Empty
                            ElseIf iDay < 1 Or iDay > 31 Then
                                Return String.Empty
                            End If

                        Case 2
                            If iDay = 99 Then
                                If CDbl(strCentury & strYear) = VAL_CS_UNKNOW_YEAR Then Return String.Empty
                            ElseIf iDay = 0 Then
                                Return String.Empty
                            ElseIf iYear Mod 4 = 0 Then
                                If iDay > 29 Then Return String.Empty
                            ElseIf iDay > 28 Then
                                Return String.Empty
                            End If

                        Case 4, 6, 9, 11
                            If iDay = 99 Then
                                If CDbl(strCentury & strYear) = VAL_CS_UNKNOW_YEAR Then Return String.Empty
                            ElseIf iDay < 1 Or iDay > 30 Then
                                Return String.Empty
                            End If

                        ' Month 99 accepts day 99 with any year, or a day from 1 to 31 when the
                        ' year is not 9999.
                        Case 99
                            If iDay <> 99 Then
                                If iDay < 1 Or iDay > 31 Then Return String.Empty
                                If CDbl(strCentury & strYear) = VAL_CS_UNKNOW_YEAR Then Return String.Empty
                            End If

                        ' Month 88 passes only as the full code 88/88/8888.
                        Case 88
                            If iDay <> 88 OrElse CDbl(strCentury & strYear) <> VAL_CS_NOT_APPLICABLE Then Return String.Empty

                        ' Any other month value, such as 13, is rejected.
                        Case Else
                            Return String.Empty
                    End Select

                    ' Re-pads from the parsed numbers so that any part whose value is below 10
                    ' becomes exactly two digits; parts of 10 or more keep their original text.
                    If iDay < 10 Then strDay = "0" & CStr(iDay)
                    If iMonth < 10 Then strMonth = "0" & CStr(iMonth)
                    If iYear < 10 Then strYear = "0" & CStr(iYear)

                    iFullYear = iCentury * 100 + iYear

                    ' Returns "H" when the century and year text does not parse to century × 100 +
                    ' year, except for the 8888 and 9999 codes; for ordinary input like 2015 both
                    ' sides are 2015 and the date is returned.
                    If CInt(strCentury & strYear) <> iFullYear And iFullYear <> VAL_CS_NOT_APPLICABLE And iFullYear <> VAL_CS_UNKNOW_YEAR Then
                        Return "H"
                    End If

                    Return String.Format("{0}{1}{2}{3}", strCentury, strYear, strMonth, strDay)
            End Select
        End If

' Reached by On Error jumps and by blank input.
L1:
        Return String.Empty

    End Function


    ''' <summary>
    ''' Reorders a loosely written M/D/YYYY date into YYYYMMDD without checking ranges or digits,
    ''' padding one-digit parts. "3/7/2015" has slashes at 1 and 3 and returns "20150307". Fewer
    ''' than four characters after the second slash makes Substring throw to the caller.
    ''' </summary>
    Public Function ConvertDateFormatToNAACCRFormat(ByVal DateIn As String) As String

        Dim iSlash1 As Integer = DateIn.IndexOf("/")

        ' Both -1 (no slash) and 0 (empty month) fail this test.
        If iSlash1 < 1 Then Return ""

        Dim iSlash2 As Integer = DateIn.IndexOf("/", iSlash1 + 1)

        ' Rejects a missing second slash (-1) and one placed too early; position 3 is the earliest
        ' accepted, as in "3/7/2015".
        If iSlash2 < 3 Then Return ""

        Dim strsDay As String = DateIn.Substring(iSlash1 + 1, iSlash2 - iSlash1 - 1).PadLeft(2, "0"c)

        Dim strsMonth As String = DateIn.Substring(0, iSlash1).PadLeft(2, "0"c)

        ' Only the four characters after the second slash are taken, so trailing text such as a
        ' time is dropped.
        Return DateIn.Substring(iSlash2 + 1, 4) & strsMonth & strsDay

    End Function


    ''' <summary>
    ''' Validates a slash-separated date and returns CCYYMMDD, reading day and month in the order
    ''' that App.CurrentLanguage sets: English reads the month first, any other language the day
    ''' first. "12/5/2015" gives "20151205" in English and "20150512" otherwise. Errors, unsupported
    ''' layouts and failed checks all end at L1 with an empty string.
    ''' </summary>
    Public Function x_ConvertDateFormatToNAACCRFormat(ByVal DateIn As String) As String
        On Error GoTo L1

        DateIn = Trim(DateIn)

        If DateIn.Length <> 0 Then

            ' These all-zero spellings go straight to "00000000" before any slash parsing.
            If DateIn = "00/00/0000" Or DateIn = "00/00/00" Or DateIn = "00000000" Then
                Return "00000000"
            End If

            Dim iDay, iMonth, iYear, iCentury, iFullYear As Integer
            Dim strDay, strMonth, strYear, strCentury As String

            Dim iSlash1 As Integer = DateIn.IndexOf("/")

            ' Requires at least two characters before the first slash, so "3/7/2015" is rejected
            ' here.
            If iSlash1 >= 2 Then
                Dim iSlash2 As Integer = DateIn.IndexOf("/", iSlash1 + 1)

                ' Rejects adjacent slashes, a trailing slash, a two-character year and a third
                ' slash. A missing second slash (-1) fails the last test, because the search from
                ' 0 finds the first slash at position 2 or later.
                If iSlash2 <> 0 AndAlso iSlash2 <> iSlash1 + 1 AndAlso iSlash2 <> DateIn.Length AndAlso DateIn.Length - iSlash2 <> 1 AndAlso DateIn.Length - iSlash2 <> 3 AndAlso DateIn.IndexOf("/", iSlash2 + 1) <= 0 Then

                    ' The year is everything after the second slash; only a four-character year
                    ' goes on to conversion.
                    strYear = DateIn.Trim().Substring(iSlash2 + 1)

                    Select Case strYear.Length
                        Case 2
                            MessageBox.Show(My.Resources.YearFormat, My.Resources.YearFormatTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                        Case 4
                            strCentury = strYear.Substring(0, 2)
                            strYear = strYear.Substring(2, 2)

                            ' The language setting decides which part is the day. Both reads take
                            ' two characters, which can include the second slash when the middle
                            ' part has one digit, as "5/" in "12/5/2015".
                            If App.CurrentLanguage <> My.Resources.LanguageEnglishType Then
                                strDay = DateIn.Trim().Substring(0, 2)
                                strMonth = DateIn.Trim().Substring(iSlash1 + 1, 2)
                            Else
                                strMonth = DateIn.Trim().Substring(0, 2)
                                strDay = DateIn.Trim().Substring(iSlash1 + 1, 2)
                            End If

                            ' GetDigitOnly strips that slash and any other non-digit before CInt;
                            ' a part with no digits left makes CInt fail and jump to L1.
                            iDay = CInt(GetDigitOnly(strDay))
                            iMonth = CInt(GetDigitOnly(strMonth))
                            iYear = CInt(GetDigitOnly(strYear))
                            iCentury = CInt(GetDigitOnly(strCentury))

                            If iDay = 0 And iMonth = 0 And iCentury = 0 And iYear = 0 Then
                                Return String.Format("{0}{1}{2}{3}", strCentury, strYear, strMonth, strDay)
                            End If

                            ' The month checks, padding and H test below follow the same rules as
                            ' ConvertDateToNAACCRFormat, applied to the cleaned numbers.
                            Select Case iMonth
                                Case 0
                                    If iDay <> 0 Then Return String.Empty
                                    If iYear <> 0 Then Return String.Empty

                                Case 1, 3, 5, 7, 8, 10, 12
                                    If iDay = 99 Then
                                        If CDbl(strCentury & strYear) = VAL_CS_UNKNOW_YEAR Then Return String.Empty
                                    ElseIf iDay < 1 Or iDay > 31 Then
                                        Return String.Empty
                                    End If

                                Case 2
                                    If iDay = 99 Then
                                        If CDbl(strCentury & strYear) = VAL_CS_UNKNOW_YEAR Then Return String.Empty
                                    ElseIf iDay = 0 Then
                                        Return String.Empty
                                    ElseIf iYear Mod 4 = 0 Then
                                        If iDay > 29 Then Return String.Empty
                                    ElseIf iDay > 28 Then
                                        Return String.Empty
                                    End If

                                Case 4, 6, 9, 11
                                    If iDay = 99 Then
                                        If CDbl(strCentury & strYear) = VAL_CS_UNKNOW_YEAR Then Return String.Empty
                                    ElseIf iDay < 1 Or iDay > 30 Then
                                        Return String.Empty
                                    End If

                                Case 99
                                    If iDay <> 99 Then
                                        If iDay < 1 Or iDay > 31 Then Return String.Empty
                                        If CDbl(strCentury & strYear) = VAL_CS_UNKNOW_YEAR Then Return String.Empty
                                    End If

                                Case 88
                                    If iDay <> 88 OrElse CDbl(strCentury & strYear) <> VAL_CS_NOT_APPLICABLE Then Return String.Empty

                                Case Else
                                    Return String.Empty
                            End Select

                            ' Padding from the parsed values also turns text like "5/" into "05".
                            If iDay < 10 Then strDay = "0" & CStr(iDay)
                            If iMonth < 10 Then strMonth = "0" & CStr(iMonth)
                            If iYear < 10 Then strYear = "0" & CStr(iYear)

                            iFullYear = iCentury * 100 + iYear

                            If CInt(strCentury & strYear) <> iFullYear And iFullYear <> VAL_CS_NOT_APPLICABLE And iFullYear <> VAL_CS_UNKNOW_YEAR Then
                                Return "H"
                            End If

                            Return String.Format("{0}{1}{2}{3}", strCentury, strYear, strMonth, strDay)
                    End Select
                End If
            End If
        End If

L1:
        Return String.Empty

    End Function

#End Region

#Region "Number format function"

    ''' <summary>
    ''' Removes every non-digit character from the value's string form, so "5/" becomes "5" and
    ''' "12-3a" becomes "123"; a value with no digits gives an empty string. Conversion or regex
    ''' failures are logged and rethrown.
    ''' </summary>
    Public Function GetDigitOnly(ByVal valString As Object) As String
        Dim strsPattern As Regex

        Try
            strsPattern = New Regex("\D")
            Return strsPattern.Replace(CStr(valString), "")

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.GetDigitOnly", ex.Message, True)
            Throw ex
        End Try

    End Function


#End Region

#Region "Copy Database Tables Function"

    ''' <summary>
    ''' Replaces the ExtractFields table on cnTo with the rows from cnFrom, opening cnTo when needed
    ''' and leaving it open afterwards. Failures are logged and rethrown.
    ''' </summary>
    Public Sub CopyExtractFields(ByVal cnFrom As OleDbConnection, ByVal cnTo As OleDbConnection)
        Dim cmdSourceInsert As OleDbCommand

        cmdSourceInsert = New OleDbCommand

        Try
            ' The copy is cleared and refilled through cnTo. The delete runs before the copy with
            ' no transaction, so a failed copy leaves ExtractFields empty.
            cmdSourceInsert.CommandText = "DELETE FROM ExtractFields"
            cmdSourceInsert.Connection = cnTo
            If cnTo.State <> ConnectionState.Open Then cnTo.Open()

            cmdSourceInsert.ExecuteNonQuery()

            If App.DBType = My.Resources.DBTypeAccess Then
                ' Jet external-database syntax: the doubled quotes produce an empty database name
                ' followed by the bracketed connect string. Rows are read from cnFrom's file into
                ' the table on cnTo.
                cmdSourceInsert.CommandText = String.Format("INSERT INTO [ExtractFields] SELECT * FROM [ExtractFields] IN """"[MS Access;DATABASE={0};PWD={1};]", cnFrom.DataSource, My.Resources.DBPassword)
                cmdSourceInsert.ExecuteNonQuery()
            Else
                ' Any other DBType hands the select to CopySQLTablestoAccess with both
                ' connections, after the same delete.
                CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [ExtractFields]")
            End If

        Catch ex As Exception
            Log.Write("AbstractPlus.DAL\DataManager.CopyExtractFields", ex.Message, True)
            Throw ex
        Finally
            cmdSourceInsert.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Refreshes a fixed list of tables on cnTo from cnFrom, each by a delete and then a refill
    ''' with no transaction, so a failure leaves earlier tables refreshed and the current one
    ''' possibly empty. cnTo must already be open, since nothing here opens it. Any table without
    ''' the DisplayID filter is copied whole.
    ''' </summary>
    Public Sub CopyDisplayTables_Not_Used(ByVal cnFrom As OleDbConnection, ByVal cnTo As OleDbConnection, Optional ByVal lDisplayID As Long = 0)

        'DisplayFields, FieldMessages, Preferences, Sections, Projects, CriticalFields, DBOption, EditConfigExceptions

        Dim cmdSourceInsert As New OleDbCommand("DELETE FROM FieldMessages", cnTo)

        Dim sWhere As String
        ' lDisplayID 5 gives "WHERE DisplayID = 5", appended straight after the connect string or
        ' source table name; zero or a negative value means no filter.
        If lDisplayID > 0 Then
            sWhere = String.Format("WHERE DisplayID = {0}", lDisplayID)
        Else
            sWhere = String.Empty
        End If

        Try
            If Me.App.DBType = My.Resources.DBTypeAccess Then

                ' Runs the DELETE FROM FieldMessages text the command was created with, and
                ' FieldMessages is then copied unfiltered.
                cmdSourceInsert.ExecuteNonQuery()

                cmdSourceInsert.CommandText = String.Format( _
                    "INSERT INTO [FieldMessages] SELECT * FROM [FieldMessages] IN """"[MS Access;DATABASE={0};PWD={1};]", _
                    cnFrom.DataSource, My.Resources.DBPassword)
                cmdSourceInsert.ExecuteNonQuery()


                cmdSourceInsert.CommandText = "DELETE FROM DisplayFields"
                cmdSourceInsert.ExecuteNonQuery()

                cmdSourceInsert.CommandText = String.Format( _
                    "INSERT INTO [DisplayFields] SELECT * FROM [DisplayFields] IN """"[MS Access;DATABASE={0};PWD={1};]{2}", _
                    cnFrom.DataSource, My.Resources.DBPassword, sWhere)
                cmdSourceInsert.ExecuteNonQuery()


                cmdSourceInsert.CommandText = "DELETE FROM Preferences"
                cmdSourceInsert.ExecuteNonQuery()

                cmdSourceInsert.CommandText = String.Format( _
                    "INSERT INTO [Preferences] SELECT * FROM [Preferences] IN """"[MS Access;DATABASE={0};PWD={1};]{2}", _
                    cnFrom.DataSource, My.Resources.DBPassword, sWhere)
                cmdSourceInsert.ExecuteNonQuery()


                cmdSourceInsert.CommandText = "DELETE FROM Sections"
                cmdSourceInsert.ExecuteNonQuery()

                cmdSourceInsert.CommandText = String.Format( _
                    "INSERT INTO [Sections] SELECT * FROM [Sections] IN """"[MS Access;DATABASE={0};PWD={1};]{2}", _
                    cnFrom.DataSource, My.Resources.DBPassword, sWhere)
                cmdSourceInsert.ExecuteNonQuery()


                cmdSourceInsert.CommandText = "DELETE FROM Projects"
                cmdSourceInsert.ExecuteNonQuery()

                cmdSourceInsert.CommandText = String.Format( _
                    "INSERT INTO [Projects] SELECT * FROM [Projects] IN """"[MS Access;DATABASE={0};PWD={1};]{2}", _
                    cnFrom.DataSource, My.Resources.DBPassword, sWhere)
                cmdSourceInsert.ExecuteNonQuery()


                cmdSourceInsert.CommandText = "DELETE FROM CriticalFields"
                cmdSourceInsert.ExecuteNonQuery()

                cmdSourceInsert.CommandText = String.Format( _
                    "INSERT INTO [CriticalFields] SELECT * FROM [CriticalFields] IN """"[MS Access;DATABASE={0};PWD={1};]{2}", _
                    cnFrom.DataSource, My.Resources.DBPassword, sWhere)
                cmdSourceInsert.ExecuteNonQuery()

                cmdSourceInsert.CommandText = "DELETE FROM DBOption"
                cmdSourceInsert.ExecuteNonQuery()

                cmdSourceInsert.CommandText = String.Format( _
                    "INSERT INTO [DBOption] SELECT * FROM [DBOption] IN """"[MS Access;DATABASE={0};PWD={1};]{2}", _
                    cnFrom.DataSource, My.Resources.DBPassword, sWhere)
                cmdSourceInsert.ExecuteNonQuery()

                cmdSourceInsert.CommandText = "DELETE FROM EditConfigExceptions"
                cmdSourceInsert.ExecuteNonQuery()

                cmdSourceInsert.CommandText = String.Format( _
                    "INSERT INTO [EditConfigExceptions] SELECT * FROM [EditConfigExceptions] IN """"[MS Access;DATABASE={0};PWD={1};]{2}", _
                    cnFrom.DataSource, My.Resources.DBPassword, sWhere)
                cmdSourceInsert.ExecuteNonQuery()


            Else
                ' Outside Access the same tables are refreshed through CopySQLTablestoAccess. The
                ' audit and password-history tables are added, and further tables depend on the
                ' target file name.
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [FieldMessages]")

                cmdSourceInsert.CommandText = "DELETE FROM DisplayFields"
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [DisplayFields]" & sWhere)

                cmdSourceInsert.CommandText = "DELETE FROM Preferences"
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [Preferences]" & sWhere)

                cmdSourceInsert.CommandText = "DELETE FROM Sections"
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [Sections]" & sWhere)

                cmdSourceInsert.CommandText = "DELETE FROM Projects"
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [Projects]" & sWhere)

                cmdSourceInsert.CommandText = "DELETE FROM CriticalFields"
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [CriticalFields]" & sWhere)

                cmdSourceInsert.CommandText = "DELETE FROM DBOption"
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [DBOption]" & sWhere)

                cmdSourceInsert.CommandText = "DELETE FROM EditConfigExceptions"
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [EditConfigExceptions]" & sWhere)

                cmdSourceInsert.CommandText = "DELETE FROM AuditDatabases"
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [AuditDatabases]")

                cmdSourceInsert.CommandText = "DELETE FROM AuditDiscrepancyTables"
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [AuditDiscrepancyTables]")

                ' IndexOf below 1 holds when Master.mdb is absent (-1) or starts the path (0), so
                ' ChallengeAnswers and Users are refreshed for targets other than a Master.mdb
                ' file.
                If cnTo.DataSource.IndexOf("Master.mdb") < 1 Then

                    cmdSourceInsert.CommandText = "DELETE FROM ChallengeAnswers"
                    cmdSourceInsert.ExecuteNonQuery()
                    CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [ChallengeAnswers]")

                End If

                cmdSourceInsert.CommandText = "DELETE FROM PasswordHistory"
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [PasswordHistory]")

                If cnTo.DataSource.IndexOf("Master.mdb") < 1 Then

                    cmdSourceInsert.CommandText = "DELETE FROM Users"
                    cmdSourceInsert.ExecuteNonQuery()
                    CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [Users]")

                End If

                ' This lookup-table block runs when Master.mdb appears anywhere in cnTo's data
                ' source.
                If cnTo.DataSource.IndexOf("Master.mdb") >= 0 Then
                    'Copy challengequestion, doctorquery, hosp codes, case source, classification,discrepancy, discrepancy_CS, discrepancy_date,
                    'discrepancy_hist, discrepancy_psite, discrepancy_rx

                    cmdSourceInsert.CommandText = "DELETE FROM ChallengeQuestions"
                    cmdSourceInsert.ExecuteNonQuery()
                    CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [ChallengeQuestions]")

                    cmdSourceInsert.CommandText = "DELETE FROM DoctorQuery"
                    cmdSourceInsert.ExecuteNonQuery()
                    CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [DoctorQuery]")

                    cmdSourceInsert.CommandText = "DELETE FROM HospCodes"
                    cmdSourceInsert.ExecuteNonQuery()
                    CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [HospCodes]")

                    cmdSourceInsert.CommandText = "DELETE FROM CaseSource"
                    cmdSourceInsert.ExecuteNonQuery()
                    CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [CaseSource]")

                    cmdSourceInsert.CommandText = "DELETE FROM Classification"
                    cmdSourceInsert.ExecuteNonQuery()
                    CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [Classification]")

                    cmdSourceInsert.CommandText = "DELETE FROM Discrepancy"
                    cmdSourceInsert.ExecuteNonQuery()
                    CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [Discrepancy]")

                    cmdSourceInsert.CommandText = "DELETE FROM Discrepancy_CS"
                    cmdSourceInsert.ExecuteNonQuery()
                    CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [Discrepancy_CS]")

                    cmdSourceInsert.CommandText = "DELETE FROM Discrepancy_Date"
                    cmdSourceInsert.ExecuteNonQuery()
                    CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [Discrepancy_Date]")

                    cmdSourceInsert.CommandText = "DELETE FROM Discrepancy_Hist"
                    cmdSourceInsert.ExecuteNonQuery()
                    CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [Discrepancy_Hist]")

                    cmdSourceInsert.CommandText = "DELETE FROM Discrepancy_Psite"
                    cmdSourceInsert.ExecuteNonQuery()
                    CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [Discrepancy_Psite]")

                    cmdSourceInsert.CommandText = "DELETE FROM Discrepancy_RX"
                    cmdSourceInsert.ExecuteNonQuery()
                    CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [Discrepancy_RX]")

                End If

            End If

        Catch ex As Exception
            ' Logged under the name CopyDisplayTables, then rethrown.
            Log.Write("AbstractPlus.DAL\DataManager.CopyDisplayTables", ex.Message, True)
            Throw ex
        Finally
            cmdSourceInsert.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Refreshes a smaller set of tables with the same delete-then-refill order, DisplayID filter
    ''' and open-cnTo requirement as CopyDisplayTables_Not_Used, and again leaves FieldMessages
    ''' unfiltered. Unlike that method, it rethrows errors without logging them.
    ''' </summary>
    Public Sub CopyDisplayTablesToAudit(ByVal cnFrom As OleDbConnection, ByVal cnTo As OleDbConnection, Optional ByVal lDisplayID As Long = 0)

        'FieldMessages, DisplayFields, Preferences, CriticalFields, EditConfigExceptions

        Dim cmdSourceInsert As New OleDbCommand("DELETE FROM FieldMessages", cnTo)

        Dim sWhere As String
        If lDisplayID > 0 Then
            sWhere = String.Format("WHERE DisplayID = {0}", lDisplayID)
        Else
            sWhere = String.Empty
        End If
        Try
            If Me.App.DBType = My.Resources.DBTypeAccess Then

                cmdSourceInsert.ExecuteNonQuery()
                cmdSourceInsert.CommandText = String.Format( _
                    "INSERT INTO [FieldMessages] SELECT * FROM [FieldMessages] IN """"[MS Access;DATABASE={0};PWD={1};]", _
                    cnFrom.DataSource, My.Resources.DBPassword)
                cmdSourceInsert.ExecuteNonQuery()

                cmdSourceInsert.CommandText = "DELETE FROM DisplayFields"
                cmdSourceInsert.ExecuteNonQuery()
                cmdSourceInsert.CommandText = String.Format( _
                    "INSERT INTO [DisplayFields] SELECT * FROM [DisplayFields] IN """"[MS Access;DATABASE={0};PWD={1};]{2}", _
                    cnFrom.DataSource, My.Resources.DBPassword, sWhere)
                cmdSourceInsert.ExecuteNonQuery()

                cmdSourceInsert.CommandText = "DELETE FROM Preferences"
                cmdSourceInsert.ExecuteNonQuery()
                cmdSourceInsert.CommandText = String.Format( _
                    "INSERT INTO [Preferences] SELECT * FROM [Preferences] IN """"[MS Access;DATABASE={0};PWD={1};]{2}", _
                    cnFrom.DataSource, My.Resources.DBPassword, sWhere)
                cmdSourceInsert.ExecuteNonQuery()

                cmdSourceInsert.CommandText = "DELETE FROM CriticalFields"
                cmdSourceInsert.ExecuteNonQuery()
                cmdSourceInsert.CommandText = String.Format( _
                    "INSERT INTO [CriticalFields] SELECT * FROM [CriticalFields] IN """"[MS Access;DATABASE={0};PWD={1};]{2}", _
                    cnFrom.DataSource, My.Resources.DBPassword, sWhere)
                cmdSourceInsert.ExecuteNonQuery()

                cmdSourceInsert.CommandText = "DELETE FROM EditConfigExceptions"
                cmdSourceInsert.ExecuteNonQuery()
                cmdSourceInsert.CommandText = String.Format( _
                    "INSERT INTO [EditConfigExceptions] SELECT * FROM [EditConfigExceptions] IN """"[MS Access;DATABASE={0};PWD={1};]{2}", _
                    cnFrom.DataSource, My.Resources.DBPassword, sWhere)
                cmdSourceInsert.ExecuteNonQuery()

            Else

                ' Outside Access each table goes through CopySQLTablestoAccess after its delete on
                ' cnTo.
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [FieldMessages]")

                cmdSourceInsert.CommandText = "DELETE FROM DisplayFields"
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, String.Format("SELECT * FROM [DisplayFields]{0}", sWhere))

                cmdSourceInsert.CommandText = "DELETE FROM Preferences"
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, "SELECT * FROM [Preferences]" & sWhere)

                cmdSourceInsert.CommandText = "DELETE FROM CriticalFields"
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, String.Format("SELECT * FROM [CriticalFields]{0}", sWhere))

                cmdSourceInsert.CommandText = "DELETE FROM EditConfigExceptions"
                cmdSourceInsert.ExecuteNonQuery()
                CopySQLTablestoAccess(cnFrom, cnTo, String.Format("SELECT * FROM [EditConfigExceptions]{0}", sWhere))

            End If

        Catch ex As Exception
            Throw
        Finally
            cmdSourceInsert.Dispose()
        End Try

    End Sub

#End Region

End Class
