''' <summary>
''' Holds an import's settings (file name, XML flag, version, record and registry type, record
''' count) plus completion and status flags.
''' </summary>
Public Class WorkerArgs
    Public IsXMLFile As Boolean
    Public totalRecords As Integer
    Public naaccrVersion As String
    Public importFileName As String
    Public sRecordType As String
    Public sRegistryType As String
    Public IsComplete As Boolean
    Public useIncomingStatus As Boolean
End Class
