''' <summary>
''' Makes one external function in SEERSiteRecode.dll callable from managed code.
''' </summary>
Module recodesapi
    ''' <summary>
    ''' Every argument is ByRef, so the native routine can overwrite the caller's strings.
    ''' </summary>
    Public Declare Function SEERSiteRecode Lib "SEERSiteRecode.dll" Alias "SEERSiteRecode" (ByRef Recode As String, ByRef Sub_Aggregate_Recode As String, ByRef Aggregate_Recode As String, ByRef site As String, ByRef histICDO2 As String, ByRef histICDO3 As String) As Long
End Module
