Module GlobalVariables
    ''' <summary>
    ''' Initializers run in declaration order, and each path builds on the one above, so keep
    ''' this order.
    ''' </summary>
    Public g_MyDoc = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
    Public g_MyDocAbstractPlus As String = System.IO.Path.Combine(g_MyDoc, "AbstractPlus")
    Public g_MyDocRootLogFolder As String = System.IO.Path.Combine(g_MyDocAbstractPlus, "Logs")
    Public g_MyDocSystemLogFolder As String = System.IO.Path.Combine(g_MyDocRootLogFolder, "System")
    Public g_MyDocReviewableLogFolder As String = System.IO.Path.Combine(g_MyDocRootLogFolder, "Reviewable")

    ''' <summary>
    ''' The log the handlers write through (GlobalVariables.log.Write); it hands on to the
    ''' program-wide AbstractPlus.Logger.Log.
    ''' </summary>
    Friend ReadOnly log As New LogWriter

    ''' <summary>
    ''' The program hands the DAL new, closed connections; the classes that keep them open them
    ''' here, since their methods run their commands without opening.
    ''' </summary>
    Friend Function OpenConnection(ByVal cn As OleDbConnection) As OleDbConnection
        If cn IsNot Nothing AndAlso cn.State = ConnectionState.Closed Then cn.Open()
        Return cn
    End Function

    Friend Class LogWriter
        Public Sub Write(ByVal source As String, ByVal message As String, Optional ByVal isErr As Boolean = False)
            AbstractPlus.Logger.Log.Write(source, message, isErr)
        End Sub

        Public Sub Write(ByVal message As String, Optional ByVal isErr As Boolean = False, Optional ByVal unused As Boolean = False)
            AbstractPlus.Logger.Log.Write(message, isErr, unused)
        End Sub
    End Class

End Module
