Public Class CommentPopUp
    Inherits Form

End Class
