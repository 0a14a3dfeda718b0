Public Class RestoreAbstracts
    Inherits Form

End Class
