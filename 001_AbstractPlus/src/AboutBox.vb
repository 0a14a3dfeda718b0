Public Class AboutBox
    Inherits Form

End Class
