' Lets the user choose case sources for a tumor from a list. Before showing it, the caller sets
' strCasesource to a comma-separated list and sets strTumor. On load, the list box is filled from
' the CaseSource audit lookup, and entries matching the incoming names are preselected. OK,
' double-click or Enter rebuilds strCasesource from the selected items.
Imports AbstractPlus.GlobalVariables

Public Class SelectCaseSources

    Private _strTumor As String
    Property strTumor() As String
        Get
            Return _strTumor
        End Get
        Set(ByVal Value As String)
            _strTumor = Value
        End Set
    End Property
    Private _strCasesource As String
    Property strCasesource() As String
        Get
            Return _strCasesource
        End Get
        Set(ByVal value As String)
            _strCasesource = value
        End Set
    End Property

    Private Sub SelectCaseSources_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes the form once it is closed, then hands focus back to the main MDI window.
        MyBase.Dispose()
        AbstractPlusMDI.Focus()
    End Sub

    Private Sub SelectCaseSources_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dtCaseSources As DataTable = objLookupHandler.GetAuditLookups("CaseSource", dbConnection.AbsPlus, False)

        Dim row As DataRow
        Dim lst As ListItem
        Dim arrSources As Object
        Dim intCount, intIndex As Integer
        For Each row In dtCaseSources.Rows
            lst = New ListItem()
            lst.Text = CStr(row(My.Resources.ColumnHeaderLabelField))
            lst.Value = CStr(row(My.Resources.ColumnHeaderLabelField))
            Me.lstCaseSources.Items.Add(lst)
        Next row

        ' strCasesource must be set before Load runs, because calling Split on Nothing throws.
        arrSources = strCasesource.Split(","c)
        For intCount = 0 To UBound(arrSources)
            If arrSources(intCount) <> String.Empty Then
                ' Pieces are trimmed so that "A, B" written by btnOK_Click matches again.
                ' FindString picks the first item whose text starts with the piece, and a result
                ' of -1 leaves nothing selected.
                intIndex = Me.lstCaseSources.FindString(arrSources(intCount).ToString.Trim())
                If intIndex >= 0 Then Me.lstCaseSources.SetSelected(intIndex, True)
            End If
        Next

        Me.Text = My.Resources.CaseSourceTitle & strTumor

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Cleared first so that confirming with nothing selected returns an empty string.
        strCasesource = String.Empty

        If Me.lstCaseSources.SelectedItems.Count > 0 Then
            For Each lstItemSomething As ListItem In Me.lstCaseSources.SelectedItems
                If strCasesource = String.Empty Then
                    strCasesource = lstItemSomething.Text
                Else
                    ' With A then B selected, this builds "A, B".
                    strCasesource = String.Format("{0}, {1}", strCasesource, lstItemSomething.Text)
                End If
            Next
        End If

        Me.Close()
    End Sub

    Private Sub lstCaseSources_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstCaseSources.DoubleClick
        btnOK_Click(sender, e)
    End Sub

    Private Sub lstCaseSources_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lstCaseSources.KeyDown
        If e.KeyCode = Keys.Return Then btnOK_Click(sender, e)
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        System.Windows.Forms.Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "151")
    End Sub
End Class
