Namespace RPCombobox

    ''' <summary>
    ''' The combo box of the abstract screen's coded fields: its items are ListItems (description
    ''' shown, code kept), and the code is what is found and set.
    ''' </summary>
    Public Class RPCombobox
        Inherits ComboBox

        ''' <summary>
        ''' The code of the selected item; setting it selects the item with that code, or none.
        ''' </summary>
        Public Property ComboText As String
            Get
                If SelectedIndex < 0 Then Return String.Empty
                Return ItemValue(SelectedItem)
            End Get
            Set(value As String)
                SelectedIndex = Findstring(value)
            End Set
        End Property

        ''' <summary>
        ''' The index of the first item whose code is the given value (trailing blanks ignored);
        ''' failing that, of the first item whose text starts with it; -1 if none.
        ''' </summary>
        Public Shadows Function Findstring(ByVal value As String) As Integer
            If value Is Nothing Then Return -1
            For i As Integer = 0 To Items.Count - 1
                If ItemValue(Items(i)).TrimEnd() = value.TrimEnd() Then Return i
            Next
            If value.Trim.Length = 0 Then Return -1
            Return MyBase.FindString(value)
        End Function

        Private Shared Function ItemValue(ByVal item As Object) As String
            If TypeOf item Is ListItem Then Return CType(item, ListItem).Value
            Return If(item Is Nothing, String.Empty, item.ToString())
        End Function
    End Class
End Namespace
