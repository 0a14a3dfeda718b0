Public Class RunEdits

    'Member Variables
    Private strMsg As String
    ''' <summary>
    ''' These counts are fields and are reset at the start of each run of the method on the same
    ''' form.
    ''' </summary>
    Private iCount As Integer
    Private iComplete As Integer
    Private iIncomplete As Integer
    Private bSetup As Boolean

    Private Sub RunEdits_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        'Set display type as Standard
        g_lDisplayType = 1
        g_lDisplayID = objDisplayHandler.GetDefaultDisplayID(1)

        'Refresh MDI to reset selected record variables
        RefreshMDI()

        MyBase.Dispose()

        'If the main window is parsing while we deal with this dialog, causes DB locking errors
        AbstractPlusMDI.Focus()
    End Sub

    Private Sub RunEdits_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        EnableMDIToolbar()
        EnableMDIMenu()
    End Sub

    Private Sub RunEdits_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i As Integer
        Dim lstItem As ListItem
        Dim lstNames As List(Of String)

        ' Stops SelectedIndexChanged from reloading the edit set configuration while the list is
        ' filled and the current name is preselected.
        bSetup = True

        Me.Visible = True

        'Disabling MDIMenu and MDIToolbar
        DisableMDIMenu()
        DisableMDIToolbar()

        'Load Edit Set Names
        lstNames = objEditHelper.GetEditsetNamesList

        'Populate the Combobox
        With cboName
            .Items.Clear()
            For i = 0 To lstNames.Count - 1
                lstItem = New ListItem
                lstItem.Text = lstNames.Item(i)
                lstItem.Value = lstNames.Item(i)
                .Items.Add(lstItem)
            Next i
            ' Sorting comes before FindString so the index found matches the sorted order.
            ' FindString returns -1 when no name matches, which leaves nothing selected.
            .Sorted = True
            .SelectedIndex = .FindString(objEdset.Name)

            My.Application.DoEvents()
            bSetup = False

            ' get response from confirmation dialog
            If System.Windows.Forms.MessageBox.Show(My.Resources.BatchReCheckMsg, My.Resources.BatchReCheckMsgTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                'Activate the Run Button
                Me.btnRun.Enabled = True
            Else
                ' Closing from Load still raises FormClosing, which re-enables the menu and
                ' toolbar disabled above.
                Close()
            End If
        End With

    End Sub

    ''' <summary>
    ''' With bQuiet, no confirmation or summary box is shown and progress goes to the main window's
    ''' bar. An EDITS error still shows a message.
    ''' </summary>
    Public Sub RecheckAbstracts(Optional bQuiet As Boolean = False)
        Dim dtDict As DataTable
        Dim drDict As DataRow
        Dim iAbsRefID As Integer
        Dim strEdits As String
        Dim blankItem() As Char = Space(objApp.RecordLength)
        Dim sValue As String = String.Empty
        Dim iAbsStatus As Integer
        Dim dtAbstracts As DataTable
        Dim bMissingCriticals As Boolean
        Dim drAbs As DataRow
        Dim textBlock As String
        Dim iErrCount As Integer

        'Set Cursor to Wait Cursor
        With AbstractPlusMDI
            .Cursor = Cursors.WaitCursor
            .tsStatus.Text = My.Resources.StatusLabelBatchReCheck
            My.Application.DoEvents()
        End With

        'Get all abstracts that are not yet offloaded
        dtAbstracts = objDBManager.ReadAbstractsForExport(" DateOffLoaded IS NULL", "")
        ' Only the dialog mode stops on an empty result. In quiet mode the loop simply runs zero
        ' times and the form closes.
        If Not bQuiet Then
            If dtAbstracts.Rows.Count = 0 Then
                MessageBox.Show(My.Resources.NoUnExportedAbs, My.Resources.BatchReCheckMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If

        'Get the active dictionary
        dtDict = objNAACCRDict.GetDictionary(objApp.DictionaryTable, g_lDisplayID, dbConnection.Custom, False, True)

        iCount = 0
        iComplete = 0
        iIncomplete = 0

        For Each drAbs In dtAbstracts.Rows
            iCount += 1

            'Reinitialize the String that will hold the full text block and all of it's contents
            blankItem = Space(objApp.RecordLength)

            textBlock = String.Empty

            'Get the AbstractID of this pending abstract
            iAbsRefID = drAbs("AbsRefID")

            objDBManager.GetAbstractForEdits(iAbsRefID, dtDict)

            bMissingCriticals = False

            'Are any critical fields empty?
            General.CheckCriticalFields(dtDict)
            ' An array whose upper bound is 0 counts as no missing criticals, so only a bound of 1
            ' or more marks the abstract.
            If UBound(g_sMissingCritical) > 0 Then
                bMissingCriticals = True
            Else

                For Each drDict In dtDict.Rows
                    'assign variable so it can be tested for non-blank
                    sValue = drDict("FieldValue")

                    'Only update if there is an actual value to assign
                    If IsDBNull(drDict("FieldJustify")) = False Then
                        If drDict("FieldJustify") = "R" Then
                            ' Pads with spaces to FieldLength, so "12" in a 5-wide field becomes "
                            ' 12". The trimmed value must fit FieldLength, since Space rejects a
                            ' negative count.
                            sValue = Space(drDict("FieldLength") - sValue.Trim.Length) & sValue.Trim
                        End If
                        If drDict("FieldJustify") = "Y" Then

                            'Always right-justify these field values
                            If drDict("FieldName") = "RepHosp" Or drDict("FieldName") = "RegistryID" Then
                                If sValue.Trim.Length > 0 Then
                                    ' Blank RepHosp or RegistryID values stay blank rather than
                                    ' becoming all zeros; "123" in a 10-wide field becomes
                                    ' "0000000123".
                                    sValue = StrDup(CInt(drDict("FieldLength") - sValue.Trim.Length), "0") & sValue.Trim
                                End If

                            Else
                                ' Other "Y" fields are zero-filled even when blank, so an empty
                                ' field of length 3 becomes "000".
                                sValue = StrDup(CInt(drDict("FieldLength") - sValue.Trim.Length), "0") & sValue.Trim
                            End If

                        End If
                    End If

                    If String.IsNullOrEmpty(sValue) = False Then
                        ' FieldStart is 1-based, so a field starting at 1 lands at index 0. The
                        ' value must fit inside RecordLength. Values with no justify code are
                        ' copied untrimmed.
                        sValue.CopyTo(0, blankItem, drDict("FieldStart") - 1, sValue.Length)
                    End If
                Next

                'Put the item block into a string
                textBlock = New String(blankItem)

                'call EDITS
                strEdits = objEditHelper.RunEditsBatch(textBlock, colErrors, False)
                iErrCount = colErrors.Count

                If strEdits <> String.Empty Then
                    MessageBox.Show(strEdits, My.Resources.ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

                    ' Leaves the whole run here. Later abstracts are not checked, no summary is
                    ' shown and the form stays open.
                    Exit Sub

                End If
            End If

            iAbsStatus = objDBManager.GetAbstractStatus(iAbsRefID)

            'if the current status is incomplete but now has no edit errors or criticals, set complete
            If iAbsStatus = 0 And iErrCount = 0 And bMissingCriticals = False Then
                objDBManager.SaveAbstractStatus(iAbsRefID, 1)
                iComplete = iComplete + 1

                'if the current status is complete but now has edit errors or missing criticals, set incomplete
            ElseIf iAbsStatus = 1 And (iErrCount > 0 Or bMissingCriticals = True) Then
                objDBManager.SaveAbstractStatus(iAbsRefID, 0)
                iIncomplete = iIncomplete + 1

                'if the current status is incomplete held but now has no edit errors or criticals, set complete held
            ElseIf iAbsStatus = 2 And (iErrCount = 0 And bMissingCriticals = False) Then
                objDBManager.SaveAbstractStatus(iAbsRefID, 3)
                iComplete = iComplete + 1

                'if the current status is complete held but now has edit errors or missing criticals, set incomplete held
            ElseIf iAbsStatus = 3 And (iErrCount > 0 Or bMissingCriticals = True) Then
                objDBManager.SaveAbstractStatus(iAbsRefID, 2)
                iIncomplete = iIncomplete + 1

                'make sure complete cases are counted as complete as they don't currently change 
            ElseIf iAbsStatus = 1 And bMissingCriticals = False And iErrCount = 0 Then
                iComplete = iComplete + 1

                'make sure incomplete cases stay set that way and counted properly
            ElseIf iAbsStatus = 1 And bMissingCriticals = True Then
                objDBManager.SaveAbstractStatus(iAbsRefID, 0)
                iIncomplete = iIncomplete + 1

                'make sure complete held cases are counted as complete held as they don't currently change 
            ElseIf iAbsStatus = 3 And bMissingCriticals = False And iErrCount = 0 Then
                iComplete = iComplete + 1

                'make sure incomplete held cases stay set that way and counted properly
            ElseIf iAbsStatus = 3 And bMissingCriticals = True Then
                objDBManager.SaveAbstractStatus(iAbsRefID, 2)
                iIncomplete = iIncomplete + 1

            Else

                ' Catches incomplete abstracts that stay incomplete, and any other status value.
                ' All of them count as incomplete.
                iIncomplete = iIncomplete + 1

            End If
            'Clean vars for next pass
            bMissingCriticals = False

            My.Application.DoEvents()

            If bQuiet Then
                With AbstractPlusMDI
                    .ProgressBar.Visible = True
                    ' iCount / total * 100 is rounded to a whole number by the \ operator, so 2 of
                    ' 3 gives 66.67, which becomes 67. The last abstract gives 100.
                    .ProgressBar.Value = ((iCount / dtAbstracts.Rows.Count * 100) \ 1)
                End With

            Else
                ProgressBar1.Value = ((iCount / dtAbstracts.Rows.Count * 100) \ 1)
                lblProgress.Text = My.Resources.BatchReCheckProcessMsg & iCount & My.Resources.BatchReCheckProcessMsg2 & dtAbstracts.Rows.Count

            End If
            My.Application.DoEvents()

        Next

        If Not bQuiet Then
            Me.SendToBack()

            ' The incomplete count includes both held and unheld abstracts.
            MessageBox.Show(My.Resources.BatchReCheckComplete & vbLf & vbLf & iComplete & " " & My.Resources.BatchReCheckAbsComplete & vbLf & iIncomplete & " " & My.Resources.BatchReCheckAbsHeldComplete & vbLf & iCount & " " & My.Resources.BatchReCheckCompleteTotal, My.Resources.BatchReCheckMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        RefreshMDI()
        Close()

    End Sub

    Private Sub cboName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboName.SelectedIndexChanged
        Dim dtEditset As New DataTable
        Dim edPref As AbstractPlus.EDITS50Wrapper.EditsetPreference


        If Not bSetup Then
            'Set display type as Standard
            g_lDisplayType = 1
            g_lDisplayID = objDisplayHandler.GetDefaultDisplayID(1)

            'Obtain the edit set options for the default display
            dtEditset = objDisplayHandler.GetEditsetOptions(objDisplayHandler.GetDisplayName(g_lDisplayID), g_lDisplayType)

            'Obtain edit set preferences for this display
            edPref = objEditHelper.GetEditsetPreference(g_lDisplayID)

            'Assign edit set name
            objEdset.Name = cboName.Text
            If dtEditset.Rows.Count > 0 Then dtEditset.Rows(0).Item("EditSetName") = cboName.Text
            'Load configuration for this edit set
            objEditHelper.LoadConfiguration(objEdset, edPref, False)

        End If

    End Sub

    Private Sub btnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRun.Click

        RecheckAbstracts()

    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        Const nContextID As String = "177"

        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, nContextID)

    End Sub
End Class
