Imports System.Data.SqlClient
Imports System.Reflection
Imports AbstractPlus.Common
Imports AbstractPlus.Entities
Imports AbstractPlus.InterOp
Imports AbstractPlus.NAACCRLayout
Imports AbstractPlus.TNM7
Imports AbstractPlus.TNM9
Imports AbstractPlus.Utility
Imports AbstractPlus.XML
Imports XMLExchangePlus.Exchange
Imports AbstractPlus.BLL.Domain
Imports AbstractPlus.DAL.DAL
Imports Stimulsoft.Report


Partial Module Abstract

    Private Sub NextField()

    End Sub

    Public Sub g_cboSections_Changed(ByVal sender As Object, ByVal e As EventArgs)
        Dim objSectionToFocus As New Control()
        Try

            ' A bound combo with no display member shows the DataRowView type name as its text, so
            ' that placeholder is skipped along with blank text.
            If (g_cboSections.SelectedIndex >= 0 AndAlso (g_cboSections.Text.Trim.Length > 0 And g_cboSections.Text <> GetType(System.Data.DataRowView).ToString)) Then
                With g_pnlMain
                    ' The combo text must match a control's Name; nested children are searched as
                    ' well.
                    If .Controls.Find(g_cboSections.Text, True).Length > 0 Then
                        objSectionToFocus = .Controls.Find(g_cboSections.Text, True)(0)
                        If (Not objSectionToFocus Is Nothing) Then
                            ' the next lines quickly scroll from the current pos to the top 
                            ' of the panel, then to the section. 
                            .AutoScrollPosition = New Point(0, 0)
                            My.Application.DoEvents()
                            ' Once scrolled to the top, the section's location mapped into the panel's
                            ' client area is its distance from the panel's origin; for example, 800 scrolls to 800.
                            .AutoScrollPosition = New Point(0, .PointToClient(objSectionToFocus.Parent.PointToScreen(objSectionToFocus.Location)).Y)


                            objSectionToFocus.Focus()
                        End If
                    Else
                        MessageBox.Show(My.Resources.SectionNotAvailable, My.Resources.SectionHeading, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End With

            End If
        Catch ex As Exception
        End Try
    End Sub

End Module
