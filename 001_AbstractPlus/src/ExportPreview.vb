' Shows the abstracts that match a filter and sort order set by the caller, and lets the user
' confirm or cancel the export. strWhere and strSortCol should be set before the form loads,
' because Load fills the grid from them and Print builds its report SQL from them. OK sets bExport
' before closing. Cancel disables the Export and Preview buttons on ExportNAACCRFile instead.
' Sorting the grid copies the chosen column and direction back into ExportNAACCRFile.strSortCol.
Imports System.Text

Public Class ExportPreview
    ''' <summary>
    ''' Stays False unless OK is clicked, so closing by Cancel or the window leaves the export
    ''' unconfirmed.
    ''' </summary>
    Private _bExport As Boolean ' If the user has clicked the Export button we will set this to true
    Private _strWhere As String
    ''' <summary>
    ''' The default order is by reporting hospital, then accession number, then sequence number.
    ''' </summary>
    Private _strSortCol As String = "RepHosp, AccNumHosp, SeqNumHosp"

    Public Property strWhere() As String
        Get
            Return _strWhere
        End Get
        Set(ByVal Value As String)
            _strWhere = Value
        End Set
    End Property
    Public Property strSortCol() As String
        Get
            Return _strSortCol
        End Get
        Set(ByVal Value As String)
            _strSortCol = Value
        End Set
    End Property

    Public Property bExport() As Boolean
        Get
            Return _bExport
        End Get
        Set(ByVal Value As Boolean)
            _bExport = Value
        End Set
    End Property

    ' Main button when clicked will export all records
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        bExport = True
        Me.Close()
    End Sub

    ' close up form
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancelling makes the user run the selection again before Export or Preview can be used.
        ExportNAACCRFile.btnExport.Enabled = False
        ExportNAACCRFile.btnPreview.Enabled = False
        AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelReady
        Me.Close()
    End Sub

#Region "Create Report SQL Statement"
    Private Sub bntPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntPrint.Click
        Dim strSB As New Text.StringBuilder
        Dim strSelect As String
        Dim strDateFormat As String

        With strSB
            ' Access builds date columns with Mid and other databases with SubString. The helper
            ' formats the same three date columns either way.
            If GlobalVariables.objApp.DBType = My.Resources.DBTypeAccess Then
                strSelect = "SELECT Abstracts.AbsRefID, Abstractor, RepHosp, AccNumHosp, SeqNumHosp, NameX, DateOffLoaded, "
                strDateFormat = General.FormatDatesWithinSQLforReports("DxDate", "Mid", "")
                strSelect &= strDateFormat & ", "
                strDateFormat = General.FormatDatesWithinSQLforReports("Date1stCont", "Mid", "")
                strSelect &= strDateFormat & ", "
                strDateFormat = General.FormatDatesWithinSQLforReports("DtCaseComp", "Mid", "")
                strSelect &= strDateFormat & " "
            Else
                strSelect = "SELECT Abstracts.AbsRefID, Abstractor, RepHosp, AccNumHosp, SeqNumHosp, NameX, DateOffLoaded, "
                strDateFormat = General.FormatDatesWithinSQLforReports("DxDate", "SubString", "")
                strSelect &= strDateFormat & ", "
                strDateFormat = General.FormatDatesWithinSQLforReports("Date1stCont", "SubString", "")
                strSelect &= strDateFormat & ", "
                strDateFormat = General.FormatDatesWithinSQLforReports("DtCaseComp", "SubString", "")
                strSelect &= strDateFormat & " "
            End If

            ' A filter that refers to Abstracts_2 needs that table in the FROM list, or the query
            ' could not resolve it.
            If strWhere.IndexOf("Abstracts_2") >= 0 Then
                strSelect &= "FROM Abstracts, Abstracts_2"
            Else
                strSelect &= "FROM Abstracts"
            End If

            .Append(strSelect)
            ' Each clause is added only when its text is non-empty. For example, a filter of
            ' Abstractor = 'X' with the default sort gives "... FROM Abstracts WHERE Abstractor =
            ' 'X' ORDER BY RepHosp, AccNumHosp, SeqNumHosp". When both are empty, only the SELECT
            ' and FROM are kept.
            If (Not String.IsNullOrEmpty(strSortCol) And Not String.IsNullOrEmpty(strWhere)) Then
                .Append(" WHERE ").Append(strWhere).Append(" ORDER BY ").Append(strSortCol)
            ElseIf (Not String.IsNullOrEmpty(strSortCol) And String.IsNullOrEmpty(strWhere)) Then
                .Append(" ORDER BY ").Append(strSortCol)
            ElseIf (Not String.IsNullOrEmpty(strWhere) And String.IsNullOrEmpty(strSortCol)) Then
                .Append(" WHERE ").Append(strWhere)
            End If
        End With

        ' The shared report generator receives the same SQL to run and to display, with auditing
        ' off and the template path built from the configured report folder.
        With GlobalVariables.g_ReportsGenerator
            .bDBAudit = False
            .strReportName = String.Format("{0}\{1}", GlobalVariables.objAppConfig.ReportTempaltePath, My.Resources.ReportExportPreviewReport)
            .strFullReportName = My.Resources.ReportExportPreviewReport
            .strSQL = strSB.ToString()
            .strDisplaySQL = strSB.ToString()
            .ConfigureReports()
        End With
    End Sub
#End Region

    ' Dispose of this form when exiting
    Private Sub ExportPreview_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' After disposing, focus goes back to the export form that opened this preview.
        Dispose()
        ExportNAACCRFile.Focus()
    End Sub

    ' Load the Grid
    Private Sub ExportPreview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With tbExport
            ' The grid uses the same filter and sort as the printed report, so the preview and the
            ' print list rows in one order.
            .DataSource = GlobalVariables.objDBManager.GetAbstractsForExportPreview(strWhere, String.Empty, strSortCol, False)
            .Focus()
        End With
    End Sub

    ' If user tries to sort, update the sort variable in the main ExportNAACCRFile form
    Private Sub tbExport_Sorted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbExport.Sorted
        With ExportNAACCRFile
            ' The sort is written to ExportNAACCRFile, not to this form's strSortCol. Sorting a
            ' column bound to NameX in descending order sets it to "NAMEX DESC".
            .strSortCol = tbExport.SortedColumn.DataPropertyName.ToUpper
            If tbExport.SortOrder = System.Windows.Forms.SortOrder.Ascending Then
                .strSortCol += " ASC"
            Else
                .strSortCol += " DESC"
            End If
        End With
    End Sub

    ' Display the help information
    Private Sub btnHelp_Click(sender As System.Object, e As EventArgs) Handles btnHelp.Click
        System.Windows.Forms.Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "211")
    End Sub

    Private Sub tbExport_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tbExport.CellContentClick

    End Sub
End Class
