' Holds one field error: the field's number, a description and the field's value.
Namespace LorraNo.Edits
<Serializable()> _
Public Class ErrorField
    Dim m_lFieldNum As Integer
    Dim m_strErDesc As String
    Dim m_sFieldValue As String

    Public Property FieldNumber() As Integer
        Get
            FieldNumber = m_lFieldNum
        End Get
        Set(ByVal iNewValue As Integer)
            m_lFieldNum = iNewValue
        End Set
    End Property

    ''' <summary>
    ''' The value is stored as a string, and the getter converts it with CInt, so stored text that
    ''' is not numeric throws on read.
    ''' </summary>
    Public Property FieldValue() As Integer
        Get
            FieldValue = CInt(m_sFieldValue)
        End Get
        Set(ByVal iNewValue As Integer)
            m_sFieldValue = iNewValue
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = m_strErDesc
        End Get
        Set(ByVal strNewValue As String)
            m_strErDesc = strNewValue
        End Set
    End Property
End Class
End Namespace
