''' <summary>
''' ImportLog provides a method of reviewing the history of abstracts.
''' </summary>
''' <remarks></remarks>
Partial Public Class ImportLog

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Reloads the grid with the imports between the two picker dates.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelect.Click
        Dim strStartDate As String
        Dim strEndDate As String

        With dtFrom.Value()
            ' Always month/day/year with no zero padding and no time, whatever the regional
            ' settings. For example, 5 March 2024 becomes "3/5/2024".
            strStartDate = String.Format("{0}/{1}/{2}", .Month, .Day, .Year)
        End With

        With dtTo.Value()
            strEndDate = String.Format("{0}/{1}/{2}", .Month, .Day, .Year)
        End With

        With tblAbstracts
            .DataSource = objDBManager.GetImportLog(strStartDate, strEndDate)
            .Focus()
        End With
    End Sub

    ''' <summary>
    ''' Reloads the grid without passing the picker dates, so the chosen range plays no part.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectAll.Click
        With tblAbstracts
            .DataSource = objDBManager.GetImportLog()
            .Focus()
        End With
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
        'Show help module for this form
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "209")
    End Sub

    Private Sub ImportLog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Dispose()

        'Set focus to the parent menu
        ImportNAACCRFile.Focus()

    End Sub

    Private Sub ImportLog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        'Set the Date field for the year for first Jan 1st of the current year. 
        Dim dteCurrDate As Date = Date.Today
        ' Day and month are both 01, so this string gives 1 January whichever order the current
        ' culture uses.
        dtFrom.Value = CDate("01/01/" & CStr(Year(dteCurrDate)))
        dtTo.Value = dteCurrDate

    End Sub
End Class
