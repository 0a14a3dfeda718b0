''' <summary>
''' Additional updates from abspackages. Everything in this class is optional.
''' </summary>
Public Class CustomInfo

    ''' <summary>
    ''' Left as Nothing unless a package supplies it, so callers must handle a missing name.
    ''' </summary>
    Property PackageGroupName As String

    ''' <summary>
    ''' Not an Abstraction document. But processed is the same because it actually flows in Abstraction
    ''' Unselect to prevent the screening from appearing
    ''' </summary>
    Property IsCER As Boolean

End Class
