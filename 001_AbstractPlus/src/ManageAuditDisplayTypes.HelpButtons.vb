Partial Class ManageAuditDisplayTypes
    Inherits System.Windows.Forms.Form

    Private Sub btnHelpDT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpDT.Click
        ' HelpNavigator.TopicId makes ShowHelp read the string as a numeric topic identifier
        ' rather than a keyword or page name.
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "182")
    End Sub

    Private Sub btnHelpDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpDF.Click
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "155")
    End Sub

    Private Sub btnHelpCF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpCF.Click
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "157")
    End Sub

    Private Sub btnHelpEO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpEO.Click
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "159")
    End Sub

    Private Sub btnHelpIE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpIE.Click
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "161")
    End Sub

    Private Sub btnHelpEC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpEC.Click
        ' The Handles clause binds this handler to its button, so renaming the button without
        ' updating the clause stops compilation.
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "163")
    End Sub
End Class
