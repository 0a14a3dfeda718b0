Public Class SchemaChgDialog
    Inherits Form

End Class
