Public Class PicklistForm
    Inherits Form

End Class
