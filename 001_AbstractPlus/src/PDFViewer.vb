Public Class PDFViewer
    Private _FilePath As String
    Private _WindowTitle As String

    Public Property FilePath As String
        Get
            Return _FilePath
        End Get
        Set(value As String)
            _FilePath = value
        End Set
    End Property

    Public Property WindowTitle As String
        Get
            Return _WindowTitle
        End Get
        Set(value As String)
            _WindowTitle = value
        End Set
    End Property

    ''' <summary>
    ''' Both properties are read only here, when the form loads, so callers must set them before
    ''' showing it; the setters just store values, so later assignments change neither caption nor
    ''' control.
    ''' </summary>
    Private Sub PDFViewer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = WindowTitle
        pdfFileContent.src = FilePath
    End Sub
End Class
