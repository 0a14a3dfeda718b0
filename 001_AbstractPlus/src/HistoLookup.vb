' Searches histology codes and writes the chosen code into the current abstract field.
' HistologyType decides whether the search text goes to the ICD-O-3 or the ICD-O-2 query of the
' database manager, and the returned table fills the grid. A double-click or Return in the grid,
' or Return in the search box, picks the current row. The first four characters of that row's
' first column go to the field named by GlobalVariables.g_strFieldName, and then the form closes.
Imports AbstractPlus.DAL
Imports AbstractPlus.Common


Public Class HistoLookup

    Private bSetup As Boolean


    Public ShowAll As Boolean
    Public HistologyType As String

    Private Sub HistoLookup_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

    End Sub

    Private Sub HistoLookup_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' ** This closing event prevents 
        ' ** any form instance from being closed 
        ' ** instead it will just be hidden 

        ' ** The hide code
        ' A modal lookup is hidden, not disposed, by its own close, which is let through (Mono
        ' enables the owner again only at a real close of the dialog).
        e.Cancel = Not Me.Modal
        ' For a modeless instance the close is cancelled and the form is only hidden, so the same
        ' instance can be shown again.
        Me.Hide()

    End Sub

    Private Sub HistoLookup_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try
            ' Columns fill the grid's width; when rows are already bound, the first column alone
            ' is then sized to its contents.
            dgLookup.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            If dgLookup.Rows.Count > 0 Then dgLookup.AutoResizeColumn(0, DataGridViewAutoSizeColumnMode.AllCells)

        Catch ex As Exception
            Throw ex

        Finally

        End Try

    End Sub


#Region " KeyDown Handling"

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click

        Try
            Dim dt As DataTable
            ' HistologyType must equal "ICDO3" or "ICDO2" here. Any other value shows a message
            ' and leaves the grid as it was.
            If HistologyType = "ICDO3" Then
                dt = GlobalVariables.objDBManager.GetHistTypeICDO3Keys(txtSearch.Text, False)
            ElseIf HistologyType = "ICDO2" Then
                dt = GlobalVariables.objDBManager.GetHistTypeICDO2Keys(txtSearch.Text)
            Else
                MsgBox("Invalid histology type")
                Exit Sub
            End If
            dgLookup.DataSource = dt

        Catch ex As Exception
            Throw ex

        Finally

        End Try

    End Sub

    Private Sub dgLookup_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgLookup.CellContentClick

    End Sub

    Private Sub dgLookup_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgLookup.CellDoubleClick
        Try
            ReturnSelection()

        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    Private Sub dgLookup_KeyDown(sender As Object, e As KeyEventArgs) Handles dgLookup.KeyDown
        Try
            If e.KeyCode = Keys.Return Then ReturnSelection()

        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    Private Sub dgLookup_RowPrePaint(sender As Object, e As DataGridViewRowPrePaintEventArgs) Handles dgLookup.RowPrePaint

        Try
            ' Each row's height is fitted to its contents just before the row is painted.
            dgLookup.AutoResizeRow(e.RowIndex)

        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    Private Sub ReturnSelection()
        Dim strValue As String = String.Empty
        Dim strChildValue As String = String.Empty

        Try
            ' With no rows, both values stay empty and an empty string is written to the
            ' field.
            If dgLookup.RowCount > 0 Then

                ' A DBNull cell becomes an empty string, so the field is written as empty rather
                ' than given a DBNull.
                strValue = String.Format("{0}", IIf((IsDBNull(dgLookup.CurrentRow.Cells(0).Value)), "", dgLookup.CurrentRow.Cells(0).Value))
                strChildValue = String.Format("{0}", IIf((IsDBNull(dgLookup.CurrentRow.Cells(1).Value)), "", dgLookup.CurrentRow.Cells(1).Value))
            End If
            If strValue <> String.Empty Then
                ' Only the first four characters are kept, so "8140/3" becomes "8140". A non-empty
                ' value shorter than four characters makes Substring throw.
                strValue = strValue.Substring(0, 4)
            End If
            Abstract.UpdateAbstractFieldData(strValue, GlobalVariables.g_strFieldName, True, False, "")


        Catch ex As Exception
            Throw ex

        Finally
            ' Close sits in Finally, so the form closes, or hides, even when the update throws.
            Me.Close()

        End Try

    End Sub

    Private Sub btnHemeDB_Click(sender As Object, e As EventArgs) Handles btnHemeDB.Click

        Try
            General.Load_SEER_Heme_DB()

        Catch ex As Exception
            Throw ex

        End Try
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click

        Try
            ' Opens topic "12" in the same help namespace that the context-sensitive help provider
            ' uses.
            Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "12")

        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    Private Sub txtSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSearch.KeyDown

        Try
            ' Down moves focus into the grid for keyboard choice. Return picks the grid's current
            ' row without moving there.
            If e.KeyCode = Keys.Down Then dgLookup.Focus()
            If e.KeyCode = Keys.Return Then ReturnSelection()

        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged

        Try
            Dim dt As DataTable
            ' Unlike the search button, any value other than "ICDO3", an unset one included, runs
            ' the ICD-O-2 query on each change of the text.
            If HistologyType = "ICDO3" Then
                dt = GlobalVariables.objDBManager.GetHistTypeICDO3Keys(txtSearch.Text, False)
            Else
                dt = GlobalVariables.objDBManager.GetHistTypeICDO2Keys(txtSearch.Text)
            End If

            dgLookup.DataSource = dt

        Catch ex As Exception
            Throw ex

        Finally

        End Try

    End Sub

#End Region

    Private Sub HistoLookup_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' The search box gets focus when the form is first shown, so typing starts a search at
        ' once.
        txtSearch.Focus()

    End Sub
End Class
