''' <summary>What the tests that start the program share.</summary>
Public Module ProgramStart

    ''' <summary>
    ''' Closes every message box as it opens (a timer ticks inside their modal loop) and keeps its
    ''' caption.
    ''' </summary>
    Public Function DismissMessageBoxes(ByVal captions As List(Of String)) As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       captions.Add(f.Text)
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

End Module
