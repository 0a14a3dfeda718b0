' Turns a staging ErrorCode into a message for the user and a numeric action code, which is handed
' back through a ByRef parameter. Every code passed in is written to the log before it is matched.
' Most codes reuse the text from TNM7_StageObject.FormatErrorCode. A few codes supply their own
' wording, or add the TNMType argument to the text. The caller reads ErrorActionCode to decide
' what to do next, so the numbers 1 to 37 are the link between each code and its follow-up action.
Imports TNM_Staging

Partial Module TNM7_Method
    ''' <summary>
    ''' ErrorActionCode is assigned only when eCode matches one of the listed codes. A caller that
    ''' reuses the same variable across calls will see its earlier value after an unmatched code.
    ''' </summary>
    Public Function TNM_7_GetErrorMessage(ByVal eCode As ErrorCode, ByVal TNMType As String, ByRef ErrorActionCode As Integer) As String
        Try
            Dim header As String = "Error occurred during selecting TNM schema" & vbCrLf
            ' Logging runs before any matching, so every call leaves a log entry. This includes
            ' codes that end with an empty return.
            Logger.Log.Write(header & TNM7_StageObject.FormatErrorCode(eCode), True)
            ' NoValue is the only branch that returns a fixed text pointing to the log file rather
            ' than the formatted code text.
            If eCode = ErrorCode.NoValue Then
                ErrorActionCode = 1
                Return "A system exception has occurred.  Check the log file log file for more details"
            ElseIf eCode = ErrorCode.NoDiseaseSite Then
                ErrorActionCode = 2
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoSchemaTypeSelected Then
                ErrorActionCode = 3
                ' The message only reports that T, N and M were reset to 88. No field is changed
                ' in this method, so any such reset happens outside it, keyed on action code 3.
                Return "A valid schema discriminator is required" & vbCrLf & "T, N, and M Fields reset to default value 88"
            ElseIf eCode = ErrorCode.NoDefaultTFound Then
                ErrorActionCode = 4
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoDefaultNFound Then
                ErrorActionCode = 5
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoDefaultMFound Then
                ErrorActionCode = 6
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoDefaultSFound Then
                ErrorActionCode = 7
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoDataInSourceTable Then
                ErrorActionCode = 8
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoMappingFound Then
                ErrorActionCode = 9
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.MSDNotFound Then
                ErrorActionCode = 10
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoMIP Then
                ErrorActionCode = 11
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoPlaceOfReg Then
                ErrorActionCode = 12
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoGradeBeforeTreat Then
                ErrorActionCode = 13
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoExtension Then
                ErrorActionCode = 14
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoPatternOfSpread Then
                ErrorActionCode = 15
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoMeldowsGrade Then
                ErrorActionCode = 16
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.SchemaNotFound Then
                ErrorActionCode = 17
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoLymphovascularInvasion Then
                ErrorActionCode = 18
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoDefaultDiffFound Then
                ErrorActionCode = 19
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoHistologyFound Then
                ErrorActionCode = 20
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoSiteInMapFind Then
                ErrorActionCode = 21
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoValidMapping Then
                ErrorActionCode = 22
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoRecurrenceTiming Then
                ErrorActionCode = 23
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.HS_09999 Then
                ErrorActionCode = 24
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoSiteSpecificFactor Then
                ErrorActionCode = 25
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoPrefix Then
                ErrorActionCode = 26
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.MSDBad Then
                ErrorActionCode = 27
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoStageFound Then
                ErrorActionCode = 28
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoStageGroup Then
                ErrorActionCode = 29
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoST_MP_TypeStaged Then
                ' This is the only branch that uses TNMType. With TNMType "X", the second line
                ' reads "X Stage Group fields with default for Unknown (99)". A Nothing TNMType
                ' joins as an empty string under &.
                ErrorActionCode = 30
                Return TNM7_StageObject.FormatErrorCode(eCode) & vbCrLf & TNMType & " Stage Group fields with default for Unknown (99)"
            ElseIf eCode = ErrorCode.NoT_MP_TypeStaged Then
                ErrorActionCode = 31
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoEncodedHistology Then
                ErrorActionCode = 32
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoEncodedSite Then
                ErrorActionCode = 33
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoHER2 Then
                ErrorActionCode = 34
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoEStrogen Then
                ErrorActionCode = 35
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoProgesterone Then
                ErrorActionCode = 36
                Return TNM7_StageObject.FormatErrorCode(eCode)
            ElseIf eCode = ErrorCode.NoCribCodeFound Then
                ErrorActionCode = 37
                Return TNM7_StageObject.FormatErrorCode(eCode)
            End If
            ' Codes not listed above fall through to here. They get an empty string, and
            ' ErrorActionCode keeps whatever value the caller passed in.
            Return ""
        Catch ex As Exception
            ' An exception raised while logging or formatting is logged with its message and then
            ' rethrown. In that case the caller receives neither a message nor a new action code.
            Logger.Log.Write("Problem occurred  in General.CheckForError", ex.Message, True)
            Throw ex
        End Try
    End Function
End Module
