''' <summary>
''' The small message window shown beside a field (its field message, an edit's description): a
''' title, the text and an icon for its kind, placed at the given point of its owner. One instance
''' is shared (GetSingleton); it does not take the focus from the field.
''' </summary>
Public Class PopUpMessage
    Inherits Form

    Private Shared m_Instance As PopUpMessage

    Friend WithEvents lblHeader As New Label
    Friend WithEvents txtMessage As New TextBox
    Friend WithEvents picIcon As New PictureBox

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        ClientSize = New Size(360, 150)
        picIcon.SetBounds(8, 8, 32, 32)
        picIcon.SizeMode = PictureBoxSizeMode.StretchImage
        lblHeader.SetBounds(46, 8, 306, 32)
        lblHeader.Font = New Font(lblHeader.Font, FontStyle.Bold)
        txtMessage.SetBounds(8, 46, 344, 96)
        txtMessage.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        txtMessage.Multiline = True
        txtMessage.ReadOnly = True
        txtMessage.ScrollBars = ScrollBars.Vertical
        txtMessage.BorderStyle = BorderStyle.None
        txtMessage.TabStop = False
        Controls.AddRange(New Control() {picIcon, lblHeader, txtMessage})
    End Sub

    ''' <summary>The shared popup, made again when the last one was closed.</summary>
    Public Shared Function GetSingleton() As PopUpMessage
        If m_Instance Is Nothing OrElse m_Instance.IsDisposed Then m_Instance = New PopUpMessage()
        Return m_Instance
    End Function

    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Shows sMessage under sHeader at (x, y) of the owner's client area, in the given colours;
    ''' sType (Information, Warning, Help) picks the icon and the caption.
    ''' </summary>
    Public Sub LoadMsg(ByVal sHeader As String, ByVal sMessage As String, ByVal x As Integer, ByVal y As Integer,
                       ByVal backColor1 As Color, ByVal backColor2 As Color, ByVal foreColor As Color,
                       ByVal sType As String, ByVal owner As Form, ByVal ownerName As String)
        lblHeader.Text = sHeader
        txtMessage.Text = sMessage
        Me.BackColor = backColor1
        txtMessage.BackColor = backColor2
        lblHeader.ForeColor = foreColor
        txtMessage.ForeColor = foreColor
        Text = sType
        Select Case sType
            Case "Warning"
                picIcon.Image = SystemIcons.Warning.ToBitmap()
            Case "Help"
                picIcon.Image = SystemIcons.Question.ToBitmap()
            Case Else
                picIcon.Image = SystemIcons.Information.ToBitmap()
        End Select
        If owner IsNot Nothing AndAlso Not owner.IsDisposed Then
            Location = owner.PointToScreen(New Point(x, y))
            If Not Visible Then Show(owner)
        ElseIf Not Visible Then
            Show()
        End If
        BringToFront()
    End Sub
End Class
