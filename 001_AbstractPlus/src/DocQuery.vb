Public Class DocQuery
    Inherits Form

End Class
