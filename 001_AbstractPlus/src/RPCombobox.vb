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

        ''' <summary>The characters typed since the field was entered, matched against the items' text.</summary>
        Private m_SearchText As String = String.Empty

        ''' <summary>Starts the typed search again (when the field is entered).</summary>
        Public Sub ResetSearchText()
            m_SearchText = String.Empty
        End Sub

        ''' <summary>
        ''' Typing selects the first item whose text starts with all the characters typed so far;
        ''' Backspace takes the last one back.
        ''' </summary>
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If e.KeyChar = ControlChars.Back Then
                If m_SearchText.Length > 0 Then m_SearchText = m_SearchText.Substring(0, m_SearchText.Length - 1)
            ElseIf Not Char.IsControl(e.KeyChar) Then
                m_SearchText &= e.KeyChar
            Else
                MyBase.OnKeyPress(e)
                Exit Sub
            End If
            Dim i As Integer = If(m_SearchText.Length = 0, -1, MyBase.FindString(m_SearchText))
            If i >= 0 Then SelectedIndex = i
            e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub

        Private Shared Function ItemValue(ByVal item As Object) As String
            If TypeOf item Is ListItem Then Return CType(item, ListItem).Value
            Return If(item Is Nothing, String.Empty, item.ToString())
        End Function
    End Class
End Namespace
