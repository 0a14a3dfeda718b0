' Menu handlers on the main MDI form launch audit reports, export cases and open the
' reported-tumors window. Each report handler passes sender, e and an audit type (case, reabstract
' or recode) to PrepAuditReport, and does its work only when that call returns True. Some handlers
' build an Access-style SQL query themselves (Mid, Switch), fill the shared g_ReportsGenerator
' object with template path, query, header and caption, and call ConfigureReports last. The others
' hand titles and headers from the resource strings to PrintAuditReports. All handlers but the
' pre-audit casefinding one catch exceptions and write them to Logger with the handler's name.
Imports System.Linq
Imports System.Windows.Forms

Imports AbstractPlus.Utility.StringEx

Imports AbstractPlus.My.Resources
Imports AbstractPlus.Common
Imports AbstractPlus.Common.ReportModel
Imports AbstractPlus.Common.Admin
Imports AbstractPlus.DAL
Imports AbstractPlus.Entities
Imports AbstractPlus.BLL


Partial Public Class AbstractPlusMDI
    Inherits System.Windows.Forms.Form

    '************************[ Auditor ]************************
    Private Sub mnuTumorsPre_Click(sender As Object, e As EventArgs) Handles mnuTumorsPre.Click
        ' Lists tumors with CaseFound = 2 and CountAsNotReported = 1 for the ReportTumorsPre
        ' template. The query is built before PrepAuditReport runs, so its text does not depend on
        ' anything that call sets.
        Try
            ' Mid splits SocSec into 3-2-4 pieces, so a nine-character value 123456789 prints as
            ' 123-45-6789. Switch turns the Sex and VitalStatus codes into words, and in Access
            ' SQL a code with no matching pair yields Null. The string ends in a comma because the
            ' two date expressions are appended after it.
            Dim SQL As String = "SELECT Namex, (Mid(SocSec, 1, 3) + '-' + Mid(SocSec, 4, 2) + '-' + Mid(SocSec, 6, 4)) as SocSec, MedRecNum, Switch(Sex = '1', 'Male',Sex = '2', 'Female', Sex = '3', 'Other (hermaphrodite)', Sex = '4', 'Transsexual', Sex = '9', 'Not Stated/Unknown') AS Sex, PSite, (HistTypeICDO3 + ' / ' + BehaviorICDO3) AS HistTypeICDO3, SeqNumHosp, Switch(VitalStatus = '1', 'Alive', VitalStatus = '0', 'Dead', VitalStatus = '', '') AS VitalStatus, CaseSource, AuditorComment, "
            Dim BirthSQL As String = General.FormatDatesWithinSQLforReports("BirthDate", "Mid", "")
            ' The date fragments are spliced into the select list. The birth date gets a trailing
            ' comma, and the diagnosis date, being last, gets only a space, so FROM follows a
            ' complete list.
            SQL += BirthSQL + ", "
            Dim DXSQL As String = General.FormatDatesWithinSQLforReports("DxDate", "Mid", "")
            SQL += DXSQL + " "
            SQL += "FROM Abstracts WHERE(CaseFound = 2 And CountAsNotReported = 1)"
            ' The generator's properties are set only when PrepAuditReport returns True; otherwise
            ' the click does nothing further.
            If PrepAuditReport(sender, e, AuditTypeCase) Then
                ' This handler leaves strHeader2 and strReportTitle untouched on the shared
                ' generator and sets only the properties below before ConfigureReports runs.
                With g_ReportsGenerator
                    .bDBAudit = True
                    ' The template path is the configured folder joined to the report file name
                    ' with a backslash, so folder D and name N give D\N.
                    .strReportName = String.Format("{0}\{1}", GlobalVariables.objAppConfig.ReportTempaltePath, ReportTumorsPre)
                    .strFullReportName = ReportTumorsPre
                    .strSQL = SQL
                    .strHeader = GlobalVariables.objApp.ReportState
                    ' The caption is the facility name read through the audit database connection.
                    .strCaption = objDBManager.GetFacilityForAuditPrinting(dbConnection.Audit)
                    .ConfigureReports()
                End With
            End If
        Catch ex As Exception
            ' Only the message is logged, and the exception is not rethrown, so a failed report
            ' leaves the form running.
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuTumorsPre_Click", ex.Message, True)
        End Try

    End Sub

    Private Sub mnuCasefindingPre_Click(sender As Object, e As EventArgs) Handles mnuCasefindingPre.Click
        If PrepAuditReport(sender, e, AuditTypeCase) Then
            ' This handler has no Try block, so an exception from PrepAuditReport or the report
            ' call goes to the caller instead of the log.
            PrintAuditReports.CreateCasefindingReport(ReportCaseFindingTitle, ReportCaseFindingHeader, False)
        End If
    End Sub

    Private Sub mnuTumorPost_Click(sender As Object, e As EventArgs) Handles mnuTumorPost.Click
        Try
            ' The query matches the pre-audit tumor report apart from the extra ReconcileComment
            ' column. The WHERE clause is the same, so both reports list the same rows.
            Dim SQL As String = "SELECT Namex, (Mid(SocSec, 1, 3) + '-' + Mid(SocSec, 4, 2) + '-' + Mid(SocSec, 6, 4)) as SocSec, MedRecNum, Switch(Sex = '1', 'Male', Sex = '2', 'Female', Sex = '3', 'Other (hermaphrodite)', Sex = '4', 'Transsexual', Sex = '9', 'Not Stated/Unknown') AS Sex, PSite, (HistTypeICDO3 + ' / ' + BehaviorICDO3) AS HistTypeICDO3, SeqNumHosp, Switch(VitalStatus = '1', 'Alive', VitalStatus = '0', 'Dead', VitalStatus = '', '') AS VitalStatus, CaseSource, AuditorComment, ReconcileComment, "
            Dim BirthSQL As String = General.FormatDatesWithinSQLforReports("BirthDate", "Mid", "")
            SQL += BirthSQL + ", "
            Dim DXSQL As String = General.FormatDatesWithinSQLforReports("DxDate", "Mid", "")
            SQL += DXSQL + " "
            ' The leading space doubles the one left after the date fragment, which SQL ignores.
            SQL += " FROM Abstracts WHERE (CaseFound = 2 AND CountAsNotReported = 1)"
            If PrepAuditReport(sender, e, AuditTypeCase) Then
                With g_ReportsGenerator
                    .bDBAudit = True
                    .strReportName = String.Format("{0}\{1}", GlobalVariables.objAppConfig.ReportTempaltePath, ReportTumorsPost)
                    .strFullReportName = ReportTumorsPost
                    .strSQL = SQL
                    .strHeader = GlobalVariables.objApp.ReportState
                    .strCaption = objDBManager.GetFacilityForAuditPrinting(dbConnection.Audit)
                    .ConfigureReports()
                End With
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuTumorPost_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub mnuCasefindingPost_Click(sender As Object, e As EventArgs) Handles mnuCasefindingPost.Click
        Try
            If PrepAuditReport(sender, e, AuditTypeCase) Then
                PrintAuditReports.CreateCasefindingReport(ReportCaseFindingPostTitle, ReportCaseFindingPostTitle, False)
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuCasefindingPost_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub mnuSourceGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSourceGraph.Click
        Try
            If PrepAuditReport(sender, e, AuditTypeCase) Then
                ' Passes an empty title and header with True as the third argument, whereas the
                ' casefinding menu items pass their resource title and header with False.
                PrintAuditReports.CreateCasefindingReport(String.Empty, String.Empty, True)
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuSourceGraph_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub mnuReabsPatientPre_Click(sender As Object, e As EventArgs) Handles mnuReabsPatientPre.Click
        Try
            If PrepAuditReport(sender, e, AuditTypeReabstract) Then
                ' The header is three resource lines joined with CRLF so they print on separate
                ' lines. The pre patient reports pass False as the third argument and the post
                ' ones pass True.
                PrintAuditReports.CreateAuditByPatientReport(ReportDataQualityPatientReabPreTitle, ReportDataQualityReabPreHeader + vbCrLf + ReportDataQualityPatientHeader2 + vbCrLf + ReportDataQualityPatientHeader3, False)
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuReabsPatientPre_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub mnuReabsResultsPre_Click(sender As Object, e As EventArgs) Handles mnuReabsResultsPre.Click
        Try
            If PrepAuditReport(sender, e, AuditTypeReabstract) Then
                ' The results and graph items call the same method with the same title and header.
                ' They differ only in the third argument: False here, True in the graph handler.
                PrintAuditReports.CreateAuditDataQualityReport(ReportDataQualityReabPreTitle, ReportDataQualityReabPreHeader, False)
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuReabsResultsPre_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub mnuReabsGraphPre_Click(sender As Object, e As EventArgs) Handles mnuReabsGraphPre.Click
        Try
            If PrepAuditReport(sender, e, AuditTypeReabstract) Then
                PrintAuditReports.CreateAuditDataQualityReport(ReportDataQualityReabPreTitle, ReportDataQualityReabPreHeader, True)
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuReabsGraphPre_Click", ex.Message, True)
        End Try

    End Sub

    Private Sub mnuReabsPatientPost_Click(sender As Object, e As EventArgs) Handles mnuReabsPatientPost.Click
        Try
            If PrepAuditReport(sender, e, AuditTypeReabstract) Then
                ' The post patient report passes True where the pre one passes False, and it
                ' builds its first header line from the post title resource.
                PrintAuditReports.CreateAuditByPatientReport(ReportDataQualityPatientReabPostTitle, ReportDataQualityReabPostTitle + vbCrLf + ReportDataQualityPatientHeader2 + vbCrLf + ReportDataQualityPatientHeader3, True)
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuReabsPatientPost_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub mnuReabsResultsPost_Click(sender As Object, e As EventArgs) Handles mnuReabsResultsPost.Click
        Try
            If PrepAuditReport(sender, e, AuditTypeReabstract) Then
                PrintAuditReports.CreateAuditDataQualityReport(ReportDataQualityReabPostTitle, ReportDataQualityReabPostHeader, False)
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuReabsResultsPost_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub mnuReabsGraphPost_Click(sender As Object, e As EventArgs) Handles mnuReabsGraphPost.Click
        Try
            If PrepAuditReport(sender, e, AuditTypeReabstract) Then
                PrintAuditReports.CreateAuditDataQualityReport(ReportDataQualityReabPostTitle, ReportDataQualityReabPostHeader, True)
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuReabsGraphPost_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub mnuReabsListing_Click(sender As Object, e As EventArgs) Handles mnuReabsListing.Click
        Try
            Dim SQL As String = "SELECT A.NameX, (Mid(A.SocSec, 1, 3) + '-' + Mid(A.SocSec, 4, 2) + '-' + Mid(A.SocSec, 6,4 )) as SocSec, A.MedRecNum, "
            ' Here the third argument names the output column (BirthDate, DxDate, Date1stCont),
            ' whereas the tumor reports pass an empty string.
            Dim BirthSQL As String = General.FormatDatesWithinSQLforReports("A.BirthDate", "Mid", "BirthDate")
            SQL += BirthSQL + ", "
            Dim DXSQL As String = General.FormatDatesWithinSQLforReports("A.DxDate", "Mid", "DxDate")
            SQL += DXSQL + ", "
            Dim Date1stCont As String = General.FormatDatesWithinSQLforReports("A.Date1stCont", "Mid", "Date1stCont")
            SQL += Date1stCont + " "
            ' Joins Abstracts to Audit on AbsRefID and keeps only audit rows whose Completed value
            ' is '1' or '3', sorted by name. An abstract with several matching Audit rows appears
            ' once per row.
            SQL += "FROM Abstracts A, Audit B WHERE A.AbsRefID = B.AbsRefID AND B.Completed IN ('1','3') ORDER BY A.NameX"
            If PrepAuditReport(sender, e, AuditTypeReabstract) Then
                With g_ReportsGenerator
                    .bDBAudit = True
                    .strReportName = String.Format("{0}\{1}", GlobalVariables.objAppConfig.ReportTempaltePath, ReportPatientListing)
                    .strFullReportName = ReportPatientListing
                    .strSQL = SQL
                    .strHeader = GlobalVariables.objApp.ReportState
                    ' Of the generator-based handlers, only the two listing handlers set
                    ' strHeader2 and strReportTitle. The two header resource lines are joined with
                    ' CRLF.
                    .strHeader2 = ReportPatientListingReabHeader + vbCrLf + ReportPatientListingReabHeader2
                    .strReportTitle = ReportPatientListingReabTitle
                    .strCaption = objDBManager.GetFacilityForAuditPrinting(dbConnection.Audit)
                    .ConfigureReports()
                End With
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuReabsListing_Click", ex.Message, True)
        End Try
    End Sub


    Private Sub mnuRecodePaitentPre_Click(sender As Object, e As EventArgs) Handles mnuRecodePaitentPre.Click
        Try
            ' Mirrors the reabstract patient report, with AuditTypeRecode passed to
            ' PrepAuditReport and recode resource text.
            If PrepAuditReport(sender, e, AuditTypeRecode) Then
                PrintAuditReports.CreateAuditByPatientReport(ReportDataQualityPatientRecodePreTitle, ReportDataQualityRecodePreHeader + vbCrLf + ReportDataQualityPatientHeader2 + vbCrLf + ReportDataQualityPatientHeader3, False)
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuRecodePaitentPre_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub mnuRecodePre_Click(sender As Object, e As EventArgs) Handles mnuRecodePre.Click
        Try
            If PrepAuditReport(sender, e, AuditTypeRecode) Then

                ' g_bCCRAudit picks the CCR-specific title and header resources; otherwise the
                ' standard recode ones are used.
                If GlobalVariables.g_bCCRAudit Then
                    PrintAuditReports.CreateAuditDataQualityReport(ReportDataQualityRecodeCCRPreTitle, ReportDataQualityRecodeCCRPreHeader, False)
                Else
                    PrintAuditReports.CreateAuditDataQualityReport(ReportDataQualityRecodePreTitle, ReportDataQualityRecodePreHeader, False)
                End If
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuRecodePre_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub mnuRecodeGraphPre_Click(sender As Object, e As EventArgs) Handles mnuRecodeGraphPre.Click
        Try
            If PrepAuditReport(sender, e, AuditTypeRecode) Then
                ' The CCR branch repeats the one in the results handler; only the third argument,
                ' True, differs.
                If GlobalVariables.g_bCCRAudit Then
                    PrintAuditReports.CreateAuditDataQualityReport(ReportDataQualityRecodeCCRPreTitle, ReportDataQualityRecodeCCRPreHeader, True)
                Else
                    PrintAuditReports.CreateAuditDataQualityReport(ReportDataQualityRecodePreTitle, ReportDataQualityRecodePreHeader, True)
                End If
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuRecodeGraphPre_Click", ex.Message, True)
        End Try
    End Sub


    '************************[ Re-Audit ]************************
    Private Sub mnuRecodePatientPost_Click(sender As Object, e As EventArgs) Handles mnuRecodePatientPost.Click
        Try
            If PrepAuditReport(sender, e, AuditTypeRecode) Then
                PrintAuditReports.CreateAuditByPatientReport(ReportDataQualityPatientRecodePostTitle, ReportDataQualityRecodePostTitle + vbCrLf + ReportDataQualityPatientHeader2 + vbCrLf + ReportDataQualityPatientHeader3, True)
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuRecodePatientPost_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub mnuRecodePost_Click(sender As Object, e As EventArgs) Handles mnuRecodePost.Click
        Try
            ' Post recode results follow the same CCR choice as the pre handlers, using the post
            ' title resources.
            If PrepAuditReport(sender, e, AuditTypeRecode) Then
                If GlobalVariables.g_bCCRAudit Then
                    PrintAuditReports.CreateAuditDataQualityReport(ReportDataQualityRecodeCCRPostTitle, ReportDataQualityRecodeCCRPostTitle, False)
                Else
                    PrintAuditReports.CreateAuditDataQualityReport(ReportDataQualityRecodePostTitle, ReportDataQualityRecodePostTitle, False)
                End If
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuRecodePost_Click", ex.Message, True)
        End Try


    End Sub

    Private Sub mnuRecodeGraphPost_Click(sender As Object, e As EventArgs) Handles mnuRecodeGraphPost.Click
        Try

            ' Same CCR choice as the post results handler, with True as the third argument.
            If PrepAuditReport(sender, e, AuditTypeRecode) Then
                If GlobalVariables.g_bCCRAudit Then
                    PrintAuditReports.CreateAuditDataQualityReport(ReportDataQualityRecodeCCRPostTitle, ReportDataQualityRecodeCCRPostTitle, True)
                Else
                    PrintAuditReports.CreateAuditDataQualityReport(ReportDataQualityRecodePostTitle, ReportDataQualityRecodePostTitle, True)
                End If
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuRecodeGraphPost_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub mnuRecodePatient_Click(sender As Object, e As EventArgs) Handles mnuRecodePatient.Click
        Try
            Dim SQL As String = "SELECT A.NameX, (Mid(A.SocSec, 1, 3) + '-' + Mid(A.SocSec, 4, 2) + '-' + Mid(A.SocSec, 6,4 )) as SocSec, A.MedRecNum, "
            Dim BirthSQL As String = General.FormatDatesWithinSQLforReports("A.BirthDate", "Mid", "BirthDate")
            SQL += BirthSQL + ", "
            Dim DXSQL As String = General.FormatDatesWithinSQLforReports("A.DxDate", "Mid", "DxDate")
            SQL += DXSQL + ", "
            Dim Date1stCont As String = General.FormatDatesWithinSQLforReports("A.Date1stCont", "Mid", "Date1stCont")
            SQL += Date1stCont + " "
            ' There is no filter on Completed, so every abstract with at least one Audit row is
            ' listed. As with any inner join, an abstract appears once per matching Audit row.
            SQL += "FROM Abstracts A, Audit B WHERE A.AbsRefID = B.AbsRefID ORDER BY A.NameX"

            If PrepAuditReport(sender, e, AuditTypeRecode) Then
                Dim report As ReportGenerator
                report = g_ReportsGenerator
                report.bDBAudit = True
                ' Uses the same ReportPatientListing template as the reabstract listing; only the
                ' query, headers, title and caption differ.
                report.strReportName = String.Format("{0}\{1}", GlobalVariables.objAppConfig.ReportTempaltePath, ReportPatientListing)
                report.strFullReportName = ReportPatientListing
                report.strSQL = SQL
                report.strHeader = GlobalVariables.objApp.ReportState
                ' For a CCR audit the caption comes from g_strCCRName instead of the facility
                ' lookup used by the other generator-based handlers.
                If GlobalVariables.g_bCCRAudit Then
                    report.strCaption = GlobalVariables.g_strCCRName
                Else
                    report.strCaption = objDBManager.GetFacilityForAuditPrinting(dbConnection.Audit)
                End If
                report.strHeader2 = ReportPatientListingRecodeHeader + vbCrLf + ReportPatientListingRecodeHeader2
                report.strReportTitle = ReportPatientListingRecodeTitle
                report.ConfigureReports()
                ' Clearing the local variable only drops this reference; g_ReportsGenerator still
                ' points to the same object.
                report = Nothing

            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuRecodePatient_Click", ex.Message, True)
        End Try
    End Sub

    '********** Exporting Cases
    Private Sub MnuExportCases_Click(sender As Object, e As EventArgs) Handles MnuExportCases.Click
        Try
            CheckForOpenAbstractWindow()
            ' If neither the admin nor the auditor flag is set, the auditor handler is invoked
            ' with the same sender and args.
            If Not g_bAdminPass AndAlso Not g_bAuditorPass Then
                mnuAuditor_Click(sender, e)
            End If
            ' The flags are tested again after that call, so the export form opens only when one
            ' of them is set afterward.
            If g_bAuditorPass = False And g_bAdminPass = False Then
                Exit Sub
            End If
            ' Show with Me as owner opens the export form modeless and owned by this MDI form, so
            ' the handler returns at once.
            ExportCases.Show(Me)
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.MnuExportCases_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub mnuDetailTumorsPre_Click(sender As Object, e As EventArgs) Handles mnuDetailTumorsPre.Click
        Try
            If PrepAuditReport(sender, e, AuditTypeCase) Then
                ' The pre and post tumor detail items differ only in the resource title passed.
                PrintAuditReports.CreateTumorsByPatientReport(ReportTumorDetailReportPre)
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuDetailTumorsPre_Click", ex.Message, True)
        End Try
    End Sub

    Private Sub mnuDetailTumorsPost_Click(sender As Object, e As EventArgs) Handles mnuDetailTumorsPost.Click
        Try
            If PrepAuditReport(sender, e, AuditTypeCase) Then
                PrintAuditReports.CreateTumorsByPatientReport(ReportTumorDetailReportPost)
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuDetailTumorsPost_Click", ex.Message, True)
        End Try
    End Sub
    Private Sub mnuReportedTumors_Click(sender As Object, e As EventArgs) Handles mnuReportedTumors.Click
        Try
            If PrepAuditReport(sender, e, AuditTypeCase) Then
                ' Once PrepAuditReport returns True for the case audit type, the reported-tumors
                ' window opens modeless and owned by this form.
                ReportedTumors.Show(Me)
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMDI.mnuReportedTumors_Click", ex.Message, True)
        End Try
    End Sub
End Class
