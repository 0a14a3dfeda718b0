Public Class ReportedTumors
    Inherits Form

End Class
