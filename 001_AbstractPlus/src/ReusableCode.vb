''' <summary>
''' Finds the position of the nth occurrence of a substring by repeating IndexOf searches, logging
''' and rethrowing any failure.
''' </summary>
Module ReusableCode


    ''' <summary>
    ''' Search for the nth(1,2,3 etc.) index of value in str
    ''' </summary>
    Public Function IndexOfNth(ByVal str As String, ByVal value As String, Optional ByVal nth As Integer = 1) As Integer
        Dim index As Integer
        Try
            If nth <= 0 Then
                Throw New ArgumentException("Can not find the zeroth index of substring in string. Must start with 1")
            End If

            index = str.IndexOf(value)
            For i As Integer = 1 To nth - 1
                ' Stops early with -1 when the string holds fewer than nth matches.
                If index = -1 Then Return -1
                ' Searching from index + 1 lets matches overlap: "aaa" with "aa" and nth 2 gives
                ' 1.
                index = str.IndexOf(value, index + 1)
            Next
            Return index
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ReusableCode.IndexOfNth ", ex.Message, True)
            Throw ex
        End Try
    End Function

End Module
