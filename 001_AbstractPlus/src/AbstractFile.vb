''' <summary>
''' Summary of one imported abstract file. TotalAbstract starts at 0 and the strings start as
''' Nothing until assigned.
''' </summary>
Public Class AbstractFile
    Public Property TotalAbstract As Integer

    Public Property LayoutVersion As String

    Public Property AbstractType As String

    Public Property RegistryType As String
End Class
