''' <summary>
''' Runs one of the program's reports: the template strReportName (a file in the report template
''' folder) is loaded, pointed at the current databases (or the open audit database when
''' bDBAudit and one is open), its first data source given strSQL (and its second
''' strDisplaySQL), its variables given the caption, headers, title and totals, and shown.
''' </summary>
Public Class ReportGenerator

    Public Property bDBAudit As Boolean
    ''' <summary>The template's full path.</summary>
    Public Property strReportName As String
    ''' <summary>The template's file name, used as the report title when the template has none.</summary>
    Public Property strFullReportName As String
    Public Property strSQL As String
    Public Property strDisplaySQL As String
    Public Property strHeader As String
    Public Property strHeader2 As String
    Public Property strCaption As String
    Public Property strReportTitle As String
    Public Property AbstractTotal As Long
    Public Property Percent As Double
    Public Property LogID As Integer

    Public Sub ConfigureReports()
        Dim report As New StiReport
        Dim sFile As String = strReportName
        Try
            If Not File.Exists(sFile) AndAlso File.Exists(sFile & ".mrt") Then sFile = sFile & ".mrt"
            report.Load(sFile)
            If report.ReportAlias Is Nothing OrElse report.ReportAlias = report.ReportName Then report.ReportAlias = strFullReportName

            ' With no audit database picked, the audit data are the registry's own (AbsPlus).
            If bDBAudit AndAlso Not String.IsNullOrEmpty(g_strAuditDBNameFull) Then
                For i As Integer = 0 To report.Dictionary.Databases.Count - 1
                    Dim db As StiOleDbDatabase = CType(report.Dictionary.Databases(i), StiOleDbDatabase)
                    If db.ConnectionString Is Nothing OrElse db.ConnectionString.IndexOf("Master.mdb", StringComparison.OrdinalIgnoreCase) < 0 Then
                        db.ConnectionString = String.Format("{0}\{1};Jet OLEDB:Database Password={2};", g_AuditConnString, g_strAuditDBNameFull, g_strPassword)
                    End If
                Next
            Else
                General.ConnectCurrentDBforCustomReport(report)
            End If

            If Not String.IsNullOrEmpty(strSQL) AndAlso report.Dictionary.DataSources.Count > 0 Then
                report.Dictionary.DataSources(0).SqlCommand = strSQL
            End If
            If Not String.IsNullOrEmpty(strDisplaySQL) AndAlso report.Dictionary.DataSources.Count > 1 Then
                report.Dictionary.DataSources(1).SqlCommand = strDisplaySQL
            End If

            With report.Dictionary
                .Item("Caption") = strCaption
                .Item("ReportTitle") = strReportTitle
                .Item("Header") = strHeader
                .Item("Header2") = strHeader2
                .Item("AbstractTotal") = AbstractTotal
                .Item("Percent") = Percent
                .Item("LogID") = LogID
            End With

            report.Compile()
            report.Render(False)
            report.Show()
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ReportGenerator.ConfigureReports", ex.Message, True)
            Throw
        End Try
    End Sub
End Class
