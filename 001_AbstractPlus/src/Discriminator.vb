Public Class Discriminator
    Inherits Form

End Class
