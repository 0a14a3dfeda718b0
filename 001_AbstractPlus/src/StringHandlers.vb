' Helpers that clean text and check date strings; each one logs any exception through the shared
' logger under its own tag and rethrows it. The cleaners work one character at a time. One
' overwrites non-printable-ASCII characters with spaces in place. Two build a new string with
' spaces for control and high characters but treat CR and LF differently. Two cut a string at its
' first NUL. The date check splits input into century, year, month and day parts and returns False
' at the first rule broken.
Option Explicit On

Imports AbstractPlus.Logger
Module StringHandlers

    ''' <summary>
    ''' Keeps the length unchanged: each character whose code is below 32 or above 126 becomes a
    ''' space, so a, tab, b becomes "a b". A Nothing argument throws on Length, and the exception is
    ''' logged and rethrown.
    ''' </summary>
    Public Function ReplaceSpecialCharWithSpace(ByVal strVal As String) As String
        Try
            Dim lenStr As Integer = strVal.Length - 1
            Dim count As Integer, StrAscii As Integer
            count = 0
            While count <= lenStr
                StrAscii = AscW(strVal.Substring(count, 1))
                If StrAscii < 32 Or StrAscii > 126 Then
                    ' Removing and inserting at the same index leaves every later character at its
                    ' old position, so count stays in step with the string.
                    strVal = strVal.Remove(count, 1).Insert(count, Chr(32))
                End If
                count += 1
            End While
            ReplaceSpecialCharWithSpace = strVal

        Catch ex As Exception
            Log.Write("AbstractPlus\StringHandlers.ReplaceSpecialCharWithSpace", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the text before the first NUL, an empty string when the NUL comes first, or the
    ''' input unchanged when there is none. The position is held in an Int16, so a NUL past index
    ''' 32767 overflows it; that exception, like the one Nothing raises, is logged and rethrown.
    ''' </summary>
    Public Function TrimNullChars(ByRef strValue As String) As String
        Try
            Dim iPos As Int16
            iPos = strValue.IndexOf(Chr(0))
            If iPos >= 1 Then
                TrimNullChars = strValue.Substring(0, iPos)
            ElseIf iPos = 0 Then
                TrimNullChars = String.Empty
            Else
                TrimNullChars = strValue
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus\StringHandlers.TrimNullChars", ex.Message, True)
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Builds a new string of the same length. And binds tighter than Or, so the test reads as (not
    ''' CR, not LF and below 32) or (above 122). Other control characters and anything with a code
    ''' past 122 become a space, while CR and LF are kept, so "a{b" gives "a b".
    ''' </summary>
    Public Function RemoveSpecialChars(ByVal str As String) As String
        Dim Idx As Integer = 0
        Dim LenStr As Integer = str.Length
        Dim ch As Char
        Try

            RemoveSpecialChars = String.Empty
            While Idx <= LenStr - 1
                ch = CChar(str.Substring(Idx, 1))
                If Not Asc(ch) = 13 And Not Asc(ch) = 10 And Asc(ch) < 32 Or Asc(ch) > 122 And Asc(ch) > 0 Then
                    RemoveSpecialChars = String.Format("{0} ", RemoveSpecialChars)
                Else
                    RemoveSpecialChars = String.Format("{0}{1}", RemoveSpecialChars, ch)
                End If
                Idx += 1
            End While
            RemoveSpecialChars = RemoveSpecialChars

        Catch ex As Exception

            Log.Write("AbstractPlus\StringHandlers.RemoveSpecialChars", ex.Message, True)
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' As in RemoveSpecialChars, each character below 32 or above 122 becomes a space, but CR and
    ''' LF then get a second space. So CR LF between "a" and "b" gives "a", four spaces, then "b",
    ''' and the output can be longer than the input.
    ''' </summary>
    Public Function ReplaceSpecialChars(ByVal str As String) As String
        Dim Idx As Integer = 0
        Dim LenStr As Integer = str.Length
        Dim ch As Char
        Try

            ReplaceSpecialChars = String.Empty
            While Idx <= LenStr - 1
                ch = CChar(str.Substring(Idx, 1))
                If Asc(ch) < 32 Or Asc(ch) > 122 And Asc(ch) > 0 Then
                    ReplaceSpecialChars = String.Format("{0} ", ReplaceSpecialChars)
                Else
                    ReplaceSpecialChars = String.Format("{0}{1}", ReplaceSpecialChars, ch)
                End If
                If Asc(ch) = 10 Or Asc(ch) = 13 Then
                    ReplaceSpecialChars = String.Format("{0} ", ReplaceSpecialChars)
                End If
                Idx += 1
            End While
            ReplaceSpecialChars = ReplaceSpecialChars

        Catch ex As Exception

            Log.Write("AbstractPlus\StringHandlers.ReplaceSpecialChars", ex.Message, True)
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Cuts at the first NUL the same way TrimNullChars does, but Nothing returns an empty string
    ''' instead of throwing. CShort raises an overflow for a position past 32767.
    ''' </summary>
    Public Function TrimNulls(ByRef strValue As String) As String
        Try
            If strValue Is Nothing Then
                TrimNulls = ""
            Else
                Dim iPos As Short
                iPos = CShort(strValue.IndexOf(Chr(0)))
                If iPos >= 1 Then
                    TrimNulls = strValue.Substring(0, iPos)
                ElseIf iPos = 0 Then
                    TrimNulls = String.Empty
                Else
                    TrimNulls = strValue
                End If

            End If

        Catch ex As Exception
            Log.Write("AbstractPlus\StringHandlers.TrimNulls", ex.Message, True)
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns True for blank input, a four-digit year alone, a year with a month, or a full valid
    ''' date, and False otherwise. A two-digit year shows a message box and returns False.
    ''' Non-numeric parts make the numeric conversions throw, and the exception is logged and
    ''' rethrown.
    ''' </summary>
    Public Function CheckDateFormat(ByVal DateIn As String) As Boolean
        Dim Sdd As String = String.Empty, Smm As String = String.Empty, Syyyy As String = String.Empty, Scc As String = String.Empty
        Dim Ldd As Integer, Lmm As Integer, Lyyyy As Integer, Lcc As Integer

        Try

            ' The With target is fixed when the block starts, so the text is trimmed before it,
            ' and the members below read the trimmed copy.
            DateIn = DateIn.Trim
            With DateIn
                If .Length = 0 Then
                    ' allow to get into more serious data check
                    CheckDateFormat = True
                    Exit Function
                End If
                If .ToString = "0000/00/00" Or .ToString = "00/00/0000" Or .ToString = "00/00/00" Or .ToString = "00000000" Then
                    ' these are considered to be unknown
                    CheckDateFormat = False
                    Exit Function
                End If

                ' A string with no slash, or with one only at index 0, is read as compact
                ' yyyymmdd, yyyymm or yyyy, so "19990231" splits into 1999, 02 and 31. Any other
                ' length leaves the parts empty, and the year check below then returns False.
                If .IndexOf("/") <= 0 Then
                    If .Length = 8 Then
                        Syyyy = .Substring(0, 4)
                        Smm = .Substring(4, 2)
                        Sdd = .Substring(6, 2)

                    ElseIf .Length = 6 Then
                        Syyyy = .Substring(0, 4)
                        Smm = .Substring(4, 2)
                        Sdd = ""

                    ElseIf .Length = 4 Then ' 1990
                        Syyyy = .Substring(0, 4)
                        Smm = ""
                        Sdd = ""

                    Else ' incomplete date
                        CheckDateFormat = False
                    End If
                Else
                    Dim iPos1 As Integer = .IndexOf("/")
                    ' The first part must be at least two characters long, so "1/02/1999" is
                    ' rejected.
                    If iPos1 < 2 Then
                        CheckDateFormat = False
                        Exit Function
                    End If

                    Dim iPos2 As Integer = .IndexOf("/", iPos1 + 1)
                    If iPos2 = 0 Then
                        CheckDateFormat = False
                        Exit Function
                    End If

                    If iPos2 = iPos1 + 1 Then
                        CheckDateFormat = False
                        Exit Function
                    End If

                    If iPos2 = .Length Then
                        CheckDateFormat = False
                        Exit Function
                    End If

                    ' Counted from the second slash, a remainder of 1 is a trailing slash and a
                    ' remainder of 3 is a two-digit year. So "01/02/99" (length 8, second slash at
                    ' 5) is rejected here.
                    If .Length - iPos2 = 1 Then
                        CheckDateFormat = False
                        Exit Function
                    End If
                    If .Length - iPos2 = 3 Then
                        CheckDateFormat = False
                        Exit Function
                    End If

                    If .IndexOf("/", iPos2 + 1) >= 0 Then
                        CheckDateFormat = False
                        Exit Function
                    End If
                    Syyyy = .Substring(iPos2 + 1, DateIn.Length - iPos2 - 1).Trim
                    ' When the current language differs from the English resource value, the order
                    ' is day/month/year; otherwise it is month/day/year, so "12/31/1999" in
                    ' English gives month 12 and day 31.
                    If GlobalVariables.objApp.CurrentLanguage <> My.Resources.LanguageEnglishType Then
                        Sdd = .Substring(0, iPos1).Trim
                        Smm = .Substring(iPos1 + 1, iPos2 - iPos1 - 1).Trim
                    Else
                        Smm = .Substring(0, iPos1).Trim
                        Sdd = .Substring(iPos1 + 1, iPos2 - iPos1 - 1).Trim
                    End If
                End If
            End With
            ' checking year
            Select Case Syyyy.Length
                Case 2
                    MessageBox.Show(My.Resources.YearFormat, "Invaild Year", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                Case 4
                    ' A four-digit year is split into a century and a two-digit year, for example
                    ' 1999 into 19 and 99, and the two are joined again for the numeric checks.
                    Scc = Syyyy.Substring(0, 2)
                    Syyyy = Syyyy.Substring(2, 2)
                Case Else
                    CheckDateFormat = False
                    Exit Function
            End Select

            ' The years 9999 and 8888 are rejected outright, as is any year after the current one.
            If CDbl(Scc & Syyyy) = 9999 Then
                CheckDateFormat = False
                Exit Function
            End If
            If CDbl(Scc & Syyyy) = 8888 Then
                CheckDateFormat = False
                Exit Function
            End If

            If CDbl(Scc & Syyyy) > Year(Today) Then
                CheckDateFormat = False
                Exit Function
            End If

            ' The year must start with 18, 19 or 20 and compare as a string no lower than "1880",
            ' so 1879 fails and 1880 through the current year pass.
            If Text.RegularExpressions.Regex.IsMatch(Scc & Syyyy, ("^(18|19|20)[0-9][0-9]")) Then
                If Scc & Syyyy >= "1880" Then
                Else
                    CheckDateFormat = False
                    Exit Function
                End If
            Else
                CheckDateFormat = False
                Exit Function
            End If

            ' check month
            If Smm = String.Empty And Sdd = String.Empty Then
                ' no month no day  press return to get in
                CheckDateFormat = True
                Exit Function
            ElseIf Smm <> String.Empty And Sdd = String.Empty Then
                ' A year and month with no day passes when the month is 1 to 12, so "199905"
                ' returns True. A day with no month fails.
                If CInt(Smm) < 1 Or CInt(Smm) > 12 Then
                    CheckDateFormat = False
                    Exit Function
                Else
                    CheckDateFormat = True
                    Exit Function
                End If
            ElseIf Smm = String.Empty And Sdd <> String.Empty Then
                CheckDateFormat = False
                Exit Function
            End If

            ' The strings are converted implicitly, so a non-numeric part such as "1a" throws and
            ' goes to the logger.
            Ldd = Sdd
            Lmm = Smm
            Lyyyy = Syyyy
            Lcc = Scc
            If Ldd = 0 And Lmm = 0 And Lcc = 0 And Lyyyy = 0 Then
                ' allow all 
                CheckDateFormat = True
                Exit Function
            End If

            ' The day is checked against the month's length: 31 for the long months, 30 for April,
            ' June, September and November, and 28 or 29 for February. So "19990231" fails because
            ' 1999 is not a leap year, while "20000229" passes.
            Select Case Lmm
                Case 0
                    CheckDateFormat = False
                    Exit Function
                Case 1, 3, 5, 7, 8, 10, 12
                    If Ldd = 0 Then
                        CheckDateFormat = False
                        Exit Function
                    Else
                        If Ldd < 1 Or Ldd > 31 Then
                            CheckDateFormat = False
                            Exit Function
                        End If
                    End If
                Case 2
                    If Ldd = 0 Then
                        CheckDateFormat = False
                        Exit Function
                    End If
                    ' Leap years are taken from the full four-digit year.
                    If Date.IsLeapYear(Lcc * 100 + Lyyyy) Then
                        If Ldd > 29 Then
                            CheckDateFormat = False
                            Exit Function
                        End If
                    Else
                        If Ldd > 28 Then
                            CheckDateFormat = False
                            Exit Function
                        End If
                    End If
                Case 4, 6, 9, 11
                    If Ldd = 0 Then
                        CheckDateFormat = False
                        Exit Function
                    Else
                        If Ldd < 1 Or Ldd > 30 Then
                            CheckDateFormat = False
                            Exit Function
                        End If
                    End If
                Case Else
                    CheckDateFormat = False
                    Exit Function
            End Select
            If Ldd < 10 Then Sdd = "0" & CStr(Ldd)
            If Lmm < 10 Then Smm = "0" & CStr(Lmm)
            If Lyyyy < 10 Then Syyyy = "0" & CStr(Lyyyy)
            CheckDateFormat = True

        Catch ex As Exception
            Log.Write("AbstractPlus\StringHandlers.CheckDateFormat", ex.Message, True)
            Throw ex
        End Try
    End Function
End Module
