''' <summary>
''' Holds five help-related string settings with no logic; the global module creates one shared
''' instance.
''' </summary>
Public Class HelpFile

    Public Property ContextSensitiveHelp As String
    Public Property LocalDataDictionary As String
    Public Property MainHelp As String
    Public Property NAACCRDataDictionary As String
    Public Property ReportHelp As String


End Class
