Public Class LanguageSelection
    Inherits Form

End Class
