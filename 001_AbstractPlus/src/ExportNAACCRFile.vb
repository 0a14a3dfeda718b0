Public Class ExportNAACCRFile
    Inherits Form

End Class
