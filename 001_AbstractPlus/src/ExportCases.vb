Imports AbstractPlus.GlobalVariables

''' <summary>
''' Dialog that loads unreported, unmatched cases from a chosen case-finding audit database and
''' writes them as fixed-width records laid out by the field dictionary.
''' </summary>
Public Class ExportCases

    'Variables used for reading from the dictionary to identify Abstract fields
    Dim objDT As DataTable
    Dim objAbstract As DataTable
    Dim objRow As DataRow
    Dim strFields() As String
    Dim strAuditFields() As String

    Dim strWhere As String

    Private WithEvents document As New Drawing.Printing.PrintDocument

    Dim dtAbsID As DataTable
    Dim sAbsRefIDs As String
    ''' <summary>
    ''' Loads the cases and fills objAbstract and objDT, which btnExport_Click reads, so Export must
    ''' stay disabled until this has run.
    ''' </summary>
    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        Dim dr As DataRow
        Dim iRecordCount As Integer = 0

        With AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelExportCases
            .ProgressBar.Visible = True
            .ProgressBar.Value = 0

            My.Application.DoEvents()

            'This should never happen but - just in case.
            If dbConnection.Audit.State = ConnectionState.Open Then
                dbConnection.Audit.Close()
                .lblAuditDBName.Visible = False
            End If

            If cboDBName.SelectedIndex = -1 Then
                MessageBox.Show(My.Resources.OpenAuditDBMsg, My.Resources.OpenAuditDBTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                .ProgressBar.Visible = False
                .Cursor = Cursors.Default
                Exit Sub
            End If

            ' The list holds names without the extension, so ".mdb" is added back here.
            g_strAuditDBName = cboDBName.SelectedItem 'This is to display the audit db name, without having to open it. Once the user clicks on an abstract, we will actually open the audit db and change the caption.
            g_strAuditDBNameFull = g_strAuditDBName & ".mdb"
            objDatamanager.OpenDatabaseConnection(PickedAuditConnString())

            With objDBManager
                'CaseFound = 2 indicates not a match - never matched, unmatched, double-unmatched, 3 indicates unaudited
                sAbsRefIDs = String.Empty
                dtAbsID = objDBManager.ReadAbstractsForExport("CaseFound = 2 AND CountAsNotReported = 1", "")
                objAbstract = .GetExtractDictionary(objApp.DictionaryTable)
                objDT = .GetCaseDictionary(objApp.DictionaryTable)

                For Each dr In dtAbsID.Rows
                    ' Builds a list with a leading separator, e.g. ", 12, 15"; the leading ", " is
                    ' removed once the loop ends.
                    sAbsRefIDs = $"{sAbsRefIDs}, {dr("AbsRefID")}"
                    objRow = objAbstract.NewRow()
                    objDBManager.GetAbstractForExport(CLng(dr("AbsRefID")), objRow, objDT)
                    objAbstract.Rows.Add(objRow)

                    iRecordCount += 1
                    ' Percent of rows done, e.g. the 3rd of 4 rows gives 75.
                    AbstractPlusMDI.ProgressBar.Value = CInt((iRecordCount / dtAbsID.Rows.Count) * 100)
                    My.Application.DoEvents()
                Next
            End With

            If sAbsRefIDs.Length > 0 Then
                ' Substring(2) drops the leading ", ", giving "12, 15"; the check skips it when no
                ' rows were read.
                sAbsRefIDs = sAbsRefIDs.Substring(2)
            End If
            Select Case dtAbsID.Rows.Count
                Case 0
                    lblMessage.Text = My.Resources.NoAbstractsSelected
                    .tsStatus.Text = My.Resources.NoAbstractsSelected
                    btnExport.Enabled = False
                Case 1
                    lblMessage.Text = My.Resources.OneAbstractSelected
                    .tsStatus.Text = My.Resources.OneAbstractSelected
                    btnExport.Enabled = True
                Case Is > 1
                    lblMessage.Text = $"{dtAbsID.Rows.Count} {My.Resources.AbstractsSelected}"
                    .tsStatus.Text = $"{dtAbsID.Rows.Count} {My.Resources.AbstractsSelected}"
                    btnExport.Enabled = True
            End Select

            .ProgressBar.Value = 0
            .ProgressBar.Visible = False
            .Cursor = Cursors.Default
        End With
    End Sub
#Region "Export EDITS CASE Extract File Section"


    ''' <summary>
    ''' Writes one line per loaded case, each built from a blank buffer of RecordLength characters
    ''' with every field placed at its dictionary position.
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Dim dr As DataRow
        Dim objWriter As IO.TextWriter
        Dim strBuffer As String = String.Empty
        Dim arr() As Char = Space(objApp.RecordLength)
        Dim strFieldvalue As String = String.Empty
        Dim objSFD As New SaveFileDialog
        Dim strMessage As String = String.Empty
        Dim iField As Integer
        Dim i As Integer
        Dim objAuditorLogin As AuditorLogIn = AuditorLogIn

        'This is a new global variable that equals False unless the user enters their password
        'on the opening screen.
        If (objApp.ExportPswProtect = 0) Then  'Get the permissions for the menu item using the assign permissions screen.
            ' The login dialog is shown only when export is protected and no password was entered
            ' yet; export goes on only if a flag is set once it closes.
            If g_bAuditorPass = False And g_bAdminPass = False Then
                'Check if User is an Admin
                With objAuditorLogin
                    .ShowDialog(Me)
                    .Close()
                End With
                If g_bAuditorPass = False And g_bAdminPass = False Then
                    Return
                End If
            End If
        End If

        objAuditorLogin = Nothing

        With AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelExportCases2
            My.Application.DoEvents()

            Dim iIegalVal As Integer = 0 'Zero out the counter for number of illegal values

            'Display the File Dialog and get the full path name to the file where
            'data will be written.
            objSFD.CheckPathExists = True
            objSFD.InitialDirectory = objAppConfig.ExportPath
            objSFD.Filter = My.Resources.DelimitedFilter
            ' FilterIndex is 1-based, so this picks the second entry of the filter.
            objSFD.FilterIndex = 2
            objSFD.RestoreDirectory = False


            If objSFD.ShowDialog() = DialogResult.OK Then
                objWriter = New IO.StreamWriter(objSFD.FileName)
                Try
                If objWriter IsNot Nothing Then 'Proceed only if File Writer was created.
                    'This is the code for writing the output data for extract file.
                    For i = 0 To (objAbstract.Rows.Count - 1)
                        ' iField tracks the position of dr in objDT, so objDT.Rows(iField) is the
                        ' same row as dr; it must be reset to 0 after each record.
                        For Each dr In objDT.Rows
                            strFieldvalue = objAbstract.Rows(i).Item(dr("FieldName")).ToString

                            'Right-justify the entry if need be
                            If Not IsDBNull(objDT.Rows(iField)("FieldJustify")) Then
                                If objDT.Rows(iField).Item("FieldJustify") = "R" Then
                                    ' Pads with spaces to the field length, e.g. length 5 and "42"
                                    ' gives "   42".
                                    strFieldvalue = Space(CInt(objDT.Rows(iField).Item("FieldLength") - strFieldvalue.Trim.Length)) &
                                        strFieldvalue.Trim
                                End If
                                If objDT.Rows(iField).Item("FieldJustify") = "Y" Then
                                    ' RepHosp and RegistryID are zero-filled only when they have a
                                    ' value, so a blank one stays blank, while other "Y" fields
                                    ' become all zeros, e.g. length 4 gives "0000".
                                    If (objDT.Rows(iField).Item("FieldName") = "RepHosp") Or (objDT.Rows(iField).Item("FieldName") = "RegistryID") Then
                                        If strFieldvalue.Trim.Length > 0 Then
                                            ' Zero-fills on the left, e.g. length 4 and "7" gives
                                            ' "0007".
                                            strFieldvalue = StrDup(CInt(objDT.Rows(iField).Item("FieldLength") - strFieldvalue.Trim.Length), "0") &
                                                strFieldvalue.Trim
                                        End If
                                    Else
                                        strFieldvalue = StrDup(CInt(objDT.Rows(iField).Item("FieldLength") - strFieldvalue.Trim.Length), "0") &
                                            strFieldvalue.Trim
                                    End If
                                End If
                            End If 'IsDBNull(objDT.Rows(iField))

                            If Not String.IsNullOrEmpty(strFieldvalue) Then
                                ' FieldStart is 1-based, so a field starting at 10 goes to array
                                ' index 9; an empty value leaves the buffer's spaces in place.
                                strFieldvalue.CopyTo(0, arr, (objDT.Rows(iField).Item("FieldStart") - 1), strFieldvalue.Length)
                            End If

                            iField += 1
                        Next dr

                        strBuffer = New String(arr)

                        objWriter.WriteLine(strBuffer)

                        ' A fresh blank buffer stops the previous record's values showing through
                        ' in fields left empty.
                        arr = Space(objApp.RecordLength)
                        strBuffer = String.Empty
                        iField = 0

                        ' Uses i before it moves on, so the bar reaches (n-1)/n rather than 100 on
                        ' the last record.
                        AbstractPlusMDI.ProgressBar.Value = CInt((i / objAbstract.Rows.Count) * 100)
                        My.Application.DoEvents()
                    Next i

                End If
                Finally
                    objWriter.Close()
                End Try

                With AbstractPlusMDI
                    .ProgressBar.Value = 0
                    .ProgressBar.Visible = False
                    .tsStatus.Text = My.Resources.StatusLabelExportAuditDone
                    .Cursor = Cursors.Default
                End With

                lblMessage.Text = My.Resources.StatusLabelExportAuditDone

            Else
                .Cursor = Cursors.Default
            End If 'Dialog.OK
        End With 'AbstractPlusMDI
    End Sub

#End Region

#Region "Form Controls"

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Main.RefreshMDI()
        Me.Close()

    End Sub

#End Region

#Region "Help Button"
    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "78")

    End Sub
#End Region

    Private Sub ExportCases_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Disposing here releases the form as soon as it has closed.
        Me.Dispose()
        AbstractPlusMDI.Focus()
    End Sub

    Private Sub ExportCases_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Undoes the menu and toolbar lock set on load, and runs on every close, including the
        ' Close button.
        Main.ResetAuditValues()
        Main.EnableMDIToolbar()
        Main.EnableMDIMenu()
        Main.RefreshMDI()
    End Sub

#Region "Form Load and Form Closing Events"
    Private Sub ExportNAACCRFile_Load(sender As Object, e As EventArgs) Handles Me.Load
        Main.DisableMDIMenu()
        Main.DisableMDIToolbar()

        Dim dirAudit As New IO.DirectoryInfo(objAppConfig.AuditDatabasePath & "\")
        Dim filesAudit() As IO.FileInfo
        Dim strDBName As String = String.Empty
        Dim iIndex As Integer

        ' Only case-finding audit databases are listed; names containing "Temp" are then skipped
        ' (case-sensitive).
        filesAudit = dirAudit.GetFiles("*_CASEFIND.mdb")
        With cboDBName
            .Items.Clear()

            For Each file In filesAudit
                iIndex = file.Name.IndexOf(".mdb", StringComparison.OrdinalIgnoreCase)
                If iIndex >= 0 Then
                    strDBName = file.Name.Substring(0, iIndex)
                Else
                    strDBName = file.Name
                End If

                If strDBName.IndexOf("Temp") < 0 Then .Items.Add(strDBName)
            Next

            'Check if we have the audit db name in the status bar at the bottom of the main menu.
            'We take off the first 8 characters of the name before we can use it.
            'We do this in case we have just completed an audit. It will be nice to have that value
            'already in the audit db name combo box, so the user does not have to select it again.
            If (Not String.IsNullOrEmpty(AbstractPlusMDI.lblAuditDBName.Text)) And
                        (AbstractPlusMDI.lblAuditDBName.Text.Length > 8) Then
                ' The label text carries an 8-character prefix before the name; FindString matches
                ' by prefix and gives -1 when no name matches, leaving nothing selected.
                .SelectedIndex = .FindString(AbstractPlusMDI.lblAuditDBName.Text.Substring(8))
            Else
                .SelectedIndex = -1
            End If

            .Refresh()

            ' Export stays off until Select has loaded cases.
            btnExport.Enabled = False
        End With

    End Sub
#End Region

End Class
