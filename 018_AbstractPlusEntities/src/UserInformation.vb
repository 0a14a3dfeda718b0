' Holds one user's login details and checks text fields as they are assigned. The UserID and
' Initials setters throw if the value contains any character other than an ASCII letter, digit or
' underscore; the Name setter also allows comma and space. Password, Salt, the expiry date and the
' challenge-question flag are stored exactly as given.
Option Strict On
Option Explicit On

Public Class UserInformation
    Private strUserID As String
    Private strname As String
    Private strPassword As String
    Private strInitials As String
    Private strSalt As String
    Private dPasswordExpires As Date
    Private bChallegeQuestions As Boolean

    ''' <summary>
    ''' One Regex field is shared by the three checking setters and replaced on each assignment, so
    ''' it holds only the last pattern built and carries nothing between calls that affects results.
    ''' </summary>
    Private re As System.Text.RegularExpressions.Regex
    Public Property UserID() As String
        Get
            Return strUserID
        End Get

        Set(ByVal value As String)
            '---use Regex to check the value contains alpha numeric characters
            re = New System.Text.RegularExpressions.Regex("[^a-zA-Z0-9_]")
            ' The pattern matches any single disallowed character, so one bad character anywhere
            ' rejects the value; an empty string has no match and is accepted, while Nothing makes
            ' IsMatch throw ArgumentNullException.
            If re.IsMatch(value) = True Then
                '---Contains ilegal characters.
                Throw New Exception("Only alphanumeric characters allowed for userid.")
            End If
            ' Reached only when the check passes, so a rejected value leaves the previous UserID
            ' in place.
            strUserID = value
        End Set
    End Property
    Public Property Initials() As String
        Get
            Return strInitials
        End Get
        Set(ByVal value As String)
            re = New System.Text.RegularExpressions.Regex("[^a-zA-Z0-9_]")
            If re.IsMatch(value) = True Then
                '---Contains ilegal characters.
                Throw New Exception("Only alphanumeric characters allowed for Initials.")
            End If
            strInitials = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return strname
        End Get
        Set(ByVal value As String)
            ' Example: "Smith, John" passes, while "O'Brien" or "Lee-Ann" fails on the apostrophe
            ' or hyphen.
            re = New System.Text.RegularExpressions.Regex("[^a-zA-Z0-9_, ]")
            If re.IsMatch(value) = True Then
                '---Contains ilegal characters.
                Throw New Exception("Only alphanumeric characters allowed for name.")
            End If
            strname = value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return strPassword
        End Get

        Set(ByVal value As String)
            strPassword = value
        End Set
    End Property
    Public Property Salt() As String
        Get
            Return strSalt
        End Get

        Set(ByVal value As String)
            strSalt = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the default Date value until it is set.
    ''' </summary>
    Public Property PasswordExpires() As Date
        Get
            Return dPasswordExpires
        End Get

        Set(ByVal value As Date)
            dPasswordExpires = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by bChallegeQuestions; the property name and the field name differ.
    ''' </summary>
    Public Property ForceSetChallengeQuestions() As Boolean
        Get
            Return bChallegeQuestions
        End Get

        Set(ByVal value As Boolean)
            bChallegeQuestions = value
        End Set
    End Property
End Class
