Namespace TNM9
    Public Class TNM9LookupForm
        Inherits Form

    End Class
End Namespace
