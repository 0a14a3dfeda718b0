' Lets the user pick an audit database from the audit folder and run a chosen report file against
' it. On load, the combo box is filled with the matching .mdb names, without their extension, and
' the name shown on the MDI label is preselected. On select, the global audit names are set, a
' connection string is built, and the report's first non-Master data source is pointed at it. The
' report is then compiled and shown modally. sFilename and sFilename2 must be set before the form
' loads.
Imports Stimulsoft
Imports AbstractPlus.GlobalVariables
Imports Stimulsoft.Report

Public Class RunCustomAuditReport

    ''' <summary>
    ''' Path of the report definition that the select button loads.
    ''' </summary>
    Friend sFilename As String
    ''' <summary>
    ''' Only used for the label text, where its last ten characters are dropped.
    ''' </summary>
    Friend sFilename2 As String

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click

        Dim report As StiReport = New StiReport()
        Dim oConn As String
        Dim i As Integer
        With AbstractPlusMDI

            .Cursor = Cursors.WaitCursor
            .ProgressBar.Value = 0
            .ProgressBar.Visible = True
            .ProgressBar.Style = ProgressBarStyle.Marquee
            .tsStatus.Text = "Generating Report ..."

            ' The selected name gets ".mdb" appended, so "X" gives "X.mdb".
            g_strAuditDBName = CStr(cboDBName.SelectedItem)
            g_strAuditDBNameFull = g_strAuditDBName + ".mdb"
            oConn = PickedAuditConnString()

            report.Load(sFilename)

            ' in reports there can be several DataSources. 
            ' We need to go in a loop
            For i = 0 To report.Dictionary.Databases.Count - 1
                ' check whether DataSource is a master file or not
                If CType(report.Dictionary.Databases(i), Stimulsoft.Report.Dictionary.StiOleDbDatabase).ConnectionString.IndexOf("Master.mdb", 0) < 0 Then
                    ' we replace the connectionstring from ***.rep file with our calculated connectionstring
                    CType(report.Dictionary.Databases(i), Stimulsoft.Report.Dictionary.StiOleDbDatabase).ConnectionString = oConn
                    report.Dictionary.Synchronize()
                    ' Only the first database without "Master.mdb" in its connection string is
                    ' redirected. Each database checked must be an StiOleDbDatabase, or CType
                    ' throws.
                    Exit For
                End If
            Next

            With ReportViewer
                ' ShowDialog blocks, so the status reset below runs only after the viewer closes.
                report.Compile()
                .ReportFile = report
                .ShowDialog(AbstractPlusMDI)
            End With

            .ProgressBar.Visible = False
            .ProgressBar.Style = ProgressBarStyle.Continuous
            .Cursor = Cursors.Default
            .tsStatus.Text = "Report Generation Complete ..."
        End With

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        RefreshMDI()
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, CStr(145))
    End Sub

    Private Sub RunCustomAuditReport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Frees the form after closing and hands focus back to the MDI parent.
        MyBase.Dispose()
        AbstractPlusMDI.Focus()
    End Sub

    Private Sub RunCustomAuditReport_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ResetAuditValues()
    End Sub

    Private Sub RunCustomAuditReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Len minus 10 keeps the front: a 14-character name keeps 4. Names shorter than ten
        ' characters give a negative length, and Mid throws.
        lblMessage.Text = My.Resources.RunCustomAuditReportLabel + Mid(sFilename2, 1, Len(sFilename2) - 10)
        'TNM-5
        cboDBName.Items.Clear()

        Dim sFile As String

        Dim Files As System.IO.FileInfo()
        Dim FilesComments As System.IO.FileInfo
        Dim f As Integer
        Dim oDBSelect As String

        ' An empty audit type lists every .mdb file, and any unrecognised type falls through to
        ' the _RECODE pattern.
        If g_sAuditType = String.Empty Then
            oDBSelect = "*.mdb"
        ElseIf g_sAuditType = My.Resources.AuditTypeCase Then
            oDBSelect = "*_CASEFIND.mdb"
        ElseIf g_sAuditType = My.Resources.AuditTypeReabstract Then
            oDBSelect = "*_REABSTRACT.mdb"
        Else
            oDBSelect = "*_RECODE.mdb"
        End If

        'g_AuditConnString has exclamatory at end needed when initially creating audits, but not wanted here
        Dim d As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(objAppConfig.AuditDatabasePath + "\")

        Files = d.GetFiles(oDBSelect)
        With cboDBName

            For Each FilesComments In Files
                ' InStr is 1-based, so "A_RECODE.mdb" gives 9 and Mid keeps "A_RECODE".
                f = InStr(FilesComments.Name, ".mdb")
                sFile = Mid(FilesComments.Name, 1, f - 1)
                .Items.Add(sFile)
            Next
            ' This skips the label's first seven characters. FindString returns -1 when nothing
            ' matches, leaving no selection.
            .SelectedIndex = .FindString(Mid(AbstractPlusMDI.lblAuditDBName.Text, 8))
            .Refresh()
        End With
    End Sub

End Class
