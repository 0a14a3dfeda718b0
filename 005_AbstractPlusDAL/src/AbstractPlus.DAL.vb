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

End Module
