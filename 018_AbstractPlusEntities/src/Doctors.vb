' Describes one doctor record as a set of string properties, together with the fixed-width text
' layout that gives each field a position in a line. Each field has a pair of read-only Short
' properties, a zero-based start and a length, that return constants; placed end to end they cover
' positions 0 through 293, a 294-character line with no gaps or overlaps. The data properties
' store values as given and do not trim, pad or check them against those lengths, so fitting to
' width has to happen in calling code.
Option Strict On
Option Explicit On

Public Class Doctors
    Private strFirstName As String
    Private strZipCode As String
    Private strLastName As String
    Private strPhone As String
    Private strDocID As String
    Private strAddrName As String
    Private strAddr1 As String
    Private strAddr2 As String
    Private strCity As String
    Private strState As String
    Private strPathLoc As String
    Private strSpecialty As String
    Private strPractice As String
    Private strSurpressLet As String
    Private strNPICode As String

    ''' <summary>
    ''' Each start equals the previous field's start plus its length, in the order DocID, Addr1,
    ''' Addr2, City, State, Zip, Phone, LastName, FirstName, AddrName, Specialty, Practice, PathLoc,
    ''' SurpressLet, NPICode; changing one length means shifting every later start.
    ''' </summary>
    Public ReadOnly Property EE_DocIDColStart() As Short
        Get
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Begins right after the 8-character DocID: 0 + 8 = 8.
    ''' </summary>
    Public ReadOnly Property EE_Addr1ColStart() As Short
        Get
            Return 8
        End Get
    End Property
    Public ReadOnly Property EE_Addr2ColStart() As Short
        Get
            Return 43
        End Get
    End Property
    Public ReadOnly Property EE_CityColStart() As Short
        Get
            Return 78
        End Get
    End Property
    Public ReadOnly Property EE_StateColStart() As Short
        Get
            Return 98
        End Get

    End Property
    Public ReadOnly Property EE_ZipColStart() As Short
        Get
            Return 100
        End Get
    End Property
    Public ReadOnly Property EE_PhoneColStart() As Short
        Get
            Return 110
        End Get
    End Property
    ''' <summary>
    ''' Worked example: LastName starts at 123 with length 20, so it spans positions 123 through
    ''' 142, and FirstName begins at 143 = 123 + 20.
    ''' </summary>
    Public ReadOnly Property EE_LastNameColStart() As Short
        Get
            Return 123
        End Get
    End Property
    Public ReadOnly Property EE_FirstNameColStart() As Short
        Get
            Return 143
        End Get
    End Property
    ''' <summary>
    ''' The widest field at 45 characters, so Specialty starts at 163 + 45 = 208.
    ''' </summary>
    Public ReadOnly Property EE_AddrNameColStart() As Short
        Get
            Return 163
        End Get
    End Property
    Public ReadOnly Property EE_SpecialtyColStart() As Short
        Get
            Return 208
        End Get
    End Property
    Public ReadOnly Property EE_PracticeColStart() As Short
        Get
            Return 228
        End Get
    End Property
    Public ReadOnly Property EE_PathLocColStart() As Short
        Get
            Return 248
        End Get
    End Property
    ''' <summary>
    ''' The only one-character field, at 283; NPICode follows at 284 and ends at 293.
    ''' </summary>
    Public ReadOnly Property EE_SurpressLetColStart() As Short
        Get
            Return 283
        End Get
    End Property
    Public ReadOnly Property EE_NPICodeColStart() As Short
        Get
            Return 284
        End Get
    End Property
    ''' <summary>
    ''' Lengths follow the same order as the starts above and must stay in step with them; their
    ''' sum, 294, is the full record width.
    ''' </summary>
    Public ReadOnly Property EE_DocIDColLength() As Short
        Get
            Return 8
        End Get
    End Property
    Public ReadOnly Property EE_Addr1ColLength() As Short
        Get
            Return 35
        End Get
    End Property
    Public ReadOnly Property EE_Addr2ColLength() As Short
        Get
            Return 35
        End Get
    End Property
    Public ReadOnly Property EE_CityColLength() As Short
        Get
            Return 20
        End Get
    End Property
    Public ReadOnly Property EE_StateColLength() As Short
        Get
            Return 2
        End Get
    End Property
    ''' <summary>
    ''' Zip is 10 wide and Phone 13 wide; values stored through ZipCode or Phone are not cut to
    ''' these sizes here.
    ''' </summary>
    Public ReadOnly Property EE_ZipColLength() As Short
        Get
            Return 10
        End Get
    End Property
    Public ReadOnly Property EE_PhoneColLength() As Short
        Get
            Return 13
        End Get
    End Property
    Public ReadOnly Property EE_LastNameColLength() As Short
        Get
            Return 20
        End Get
    End Property
    Public ReadOnly Property EE_FirstNameColLength() As Short
        Get
            Return 20
        End Get
    End Property
    Public ReadOnly Property EE_AddrNameColLength() As Short
        Get
            Return 45
        End Get
    End Property
    Public ReadOnly Property EE_SpecialtyColLength() As Short
        Get
            Return 20
        End Get
    End Property
    Public ReadOnly Property EE_PracticeColLength() As Short
        Get
            Return 20
        End Get
    End Property
    Public ReadOnly Property EE_PathLocColLength() As Short
        Get
            Return 35
        End Get
    End Property
    Public ReadOnly Property EE_SurpressLetColLength() As Short
        Get
            Return 1
        End Get
    End Property
    Public ReadOnly Property EE_NPICodeColLength() As Short
        Get
            Return 10
        End Get
    End Property
    ''' <summary>
    ''' Each getter sets its result by assigning to the property's own name, which behaves the same
    ''' as a Return statement.
    ''' </summary>
    Public Property DocID() As String
        Get
            DocID = strDocID
        End Get
        Set(ByVal Value As String)
            strDocID = Value
        End Set
    End Property
    Public Property AddrName() As String
        Get
            AddrName = strAddrName
        End Get
        Set(ByVal Value As String)
            strAddrName = Value
        End Set
    End Property
    Public Property Addr1() As String
        Get
            Addr1 = strAddr1
        End Get
        Set(ByVal Value As String)
            strAddr1 = Value
        End Set
    End Property
    Public Property Addr2() As String
        Get
            Addr2 = strAddr2
        End Get
        Set(ByVal Value As String)
            strAddr2 = Value
        End Set
    End Property
    Public Property City() As String
        Get
            City = strCity
        End Get
        Set(ByVal Value As String)
            strCity = Value
        End Set
    End Property
    Public Property State() As String
        Get
            State = strState
        End Get
        Set(ByVal Value As String)
            strState = Value
        End Set
    End Property
    Public Property PathLoc() As String
        Get
            PathLoc = strPathLoc
        End Get
        Set(ByVal Value As String)
            strPathLoc = Value
        End Set
    End Property
    Public Property Specialty() As String
        Get
            Specialty = strSpecialty
        End Get
        Set(ByVal Value As String)
            strSpecialty = Value
        End Set
    End Property
    Public Property Practice() As String
        Get
            Practice = strPractice
        End Get
        Set(ByVal Value As String)
            strPractice = Value
        End Set
    End Property
    ''' <summary>
    ''' A String although its layout width is 1; nothing limits it to a single character.
    ''' </summary>
    Public Property SurpressLet() As String
        Get
            SurpressLet = strSurpressLet
        End Get
        Set(ByVal Value As String)
            strSurpressLet = Value
        End Set
    End Property
    Public Property FirstName() As String
        Get
            FirstName = strFirstName
        End Get
        Set(ByVal Value As String)
            strFirstName = Value
        End Set
    End Property
    Public Property ZipCode() As String
        Get
            ZipCode = strZipCode
        End Get
        Set(ByVal Value As String)
            strZipCode = Value
        End Set
    End Property
    Public Property LastName() As String
        Get
            LastName = strLastName
        End Get
        Set(ByVal Value As String)
            strLastName = Value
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
    ''' <summary>
    ''' Pairs with the 10-character slot starting at 284; a longer value is stored unchanged.
    ''' </summary>
    Public Property NPICode() As String
        Get
            NPICode = strNPICode
        End Get
        Set(ByVal Value As String)
            strNPICode = Value
        End Set
    End Property
End Class
