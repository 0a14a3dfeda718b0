''' <summary>
''' Holds five help-related strings: context-sensitive help, main help, report help, and the NAACCR
''' and local data dictionaries. Each one is a plain read/write property over its own private field,
''' with no checks, defaults or side effects. A value stays Nothing until it is set and is returned
''' exactly as stored.
''' </summary>
Public Class HelpFile
    Private _contextSensitiveHelp As String
    Private _localDataDictionary As String
    Private _mainHelp As String
    Private _NAACCRDataDictionary As String
    Private _reportHelp As String

    Public Property ContextSensitiveHelp() As String
        Get
            Return _contextSensitiveHelp
        End Get
        Set(value As String)
            _contextSensitiveHelp = value
        End Set
    End Property
    Public Property LocalDataDictionary() As String
        Get
            Return _localDataDictionary
        End Get
        Set(value As String)
            _localDataDictionary = value
        End Set
    End Property
    Public Property MainHelp() As String
        Get
            Return _mainHelp
        End Get
        Set(value As String)
            _mainHelp = value
        End Set
    End Property
    Public Property NAACCRDataDictionary() As String
        Get
            Return _NAACCRDataDictionary
        End Get
        Set(value As String)
            _NAACCRDataDictionary = value
        End Set
    End Property
    Public Property ReportHelp() As String
        Get
            Return _reportHelp
        End Get
        Set(value As String)
            _reportHelp = value
        End Set
    End Property
End Class
