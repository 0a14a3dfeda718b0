' Cleans text by replacing or cutting unwanted characters, and checks whether a date string is an
' acceptable year, year-month or full date. Each cleaning function scans its string once and
' returns the result. CheckDateFormat splits the date into year, month and day strings. It tests
' the year range first and then the month and day, answering False on any failed test or runtime
' error.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Module StringHandlers

    ''' <summary>
    ''' Replaces each character whose code is below 32 or above 126 with a space, so the length
    ''' never changes: "A" &amp; vbTab &amp; "B" becomes "A B".
    ''' </summary>
    Function ReplaceSpecialCharWithSpace(ByVal strVal As String) As String
        Dim intLen As Integer
        Dim intPos As Integer

        For intPos = 0 To strVal.Length - 1
            intLen = AscW(strVal.Substring(intPos, 1))
            If intLen < 32 Or intLen > 126 Then
                strVal = strVal.Remove(intPos, 1).Insert(intPos, " ")
            End If
        Next
        Return strVal

    End Function

    ''' <summary>
    ''' Cuts the string at its first Chr(0). For example, "AB" &amp; Chr(0) &amp; "C" gives "AB", a
    ''' leading null gives an empty string, and a string with no null comes back unchanged. The
    ''' index is converted to Short, so a null past position 32767 raises an overflow error.
    ''' </summary>
    Public Function TrimNullChars(ByRef strValue As String) As String
        Dim iPos As Short
        iPos = CShort(strValue.IndexOf(Chr(0)))
        If iPos >= 1 Then
            Return strValue.Substring(0, iPos)
        ElseIf iPos = 0 Then
            Return String.Empty
        End If
        Return strValue
    End Function
    Public Function RemoveSpecialChars(ByVal str As String) As String
        Dim idx As Integer = 0
        Dim strLen As Integer = str.Length
        Dim strNew As String = String.Empty
        Dim chrX As Char
        While Not idx > strLen - 1
            chrX = str.Substring(idx, 1)
            ' And binds tighter than Or, so a character becomes a space when it is a control code
            ' other than CR or LF, or when its code is above 122. CR and LF pass through
            ' unchanged, and "a{b" gives "a b".
            If Not Asc(chrX) = 13 And Not Asc(chrX) = 10 And Asc(chrX) < 32 _
                Or Asc(chrX) > 122 And Asc(chrX) > 0 Then
                strNew = strNew + " "
            Else : strNew = strNew + chrX
            End If
            idx += 1
        End While
        RemoveSpecialChars = strNew
    End Function


    Public Function ReplaceSpecialChars(ByVal str As String) As String
        Dim idx As Integer = 0
        Dim strLen As Integer = str.Length
        Dim strNew As String = String.Empty
        Dim chrX As Char

        While Not idx > strLen - 1
            chrX = str.Substring(idx, 1)
            ' Here CR and LF meet the first test, so each becomes a space and then gets a second
            ' space below. "a" & vbCrLf & "b" therefore yields "a", four spaces and "b".
            If Asc(chrX) < 32 Or Asc(chrX) > 122 And Asc(chrX) > 0 Then
                strNew = strNew + " "
            Else : strNew = strNew + chrX
            End If
            If Asc(chrX) = 10 Or Asc(chrX) = 13 Then

                strNew = strNew + " "
            End If
            idx += 1
        End While
        ReplaceSpecialChars = strNew
    End Function
    ''' <summary>
    ''' Gives the same result as TrimNullChars.
    ''' </summary>
    Function TrimNulls(ByRef strValue As String) As String
        Dim iPos As Short
        iPos = CShort(strValue.IndexOf(Chr(0)))
        If iPos >= 1 Then
            Return strValue.Substring(0, iPos)
        ElseIf iPos = 0 Then
            Return String.Empty
        End If
        Return strValue
    End Function

    Public Function CheckDateFormat(ByVal DateIn As String) As Boolean

        Dim ID_Day As Integer
        Dim ID_Month As Integer
        Dim ID_Year As Integer
        Dim ID_Century As Integer
        Dim strFullDate As String = String.Empty
        Dim strDay As String = String.Empty
        Dim strMonth As String = String.Empty
        Dim strYear As String = String.Empty
        Dim strCentury As String = String.Empty

        ' Any runtime error, such as CInt on a non-digit month, jumps to err_validate and returns
        ' False.
        On Error GoTo err_validate

        DateIn = DateIn.Trim()
        Select Case DateIn.Length

            Case 0
                '   An empty date is acceptable
                Return True
        End Select

        Select Case DateIn
            ' These all-zero dates are rejected, while a blank string is accepted above.
            Case "0000/00/00", "00/00/0000", "00/00/00", "00000000"
                GoTo err_validate
        End Select

        ' With no slash, or a slash at position 0, the length picks the layout: yyyyMMdd, yyyyMM
        ' or yyyy.
        If DateIn.IndexOf("/") <= 0 Then ' no divider
            Select Case DateIn.Length
                Case 8 ' full date
                    strYear = DateIn.Substring(0, 4)
                    strMonth = DateIn.Substring(4, 2)
                    strDay = DateIn.Substring(6, 2)
                Case 6 '  month and year
                    strYear = DateIn.Substring(0, 4)
                    strMonth = DateIn.Substring(4, 2)
                    strDay = ""
                Case 4 ' year
                    strYear = DateIn.Substring(0, 4)
                    strMonth = ""
                    strDay = ""
                Case Else
                    GoTo err_validate
            End Select

        Else ' there are divides
            ' With slashes, only the text after the second slash is kept, as the year, and month
            ' and day stay empty. For example, "12/31/1999" gives year "1999" and passes once the
            ' year does. With a single slash, seconddiv is -1, so the search from seconddiv + 1
            ' starts at 0, finds the first slash and rejects the date.
            Dim firstdiv As Integer = DateIn.IndexOf("/")
            Dim seconddiv As Integer

            If firstdiv < 2 Then
                GoTo err_validate
            End If
            seconddiv = DateIn.IndexOf("/", firstdiv + 1)
            If seconddiv = 0 Then GoTo err_validate
            If seconddiv = firstdiv + 1 Then
                GoTo err_validate
            End If

            If seconddiv = DateIn.Length Then
                GoTo err_validate
            End If
            ' These tests reject a slash at the very end and a two-character year after the second
            ' slash.
            If DateIn.Length - seconddiv = 1 Then
                GoTo err_validate
            End If

            If DateIn.Length - seconddiv = 3 Then
                GoTo err_validate
            End If
            If DateIn.IndexOf("/", seconddiv + 1) >= 0 Then
                GoTo err_validate
            End If

            strYear = DateIn.Substring(seconddiv + 1, DateIn.Length - seconddiv - 1).Trim
        End If

        DateIn = Nothing

        Select Case strYear.Length
            Case 2
                ' A year that is two characters long only after trimming shows the YearFormat
                ' message. Exit Function leaves the default result False.
                MessageBox.Show(YearFormat, "Invaild Year", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            Case 4
                strCentury = strYear.Substring(0, 2)
                strYear = strYear.Substring(2, 2)
            Case Else
                GoTo err_validate
        End Select

        If CDbl(strCentury & strYear) = VAL_CS_UNKNOW_YEAR Then GoTo err_validate
        If CDbl(strCentury & strYear) = VAL_CS_NOT_APPLICABLE Then GoTo err_validate
        ' The year must not equal either special value, lie after the current year or fall before
        ' 1880, so "1879" and next year both fail. The test against "1880" compares four-digit
        ' strings, which order like numbers.
        If CDbl(strCentury & strYear) > Year(Today) Then GoTo err_validate
        If Regex.IsMatch(strCentury & strYear, "^(18|19|20)[0-9][0-9]") Then
            If strCentury & strYear < "1880" Then GoTo err_validate
        Else
            GoTo err_validate
        End If


        ' A year alone passes here, and a month without a day must be 1 to 12.
        If strMonth = String.Empty And strDay = String.Empty Then Return True

        If strMonth <> String.Empty And strDay = String.Empty Then

            If CInt(strMonth) < 1 Or CInt(strMonth) > 12 Then GoTo err_validate
            Return True
        End If

        If strMonth = String.Empty And strDay <> String.Empty Then GoTo err_validate

        ID_Day = CInt(strDay)
        ID_Month = CInt(strMonth)
        ID_Year = CInt(strYear)
        ID_Century = CInt(strCentury)

        If ID_Day = 0 And ID_Month = 0 And ID_Century = 0 And ID_Year = 0 Then
            '   Treat a completely empty date as OK
            Return True

        Else
            Select Case (ID_Month)
                Case 0
                    GoTo err_validate

                ' Days are limited per month; 20210431 fails because April has 30 days.
                Case 1, 3, 5, 7, 8, 10, 12
                    If ID_Day = 0 Then GoTo err_validate
                    If ID_Day < 1 Or ID_Day > 31 Then GoTo err_validate

                Case 2
                    If ID_Day = 0 Then GoTo err_validate
                    ' ID_Year holds only the last two digits, so the test rebuilds the full year
                    ' with ID_Century. For example, 1996 allows day 29 and 1900 does not.
                    If Date.IsLeapYear(ID_Century * 100 + ID_Year) Then
                        If ID_Day > 29 Then GoTo err_validate
                    Else
                        If ID_Day > 28 Then GoTo err_validate
                    End If

                Case 4, 6, 9, 11
                    If ID_Day = 0 Then GoTo err_validate
                    If ID_Day < 1 Or ID_Day > 30 Then GoTo err_validate

                Case Else
                    GoTo err_validate

            End Select

            If ID_Day < 10 Then
                strDay = "0" & ID_Day
            End If
            If ID_Month < 10 Then
                strMonth = "0" & ID_Month
            End If
            If ID_Year < 10 Then

                strYear = "0" & ID_Year
            End If

            Return True

        End If

err_validate:

        Return False

    End Function


End Module
