Public Class SaveAbstract
    Inherits Form

End Class
