Public Class ReportViewer
    Inherits Form

End Class
