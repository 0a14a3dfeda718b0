''' <summary>
''' An item of the lookup combo boxes and list boxes: Text is the description shown, Value the code
''' stored in the abstract.
''' </summary>
Public Class ListItem

    Public Property Text As String
    Public Property Value As String

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class
