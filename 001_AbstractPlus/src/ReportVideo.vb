Public Class ReportVideo
    Inherits Form

End Class
