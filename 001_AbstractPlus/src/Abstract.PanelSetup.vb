Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports System.Math
Imports System.Reflection

Imports AbstractPlus.BLL
Imports AbstractPlus.Common
Imports AbstractPlus.DAL
Imports AbstractPlus.Entities
Imports AbstractPlus.EditHelper
Imports AbstractPlus.Utility
Imports AbstractPlus.XMLAbstract
Imports AbstractPlus.XMLExchangePlus
Imports AbstractPlus.EDITS50Wrapper
Imports System.Drawing

Imports AbstractPlus.Neoadjuvant
Imports AbstractPlus.TNM7
Imports AbstractPlus.TNM9
Imports AbstractPlus.Logger
Imports AbstractPlus.RPC_Forms

Partial Module Abstract

#Region "Panel Functions"
    Public Sub LoadPanel()
        Dim objDBConnection As New AbstractPlus.Common.DBConnection
        Try
            g_bClosing = False

            With AbstractPlusMain
                ' Each side panel is 15 pixels narrower than its split panel, so a 500-pixel
                ' panel gives 485. The split panels' widths are taken from the splitter, as the
                ' container is hidden here (Mono gives a hidden container's panels no width), and
                ' the side panels' heights from the container (under Mono a hidden container does
                ' not lay out its anchored panels, which kept the height of the larger window).
                .pnlAbstract.Width = .SplitContainer1.SplitterDistance - 15
                .pnlText.Width = .SplitContainer1.ClientSize.Width - .SplitContainer1.SplitterRectangle.Right - 15
                .pnlAbstract.Height = .SplitContainer1.ClientSize.Height - .pnlAbstract.Top - 6
                .pnlText.Height = .pnlAbstract.Height
                g_pnlMain = .pnlAbstract
                g_pnlAlternate = .pnlText
            End With

            ' Re-initializes first text cell to blank.
            g_strFirstTxtField = String.Empty

            With g_pnlMain
                RemoveHandler .Scroll, RefreshPanelOnScroll
                AddHandler .Scroll, RefreshPanelOnScroll

                ' Hidden while its controls are cleared and rebuilt.
                .Visible = False
                DisposeChildControls(g_pnlMain)
                .Controls.Clear()
                .Width = AbstractPlusMain.SplitContainer1.SplitterDistance - 15
                .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                .AutoScrollPosition = New Point(1, 1)
                .VerticalScroll.SmallChange = 20
            End With

            With g_pnlAlternate
                .Visible = False
                DisposeChildControls(g_pnlAlternate)
                .Controls.Clear()
                .Width = AbstractPlusMain.SplitContainer1.ClientSize.Width - AbstractPlusMain.SplitContainer1.SplitterRectangle.Right - 15
                .AutoScrollPosition = New Point(1, 1)
            End With

            ' CShort throws if g_lDisplayID is outside -32768 to 32767; that error is logged
            ' and passed on like any other.
            CreateSectionPanel(objLookupHandler.GetDistinctSections(CShort(g_lDisplayID)).Tables(0))

            ' Auto-scroll is turned on and the position reset again only after the section
            ' panels have been added.
            With g_pnlMain
                .AutoScroll = True
                .AutoScrollPosition = New Point(1, 1)
                .VerticalScroll.SmallChange = 20
            End With
        Catch ex As Exception
            ' Logged here, then passed to the caller.
            Logger.Log.Write("AbstractPlus\Abstract.CreateAbstractFields", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Disposes every control on the container, which also removes it, so a rebuilt screen
    ''' does not keep the old controls' handles and handlers.
    ''' </summary>
    Friend Sub DisposeChildControls(ByVal container As Control)
        Do While container.Controls.Count > 0
            container.Controls(0).Dispose()
        Loop
    End Sub
#End Region

End Module
