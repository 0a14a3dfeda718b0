''' <summary>
''' Plain holder for the record-layout values. Each field stays zero until its property is set, so a
''' length read before setup comes back as 0.
''' </summary>
Public Class ApplicationSetting

#Region "Private Variables"
    ''' <summary>
    ''' Variable to store Version ID
    ''' </summary>
    Private iColVersionID As Integer
    ''' <summary>
    ''' Variable to store Record Length
    ''' </summary>
    Private iRecordLength As Integer
    ''' <summary>
    ''' Variable to store confidential record length
    ''' </summary>
    Private iConfRecordLength As Integer
    ''' <summary>
    ''' Variable to store incident record length
    ''' </summary>
    Private iInsidentRecordLength As Integer
#End Region

#Region "Properties"
    ''' <summary>
    ''' Get and set Version ID
    ''' </summary>
    Public Property VersionIDColumn() As Integer
        Get
            Return iColVersionID
        End Get
        Set(value As Integer)
            ' Stored as given with no range check, so zero or negative values pass through
            ' unchanged. The length setters below behave the same way.
            iColVersionID = value
        End Set
    End Property
    ''' <summary>
    ''' Get and set record Length
    ''' </summary>
    Public Property RecordLength() As Integer
        Get
            Return iRecordLength
        End Get
        Set(value As Integer)
            iRecordLength = value
        End Set
    End Property
    ''' <summary>
    ''' Get and set Confidential record length
    ''' </summary>
    Public Property ConfidentialRecordLength() As Integer
        Get
            Return iConfRecordLength
        End Get
        Set(value As Integer)
            iConfRecordLength = value
        End Set
    End Property
    ''' <summary>
    ''' Get and set Incident record length
    ''' </summary>
    Public Property IncidenceRecordLength() As Integer
        Get
            Return iInsidentRecordLength
        End Get
        Set(value As Integer)
            ' This property reads and writes iInsidentRecordLength.
            iInsidentRecordLength = value
        End Set
    End Property
#End Region

End Class
