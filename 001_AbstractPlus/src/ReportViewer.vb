''' <summary>
''' Shows a report (Reports > View custom report): ReportFile is rendered when the window opens
''' and its pages are paged through.
''' </summary>
Public Class ReportViewer
    Inherits Form

    ''' <summary>The report shown, loaded and connected by the caller.</summary>
    Public ReportFile As StiReport

    Private m_Page As Integer

    Friend WithEvents txtPage As New TextBox
    Friend WithEvents btnPrevious As New Button
    Friend WithEvents btnNext As New Button
    Friend WithEvents btnPrint As New Button
    Friend WithEvents btnClose As New Button
    Friend WithEvents lblPage As New Label

    Public Sub New()
        Text = "Report Viewer"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(900, 650)
        btnPrevious.Text = "<"
        btnPrevious.SetBounds(8, 6, 40, 25)
        btnNext.Text = ">"
        btnNext.SetBounds(52, 6, 40, 25)
        btnPrint.Text = "&Print"
        btnPrint.SetBounds(100, 6, 75, 25)
        btnClose.Text = "Close"
        btnClose.SetBounds(181, 6, 75, 25)
        CancelButton = btnClose
        lblPage.SetBounds(264, 10, 300, 20)
        txtPage.SetBounds(8, 36, 884, 606)
        txtPage.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        txtPage.Multiline = True
        txtPage.ReadOnly = True
        txtPage.WordWrap = False
        txtPage.ScrollBars = ScrollBars.Both
        txtPage.Font = New Font(FontFamily.GenericMonospace, 9.0!)
        Controls.AddRange(New Control() {btnPrevious, btnNext, btnPrint, btnClose, lblPage, txtPage})
    End Sub

    Private Sub ReportViewer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If ReportFile Is Nothing Then Exit Sub
            Text = String.Format("Report Viewer - {0}", ReportFile.ReportAlias)
            ReportFile.Render(False)
            ShowPage(0)
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ReportViewer.ReportViewer_Load", ex.Message, True)
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ShowPage(ByVal i As Integer)
        If ReportFile Is Nothing OrElse i < 0 OrElse i >= ReportFile.RenderedPages.Count Then Exit Sub
        m_Page = i
        txtPage.Text = ReportFile.RenderedPages(i).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        lblPage.Text = String.Format("Page {0} of {1}", i + 1, ReportFile.RenderedPages.Count)
    End Sub

    Private Sub btnPrevious_Click(sender As Object, e As EventArgs) Handles btnPrevious.Click
        ShowPage(m_Page - 1)
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        ShowPage(m_Page + 1)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        If ReportFile IsNot Nothing Then ReportFile.Print()
    End Sub
End Class
