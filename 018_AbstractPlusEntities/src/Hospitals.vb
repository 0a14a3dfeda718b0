' Describes one hospital record as string properties, plus constant zero-based start and length
' pairs that place each field in a fixed-width text line. Code occupies 0 through 9 and Name
' begins at 15, so positions 10 through 14 belong to no property; from Name on, each start equals
' the previous start plus its length, ending with NPICode at 103 through 112 for a 113-character
' line. Values are stored as given, with no trimming or width check.
Option Strict On
Option Explicit On

Public Class Hospitals
    Private strName As String
    Private strCode As String
    Private strContactName As String
    Private strPhone As String
    Private strNPICode As String

    ''' <summary>
    ''' Worked chain: Name 15 + 40 = 55 for Contact, 55 + 35 = 90 for Phone, 90 + 13 = 103 for
    ''' NPICode.
    ''' </summary>
    Public ReadOnly Property EE_CodeColStart() As Short
        Get
            Return 0
        End Get
    End Property
    Public ReadOnly Property EE_NameColStart() As Short
        Get
            Return 15
        End Get
    End Property
    Public ReadOnly Property EE_ContactColStart() As Short
        Get
            Return 55
        End Get
    End Property
    Public ReadOnly Property EE_PhoneColStart() As Short
        Get
            Return 90
        End Get
    End Property
    Public ReadOnly Property EE_NPICodeColStart() As Short
        Get
            Return 103
        End Get
    End Property
    ''' <summary>
    ''' Lengths must stay paired with the starts above; widening Name, for instance, requires moving
    ''' the starts of Contact, Phone and NPICode.
    ''' </summary>
    Public ReadOnly Property EE_CodeColLength() As Short
        Get
            Return 10
        End Get
    End Property
    Public ReadOnly Property EE_NameColLength() As Short
        Get
            Return 40
        End Get
    End Property
    Public ReadOnly Property EE_ContactColLength() As Short
        Get
            Return 35
        End Get
    End Property
    Public ReadOnly Property EE_PhoneColLength() As Short
        Get
            Return 13
        End Get
    End Property
    Public ReadOnly Property EE_NPICodeColLength() As Short
        Get
            Return 10
        End Get
    End Property

    ''' <summary>
    ''' Backed by strName; like the other getters here, it sets its result by assigning to the
    ''' property name.
    ''' </summary>
    Public Property HospitalName() As String
        Get
            HospitalName = strName
        End Get
        Set(ByVal Value As String)
            strName = Value
        End Set
    End Property
    Public Property Code() As String
        Get
            Code = strCode
        End Get
        Set(ByVal Value As String)
            strCode = Value
        End Set
    End Property
    Public Property ContactName() As String
        Get
            ContactName = strContactName
        End Get
        Set(ByVal Value As String)
            strContactName = Value
        End Set
    End Property
    Public Property Phone() As String
        Get
            Phone = strPhone
        End Get
        Set(ByVal Value As String)
            strPhone = Value
        End Set
    End Property
    Public Property NPICode() As String
        Get
            NPICode = strNPICode
        End Get
        Set(ByVal Value As String)
            strNPICode = Value
        End Set
    End Property
End Class
