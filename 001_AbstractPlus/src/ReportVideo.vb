''' <summary>
''' The report-writing tutorials: the video files of one help folder, each opened with the
''' machine's player.
''' </summary>
Public Class ReportVideo
    Inherits Form

    ''' <summary>The folder of the videos (ends with a backslash).</summary>
    Public sDirectory As String = String.Empty

    Friend WithEvents lstVideos As New ListBox
    Friend WithEvents btnPlay As New Button
    Friend WithEvents btnClose As New Button

    Public Sub New()
        Text = "Report Tutorials"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(420, 300)
        lstVideos.SetBounds(8, 8, 404, 250)
        lstVideos.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        btnPlay.Text = "&Play"
        btnPlay.SetBounds(256, 266, 75, 25)
        btnPlay.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnClose.Text = "Close"
        btnClose.SetBounds(337, 266, 75, 25)
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnClose.DialogResult = DialogResult.Cancel
        CancelButton = btnClose
        Controls.AddRange(New Control() {lstVideos, btnPlay, btnClose})
    End Sub

    Private Sub ReportVideo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lstVideos.Items.Clear()
        Dim sFolder As String = sDirectory.TrimEnd("\"c, "/"c)
        If Directory.Exists(sFolder) Then
            For Each sFile As String In Directory.GetFiles(sFolder)
                lstVideos.Items.Add(Path.GetFileName(sFile))
            Next
        End If
        btnPlay.Enabled = lstVideos.Items.Count > 0
    End Sub

    Private Sub btnPlay_Click(sender As Object, e As EventArgs) Handles btnPlay.Click, lstVideos.DoubleClick
        If lstVideos.SelectedItem Is Nothing Then Exit Sub
        Try
            Process.Start(Path.Combine(sDirectory.TrimEnd("\"c, "/"c), CStr(lstVideos.SelectedItem)))
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ReportVideo.btnPlay_Click", ex.Message, True)
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
