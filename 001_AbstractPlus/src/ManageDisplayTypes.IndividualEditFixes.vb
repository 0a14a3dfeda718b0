' Handles the individual-edit part of the form, where six check boxes pick how edits are treated
' and Apply copies those choices onto the selected grid rows. The three skip boxes and the
' no-skips box clear the boxes they conflict with when checked. Each of these four handlers sets
' bchanges only while bSetup is False, so values loaded during setup do not count as user changes.
' Apply refuses to run when none of the six boxes is checked. The file also opens a help topic and
' stores the auto-calculate setting as soon as its box changes.
Partial Public Class ManageDisplayTypes
    Inherits System.Windows.Forms.Form

    Delegate Sub SetColumnIndex(ByVal i As Integer)

    Private Sub chkSkipEmpty_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSkipEmpty.CheckedChanged
        If Not bSetup Then
            bchanges = True
        End If

        ' Skip-empty can stay checked together with skip-fail and suppress-warning; only EDIT,
        ' suppress-EDIT and no-skips are cleared. Clearing a skip box from code raises that box's
        ' own handler, which finds it unchecked and changes nothing beyond bchanges.
        If chkSkipEmpty.CheckState = CheckState.Checked Then
            chkEDIT.CheckState = CheckState.Unchecked
            chkSuppressEDIT.CheckState = CheckState.Unchecked
            chkNoSkips.CheckState = CheckState.Unchecked
        End If
    End Sub

    Private Sub chkSkipFail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSkipFail.CheckedChanged
        Try
            If Not bSetup Then
                bchanges = True
            End If

            ' Uses the same rule as skip-empty: it clears only EDIT, suppress-EDIT and no-skips,
            ' and leaves the other two skip boxes as they are.
            If chkSkipFail.CheckState = CheckState.Checked Then
                chkEDIT.CheckState = CheckState.Unchecked
                chkSuppressEDIT.CheckState = CheckState.Unchecked
                chkNoSkips.CheckState = CheckState.Unchecked
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.chkSkipFail_CheckedChanged", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub chkSupressWarning_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSupressWarning.CheckedChanged
        Try
            If Not bSetup Then
                bchanges = True
            End If

            If chkSupressWarning.CheckState = CheckState.Checked Then
                chkEDIT.CheckState = CheckState.Unchecked
                chkSuppressEDIT.CheckState = CheckState.Unchecked
                chkNoSkips.CheckState = CheckState.Unchecked
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.chkSupressWarning_CheckedChanged", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub chkNoSkips_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNoSkips.CheckedChanged
        Try
            If Not bSetup Then
                bchanges = True
            End If

            ' No-skips is the only box here that clears all five of the others. The skip handlers
            ' it triggers do nothing more, because their boxes are unchecked by then.
            If chkNoSkips.CheckState = CheckState.Checked Then
                chkEDIT.CheckState = CheckState.Unchecked
                chkSuppressEDIT.CheckState = CheckState.Unchecked
                chkSkipEmpty.CheckState = CheckState.Unchecked
                chkSkipFail.CheckState = CheckState.Unchecked
                chkSupressWarning.CheckState = CheckState.Unchecked
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.chkNoSkips_CheckedChanged", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Try
            Dim i As Integer

            ' The nested checks reach the error message only when all six boxes are unchecked. Any
            ' single checked box lets Apply go ahead.
            If chkEDIT.CheckState <> CheckState.Checked Then
                If chkSuppressEDIT.CheckState <> CheckState.Checked Then
                    If chkSkipEmpty.CheckState <> CheckState.Checked Then
                        If chkSkipFail.CheckState <> CheckState.Checked Then
                            If chkSupressWarning.CheckState <> CheckState.Checked Then
                                If chkNoSkips.CheckState <> CheckState.Checked Then
                                    MessageBox.Show(My.Resources.IndvEDITMessage, My.Resources.IndvEDITMessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            With Me.tblIndividualEDITS
                ' Only rows whose column-0 cell is selected are changed, and columns 1 to 6 take
                ' the six box states in the order checked above. For example, with skip-empty and
                ' skip-fail checked, columns 3 and 4 become True and the other four become False,
                ' replacing the row's earlier values.
                For i = 0 To .RowCount - 1
                    If .Item(0, i).Selected = True Then
                        .Item(1, i).Value = chkEDIT.Checked
                        .Item(2, i).Value = chkSuppressEDIT.Checked
                        .Item(3, i).Value = chkSkipEmpty.Checked
                        .Item(4, i).Value = chkSkipFail.Checked
                        .Item(5, i).Value = chkSupressWarning.Checked
                        .Item(6, i).Value = chkNoSkips.Checked
                    End If
                Next
            End With
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.btnApply_Click", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens help topic "117" from the shared help provider's namespace.
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "117")
    End Sub

    Private Sub chkAutoCalculateUponSave_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoCalculateUponSave.CheckedChanged
        Try
            ' The setting changes as soon as the box is toggled, independently of Apply and of
            ' bchanges.
            If chkAutoCalculateUponSave.Checked = True Then
                My.Settings.CSAutoCalculateUponSavingAbstracts = True
            Else
                My.Settings.CSAutoCalculateUponSavingAbstracts = False
            End If

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\ManageDisplayTypes.chkAutoCalculateUponSave_CheckedChanged", ex.Message, True)
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
