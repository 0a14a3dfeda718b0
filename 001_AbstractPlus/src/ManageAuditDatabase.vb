Public Class ManageAuditDatabase
    Inherits Form

End Class
