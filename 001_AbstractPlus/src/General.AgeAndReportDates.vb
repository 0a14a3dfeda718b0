' Looks up field numbers in a shared table, computes an age at diagnosis and formats report dates.
' GetAgeAtDx reads two stored dates through GetAbstractValues, works out the age in whole years
' and writes it, zero-padded, into a text box found on g_pnlMain. CopyUserSettingsToApp fills
' objApp from My.Settings. The SQL expression builder, the title formatter and the index and
' separator getters all switch on objApp.ReportDateFormat, so changing that setting changes the
' layout they all produce or describe.
Imports AbstractPlus.TNM7
Imports AbstractPlus.TNM9
Imports System.Data.OleDb
Imports AbstractPlus.XMLAbstract
Imports AbstractPlus.Utility
Imports AbstractPlus.Logger

Partial Friend Module General

#Region "Methods"
    ''' <summary>
    ''' Scans every row of objbuffer and returns the FieldNumber of the first row whose trimmed
    ''' FieldLabel or FieldDescription matches the trimmed argument, ignoring case. A matching row
    ''' whose FieldNumber is DBNull gives 0, and no match also gives 0. On an exception the error is
    ''' logged and shown, and the function falls out of the Catch with the Integer default, which is
    ''' also 0.
    ''' </summary>
    Public Function GetNAACCRNumber(ByVal NAACCRDescription As String) As Integer

        Try
            For Each NAACCRrow As DataRow In objbuffer.Rows
                ' Or is not short-circuiting, so both columns are compared on every row even when
                ' the label already matches.
                If String.Compare(NAACCRrow("FieldLabel").trim, NAACCRDescription.Trim, True) = 0 Or _
                String.Compare(NAACCRrow("FieldDescription").trim, NAACCRDescription.Trim, True) = 0 Then

                    ' IIf evaluates both branches and returns an Object, which is converted to
                    ' Integer on return.
                    Return IIf(IsDBNull(NAACCRrow("FieldNumber")), 0, NAACCRrow("FieldNumber"))
                End If
            Next
            'fell through, return ZERO
            Return 0
        Catch ex As Exception
            Log.Write("AbstractPlus\General.GetNAACCRNumber", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Computes completed years between the birth date (field 240) and the diagnosis date (field
    ''' 390), and writes the result into the field 230 text box as three digits. It does nothing if
    ''' the box is missing or either year is absent. A diagnosis year before the birth year clears
    ''' the box. Parse or conversion errors are logged and rethrown to the caller.
    ''' </summary>
    Public Sub GetAgeAtDx()
        Try



            Dim baseedit As Windows.Forms.TextBox = Nothing
            ' Audit mode names the target control "txt230", while normal mode uses the bare field
            ' number "230". Find searches nested containers because its second argument is True.
            If g_bAudit Then
                If g_pnlMain.Controls.Find("txt230", True).Length > 0 Then
                    baseedit = g_pnlMain.Controls.Find("txt230", True)(0)
                End If
            Else
                'this could be due to the fact that now we are dealing with two sets of controls when in audit mode
                If g_pnlMain.Controls.Find("230", True).Length > 0 Then
                    baseedit = g_pnlMain.Controls.Find("230", True)(0)
                End If
            End If


            If baseedit Is Nothing And g_bAudit Then
                Return

            End If
            If baseedit Is Nothing Then
                Return

            End If


            Dim sBirthDate As String
            Dim sDxDate As String
            Dim sResult As String
            Dim DxYear As Integer, BirthYear As Integer
            Dim DxMonth As Integer, BirthMonth As Integer
            Dim DxDay As Integer, BirthDay As Integer
            Dim tempYearsBetween As Integer, tempMonthsBetween As Integer, tempDaysBetween As Integer
            ' A date string is read as YYYY, YYYYMM or YYYYMMDD. Any part that is not present
            ' stays 0, and 0 later means "unknown". A non-numeric part makes CInt throw.
            sDxDate = GetAbstractValues("390", True, False)
            If sDxDate.Trim <> "" Then

                With sDxDate
                    If sDxDate.Trim.Length >= 4 Then
                        DxYear = CInt(.Substring(0, 4))
                        If .Length >= 6 Then
                            DxMonth = CInt(.Substring(4, 2))
                            If .Length = 8 Then
                                DxDay = CInt(.Substring(6, 2))
                            Else
                                DxDay = 0
                            End If
                        Else
                            DxMonth = 0
                        End If

                    End If
                End With
            End If

            'get the birth date
            sBirthDate = GetAbstractValues("240", True, False)
            If sBirthDate.Trim.Length >= 4 Then
                'what kind of date is it
                With sBirthDate
                    'first 4
                    BirthYear = CInt(.Substring(0, 4))
                    If .Length >= 6 Then
                        BirthMonth = CInt(.Substring(4, 2))
                        If .Length = 8 Then
                            BirthDay = CInt(.Substring(6, 2))
                        Else
                            BirthDay = 0
                        End If
                    Else
                        BirthMonth = 0
                    End If
                End With

            End If

            'need atleast the year to be valid for us uh...just to calculate an age at dx
            If BirthYear = 0 Or DxYear = 0 Then Return
            '1974 - 1973 = 1
            tempYearsBetween = DxYear - BirthYear

            '99 - 99 = 0
            If DxMonth = 0 Or BirthMonth = 0 Then
                tempMonthsBetween = 0
            Else
                tempMonthsBetween = DxMonth - BirthMonth
            End If

            ' An unknown day likewise counts as the same day, so a matching month is treated as a
            ' completed year.
            If DxDay = 0 Or BirthDay = 0 Then
                tempDaysBetween = 0
            Else
                tempDaysBetween = DxDay - BirthDay
            End If

            'test for 0 case to see if birth has NOT occured
            'sample...YYYY 9999, MM 99, DD 00
            If tempYearsBetween < 0 Then
                baseedit.Text = String.Empty
                Return
            End If
            '1 2 <-- 7 = -2
            If tempMonthsBetween > 0 Then
                sResult = tempYearsBetween
            ElseIf tempMonthsBetween = 0 Then
                If tempDaysBetween >= 0 Then
                    'lived full year
                    sResult = tempYearsBetween
                Else
                    sResult = tempYearsBetween - 1
                End If
            Else
                'assumes negative months case
                sResult = tempYearsBetween - 1
            End If
            'alright, format it
            If sResult < 10 Then
                baseedit.Text = "00" & sResult
            ElseIf sResult < 100 Then
                baseedit.Text = "0" & sResult
            Else
                baseedit.Text = sResult
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus\General.GetAgeAtDx", ex.Message, True)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Pushes database paths, the date format, language and splitter positions from globals,
    ''' objAppConfig and My.Settings onto objApp. It then persists the current My.Settings values
    ''' with Save.
    ''' </summary>
    Public Sub CopyUserSettingsToApp()
        Dim settings As My.MySettings = My.Settings

        objAppConfig.DataBaseBackupPath = g_AccessDatabasePath
        objAppConfig.AuditDatabasePath = objAppConfig.AuditDatabasePath

        objApp.ReportDateFormat = settings.ReportDateFormat
        objApp.DBType = settings.DBType
        objApp.DBVersion = settings.DBVersion

        objApp.DefaultPath = g_ApplicationPath
        objApp.ExecutablePath = g_ApplicationPath

        objApp.HemeDBPath = objAppConfig.HematopoieticDataBasePath
        objApp.CurrentLanguage = settings.Language
        objApp.ReportDateFormat = settings.ReportDateFormat
        objApp.SelectFolder = settings.SelectFolder
        objApp.CurrentLanguage = settings.Language
        objApp.SplitterDistance = settings.SplitterDistance
        objApp.AuditSplitterDistance = settings.AuditSplitterDistance

        settings.Save()
        settings = Nothing

    End Sub
    ''' <summary>
    ''' Builds a SQL select expression that reslices a stored 8-character YYYYMMDD field into the
    ''' current report layout. sSQLFormat names the substring function to call, and the positions
    ''' are 1-based as SQL substring functions expect. The pieces are joined with +, and the
    ''' expression is aliased to sFieldName2, or to sFieldName when that is empty. For example,
    ''' "SUBSTRING", "DxDate" and MM/DD/YYYY produce "(SUBSTRING(DxDate,5,2) + '/' +
    ''' SUBSTRING(DxDate,7,2) + '/' + SUBSTRING(DxDate,1,4)) as DxDate".
    ''' </summary>
    Public Function FormatDatesWithinSQLforReports(ByVal sFieldName As String, ByVal sSQLFormat As String, Optional ByVal sFieldName2 As String = "") As String
        Try
            '2010-09-14 - adding SSRS date updates can have two date names
            If sFieldName2 = String.Empty Then sFieldName2 = sFieldName
            Select Case objApp.ReportDateFormat
                'Ideal state - YYYYMMDD/YYYY/MM/DD/YYYY-MM-DD
                Case "YYYYMMDD"
                    Return String.Format("({0}({1},1,4) + {0}({1},5,2) + {0}({1},7,2)) as {2}", _
                                                sSQLFormat, sFieldName, sFieldName2)
                Case "YYYY/MM/DD"
                    Return String.Format("({0}({1},1,4) + '/' + {0}({1},5,2) + '/' + {0}({1},7,2)) as {2}", _
                                                sSQLFormat, sFieldName, sFieldName2)
                Case "YYYY-MM-DD"
                    Return String.Format("({0}({1},1,4) + '-' + {0}({1},5,2) + '-' + {0}({1},7,2)) as {2}", _
                                                sSQLFormat, sFieldName, sFieldName2)


                    'MMDDYYYY/MM/DD/YYYY/MM-DD-YYYY
                Case "MMDDYYYY"
                    Return String.Format("({0}({1},5,2) + {0}({1},7,2)  + {0}({1},1,4)) as {2}", _
                                                 sSQLFormat, sFieldName, sFieldName2)
                Case "MM/DD/YYYY"
                    Return String.Format("({0}({1},5,2) + '/' + {0}({1},7,2) + '/' + {0}({1},1,4)) as {2}", _
                                                 sSQLFormat, sFieldName, sFieldName2)
                Case "MM-DD-YYYY"
                    Return String.Format("({0}({1},5,2) + '-' + {0}({1},7,2) + '-' + {0}({1},1,4)) as {2}", _
                                             sSQLFormat, sFieldName, sFieldName2)

                    'DDMMYYYY/DD/MM/YYYY/DD-MM-YYYY
                Case "DDMMYYYY"
                    Return String.Format("({0}({1},7,2)  + {0}({1},5,2)  + {0}({1},1,4)) as {2}", _
                                                 sSQLFormat, sFieldName, sFieldName2)
                Case "DD/MM/YYYY"
                    Return String.Format("({0}({1},7,2) + '/' + {0}({1},5,2) + '/' + {0}({1},1,4)) as {2}", _
                                                   sSQLFormat, sFieldName, sFieldName2)
                Case "DD-MM-YYYY"
                    Return String.Format("({0}({1},7,2) + '-' + {0}({1},5,2) + '-' + {0}({1},1,4)) as {2}", _
                                                   sSQLFormat, sFieldName, sFieldName2)
                ' An unrecognised format setting falls back to the compact YYYYMMDD layout.
                Case Else
                    Return String.Format("({0}({1},1,4) + {0}({1},5,2) + {0}({1},7,2)) as {2}", _
                                           sSQLFormat, sFieldName, sFieldName2)
            End Select
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Replaces numOfcharacters characters at startIndex by removing them and then inserting
    ''' replaceWith at the same index. The replacement may have a different length. For example,
    ''' "20100914", "99", 4 and 2 give Remove → "201014", then Insert → "20109914". The bounds
    ''' checks run before the count check, and the returned string is the only output because source
    ''' itself is left as it was.
    ''' </summary>
    Public Function StringReplaceAtIndex(ByRef source As String, ByVal replaceWith As String, ByVal startIndex As Integer, ByVal numOfcharacters As Integer) As String
        Dim dummy As String = String.Empty

        Try
            'check startIndex
            If startIndex < 0 Then
                Throw New ArgumentOutOfRangeException("Outside the range. Start is less than zero")
            End If

            If startIndex > source.Length - numOfcharacters Then
                Throw New ArgumentOutOfRangeException("Outside the range. Start is greater than length of source string")
            End If

            If numOfcharacters <= 0 Then
                Return source
            End If
            Return source.Remove(startIndex, numOfcharacters).Insert(startIndex, replaceWith)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Pads a one-digit day or month with a leading zero, so "9" becomes "09"; the year is used as
    ''' given. It then orders the parts by the current format, using placeholder 0 for the year, 1
    ''' for the month and 2 for the day. For example, month "9", day "14", year "2010" and
    ''' DD-MM-YYYY give "14-09-2010". A non-numeric day or month makes CInt throw.
    ''' </summary>
    Public Function FormatDatesforReportTitles(ByVal sMonth As String, ByVal sDay As String, ByVal sYear As String) As String
        Dim strResult As String
        If CInt(sDay) < 10 And sDay.Length < 2 Then sDay = "0" & sDay
        If CInt(sMonth) < 10 And sMonth.Length < 2 Then sMonth = "0" & sMonth

        Select Case objApp.ReportDateFormat
            Case "YYYYMMDD"
                strResult = String.Format("{0}{1}{2}", sYear, sMonth, sDay)
            Case "YYYY/MM/DD"
                strResult = String.Format("{0}/{1}/{2}", sYear, sMonth, sDay)
            Case "YYYY-MM-DD"
                strResult = String.Format("{0}-{1}-{2}", sYear, sMonth, sDay)
            Case "MMDDYYYY"
                strResult = String.Format("{1}{2}{0}", sYear, sMonth, sDay)
            Case "MM/DD/YYYY"
                strResult = String.Format("{1}/{2}/{0}", sYear, sMonth, sDay)
            Case "MM-DD-YYYY"
                strResult = String.Format("{1}-{2}-{0}", sYear, sMonth, sDay)
            Case "DDMMYYYY"
                strResult = String.Format("{2}{1}{0}", sYear, sMonth, sDay)
            Case "DD/MM/YYYY"
                strResult = String.Format("{2}/{1}/{0}", sYear, sMonth, sDay)
            Case "DD-MM-YYYY"
                strResult = String.Format("{2}-{1}-{0}", sYear, sMonth, sDay)
            Case Else
                strResult = String.Format("{0}{1}{2}", sYear, sMonth, sDay)
        End Select
        Return strResult
    End Function
    ''' <summary>
    ''' Returns the zero-based position of the day in a date laid out in the current format. For
    ''' example, "2010-09-14" has its day at 8 and "09/14/2010" at 3. Day-first formats, like any
    ''' unrecognised setting, return 0.
    ''' </summary>
    Public Function GetDayIndex() As Integer
        Select Case objApp.ReportDateFormat
            Case "YYYYMMDD"
                Return 6
            Case "YYYY/MM/DD", "YYYY-MM-DD"
                Return 8
            Case "MMDDYYYY"
                Return 2
            Case "MM/DD/YYYY", "MM-DD-YYYY"
                Return 3
            Case "DDMMYYYY"
                Return 0
            Case "DD/MM/YYYY", "DD-MM-YYYY"
                Return 0
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Returns the zero-based position of the month in the current layout. For example, it is 4 in
    ''' "20100914", 3 in "14/09/2010" and 0 for month-first formats.
    ''' </summary>
    Public Function GetMonthIndex() As Integer
        Select Case objApp.ReportDateFormat
            Case "YYYYMMDD"
                Return 4
            Case "YYYY/MM/DD", "YYYY-MM-DD"
                Return 5
            Case "MMDDYYYY"
                Return 0
            Case "MM/DD/YYYY", "MM-DD-YYYY"
                Return 0
            Case "DDMMYYYY"
                Return 2
            Case "DD/MM/YYYY", "DD-MM-YYYY"
                Return 3
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Returns the zero-based position of the four-digit year. It is 0 for year-first formats, 4
    ''' for compact month-first or day-first layouts such as "09142010", and 6 when separators
    ''' precede it.
    ''' </summary>
    Public Function GetYearIndex() As Integer
        Select Case objApp.ReportDateFormat
            Case "YYYYMMDD", "YYYY/MM/DD", "YYYY-MM-DD"
                Return 0
            Case "MMDDYYYY"
                Return 4
            Case "MM/DD/YYYY", "MM-DD-YYYY"
                Return 6
            Case "DDMMYYYY"
                Return 4
            Case "DD/MM/YYYY", "DD-MM-YYYY"
                Return 6
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Returns the separator character for the current format. Compact formats, like any
    ''' unrecognised setting, give an empty string.
    ''' </summary>
    Public Function GetDateSeparator() As String
        Select Case objApp.ReportDateFormat
            Case "YYYYMMDD"
                Return String.Empty
            Case "YYYY/MM/DD"
                Return "/"
            Case "YYYY-MM-DD"
                Return "-"
            Case "MMDDYYYY"
                Return ""
            Case "MM/DD/YYYY"
                Return "/"
            Case "MM-DD-YYYY"
                Return "-"
            Case "DDMMYYYY"
                Return ""
            Case "DD/MM/YYYY"
                Return "/"
            Case "DD-MM-YYYY"
                Return "-"
            Case Else
                Return String.Empty
        End Select
    End Function

#End Region

End Module
