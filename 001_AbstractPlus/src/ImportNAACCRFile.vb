Public Class ImportNAACCRFile
    Inherits Form

End Class
