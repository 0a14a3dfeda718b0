Public Class PopUpMessage
    Inherits Form

End Class
