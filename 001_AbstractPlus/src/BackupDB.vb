Public Class BackupDB
    Inherits Form

End Class
