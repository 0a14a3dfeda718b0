' Wires the help and continue buttons at the foot of each tab on the display-type management form.
' Each help button opens a fixed topic id from the help file that the shared context-sensitive
' help provider points to. Each continue button first saves pending edits through btnSave_Click
' when bchanges is set. It then moves tabManageDT to the next tab only if bchanges is clear
' afterwards, so the tabs run DT, DFields, CFields, EOptions, IndvEdits, EConfig.
Imports AbstractPlus.InterOp
Imports AbstractPlus.TumorMarker.XMLAbstract
Imports AbstractPlus.Entities
Imports nconv21
Imports AbstractPlus.Helper.EditExceptionHelper
Imports System.Data.OleDb
Imports AbstractPlus.BLL
Imports AbstractPlus.DAL
Imports AbstractPlus.Base
Imports AbstractPlus.Base.DataLanguage
Imports AbstractPlus.Helper
Imports AbstractPlus.Facade
Imports AbstractPlus.XMLAbstract
Imports AbstractPlus.TumorMarker
Imports AbstractPlus.Base.TumorMarker
Imports AbstractPlus.Base.Commun

Partial Public Class ManageDisplayTypes
    Inherits System.Windows.Forms.Form

    Public WithEvents HelpProvider As System.Windows.Forms.HelpProvider

#Region " Temporary declarations"

#End Region

#Region " Tab Buttons Help & Complete "

    ''' <summary>
    ''' Help.ShowHelp with HelpNavigator.TopicId treats the last argument as a topic id inside the
    ''' file named by HelpNamespace; the other help buttons differ only in that id.
    ''' </summary>
    Private Sub btnHelpDT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpDT.Click
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "181")
    End Sub

    Private Sub btnHelpDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpDF.Click
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "156")
    End Sub

    Private Sub btnHelpCF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpCF.Click
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "158")
    End Sub

    Private Sub btnHelpEC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpEC.Click
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "164")
    End Sub

    Private Sub btnHelpEO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpEO.Click
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "160")
    End Sub

    Private Sub btnHelpIE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpIE.Click
        Help.ShowHelp(Me, GlobalVariables.g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "162")
    End Sub

    ''' <summary>
    ''' The two checks are separate rather than an If/Else, because bchanges is read again after the
    ''' save: if btnSave_Click leaves it set, the user stays on the current tab with the unsaved
    ''' edits instead of moving on.
    ''' </summary>
    Private Sub btnContinueDT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinueDT.Click
        If Me.bchanges Then Me.btnSave_Click(sender, e)
        If Not Me.bchanges Then Me.tabManageDT.SelectedTab = Me.TabDFields
    End Sub

    Private Sub btnContinueDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinueDF.Click
        If Me.bchanges Then Me.btnSave_Click(sender, e)
        If Not Me.bchanges Then Me.tabManageDT.SelectedTab = Me.TabCFields
    End Sub

    Private Sub btnContinueCF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinueCF.Click
        If Me.bchanges Then Me.btnSave_Click(sender, e)
        If Not Me.bchanges Then Me.tabManageDT.SelectedTab = Me.TabEOptions
    End Sub

    Private Sub btnContinueEO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinueEO.Click
        If Me.bchanges Then Me.btnSave_Click(sender, e)
        If Not Me.bchanges Then Me.tabManageDT.SelectedTab = Me.TabIndvEdits
    End Sub

    ''' <summary>
    ''' Final step of the chain, which moves from the individual edits tab to TabEConfig under the
    ''' same save-then-recheck rule as the other continue buttons.
    ''' </summary>
    Private Sub btnContinueIE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinueIE.Click
        If Me.bchanges Then Me.btnSave_Click(sender, e)
        If Not Me.bchanges Then Me.tabManageDT.SelectedTab = Me.TabEConfig
    End Sub

#End Region

End Class
