' Shows a modal lookup window where the user picks a code for an abstract field, then writes the
' chosen code back into that field. The caller sets sFieldNumber, sTable and sFieldLabel, then
' calls CalculateCSLookupValues with one of two modes. "CollabLookup" checks several prerequisite
' fields and loads schema text, a notes grid and footnotes through objCStage. "SiteSpecific" loads
' headings, notes, a lookup grid and footnotes through objDBManager. Both modes stack text boxes
' and the grid downward using one running offset, then show the form as a dialog over
' AbstractPlusMDI; a double-click or Enter on a grid row runs ReturnSelection, which stores the
' value, sets bReturn and closes the form.
Option Explicit On
Imports System.ComponentModel
Imports AbstractPlus.Common
Imports AbstractPlus.InterOp
Imports AbstractPlus.DAL
Imports System.Windows
Imports System.Drawing

''' <summary>
''' Each instance serves a single lookup: the FormClosed handler disposes the form, so the caller
''' reads bReturn and the return code from the same call and needs a fresh instance for the next
''' lookup.
''' </summary>
Public Class CSLookup
    ''' <summary>
    ''' Result flag for the caller. It is False after every validation exit and after an empty
    ''' selection. It is True after a non-empty selection, after the field 2879 default is filled in
    ''' automatically, and whenever the SiteSpecific dialog has been shown.
    ''' </summary>
    Public Property bReturn() As Boolean
        Get
            Return _bReturn
        End Get

        Set(ByVal bReturn As Boolean)
            _bReturn = bReturn
        End Set
    End Property
    Dim _bReturn As Boolean
    ''' <summary>
    ''' Appended to the window title in SiteSpecific mode only.
    ''' </summary>
    Public Property sFieldLabel() As String
        Get
            Return _sFieldLabel
        End Get

        Set(ByVal sFieldLabel As String)
            _sFieldLabel = sFieldLabel
        End Set
    End Property
    Dim _sFieldLabel As String
    ''' <summary>
    ''' Target field of the lookup and the field that ReturnSelection writes to. "2879" changes
    ''' window buttons, the lookup call and the grid column widths. In CollabLookup, 820 and 830
    ''' skip the field 390 and 523 checks. In SiteSpecific it goes through CInt, so it must be
    ''' numeric.
    ''' </summary>
    Public Property sFieldNumber() As String
        Get
            Return _sFieldNumber
        End Get

        Set(ByVal sFieldNumber As String)
            _sFieldNumber = sFieldNumber
        End Set
    End Property
    Dim _sFieldNumber As String
    ''' <summary>
    ''' Goes through CInt before it reaches the objCStage lookup calls, so it must hold an integer
    ''' string when CollabLookup runs.
    ''' </summary>
    Public Property sTable() As String
        Get
            Return _sTable
        End Get

        Set(ByVal sTable As String)
            _sTable = sTable
        End Set
    End Property
    Dim _sTable As String


    ''' <summary>
    ''' Builds and shows the lookup for the mode named in strFunction, which is compared
    ''' case-insensitively because both sides are upper-cased. It returns 0 from every early exit,
    ''' from the SiteSpecific path and for an unknown mode, which does nothing. It returns 1 when
    ''' field 2879's default is filled without showing the dialog, and 2 once the CollabLookup
    ''' dialog has been shown.
    ''' </summary>
    Public Function CalculateCSLookupValues(ByVal strFunction As String, Optional ByVal bModal As Boolean = False) As Integer

        Dim iReturnCode As Integer = 0
        Dim scount As Integer

        Dim sSite_recode As String = String.Empty
        Dim sHisto_recode As String = String.Empty
        Dim sDXDateRecode As String = String.Empty
        Dim sLateral As String = String.Empty
        Dim sFootNotes As String = String.Empty
        Dim sMsg As String = String.Empty
        ' Running vertical position. Each control placed below moves it to that control's bottom
        ' plus a 10 px gap, so the order of the blocks below sets the on-screen order.
        Dim iTop As Integer = 25
        Dim hWndText As IntPtr
        Dim iFldWidth As Integer

        Dim sFiller As String = String.Empty
        ' Used to make the first grid cell current, so ReturnSelection always finds a CurrentRow.
        Dim dcCell As DataGridViewCell

        Select Case strFunction.ToUpper
            Case "CollabLookup".ToUpper
                Dim objSchema As New DataView
                Dim objNotes As New DataView
                Dim objFootNotes As New DataView


                Dim strSchema As String = String.Empty
                Dim strSchemaClassification As String = String.Empty
                Dim strMsg As String = String.Empty
                Dim strNotes As String = String.Empty
                Dim strFootNotes As String = String.Empty
                Dim DefaultValue As String = String.Empty
                Dim bWarningMsg227 As Boolean
                Dim sDefault As String = String.Empty

                '! Set the height and width
                Me.Width = AbstractPlusMDI.Width / 2.21
                ' The form takes the right part of the MDI window with a 10 px right margin. For
                ' example, an MDI width of 1326 gives Width 600 and Left 1326 - 600 - 10 = 716.
                Me.Left = AbstractPlusMDI.Width - Me.Width - 10
                Me.Top = 25
                Me.Height = AbstractPlusMDI.Height - 35

                ' Checks run in a fixed order: field 400, then 522, then, for most fields, 390 and
                ' 523. The first empty one shows a stop message, focuses the field where a focus
                ' call is made, clears bReturn, closes the form and returns 0.
                sSite_recode = General.GetAbstractValues("400", True)
                If String.IsNullOrEmpty(sSite_recode) Then
                    MessageBox.Show(My.Resources.CSPSiteReq, My.Resources.CSLookupMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Abstract.SetFocusCtl("400")
                    bReturn = False
                    Me.Close()
                    Exit Function
                End If
                sHisto_recode = General.GetAbstractValues("522", True)
                If String.IsNullOrEmpty(sHisto_recode) Then
                    MessageBox.Show(My.Resources.CSHistReq, My.Resources.CSLookupMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    TNM9_Method.SetFocus("522")
                    bReturn = False
                    Me.Close()
                    Exit Function
                End If
                ' Fields 820 and 830 bypass the field 390 and 523 prerequisites entirely.
                If sFieldNumber <> 820 And sFieldNumber <> 830 Then
                    sDXDateRecode = General.GetAbstractValues("390", True)
                    If String.IsNullOrEmpty(sDXDateRecode) Then
                        MessageBox.Show(My.Resources.CSDxDateReq, My.Resources.CSLookupMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                        bReturn = False
                        Me.Close()
                        Exit Function
                    Else
                        ' Needs at least four characters in field 390. The first four are read as
                        ' a number, and anything below 2004 is refused with a warning instead of a
                        ' stop icon.
                        If CInt(sDXDateRecode.Substring(0, 4)) < 2004 Then
                            MessageBox.Show(My.Resources.InvalidDXDateCSLookup, My.Resources.CSLookupMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            bReturn = False
                            Me.Close()
                            Exit Function
                        End If
                    End If
                    sLateral = General.GetAbstractValues("523", True)
                    If String.IsNullOrEmpty(sLateral) Then
                        MessageBox.Show(My.Resources.CSBehavReq, My.Resources.CSLookupMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                        TNM9_Method.SetFocus("523")
                        bReturn = False
                        Me.Close()
                        Exit Function
                    End If
                End If

                ' Both values are read for every field but are passed only to the non-2879 lookup
                ' call below.
                sDefault = General.GetAbstractValues("2879", True)
                sMsg = General.GetAbstractValues("2935", True)
                ' For field 2879 the minimise, restore and close buttons are disabled, so the
                ' window can only be left by making a selection, and field 2879 and its button get
                ' their status changed while the lookup is open.
                If sFieldNumber = "2879" Then
                    Me.MinimizeBox = False
                    WindowMenus.DisableWindowMinimizeButton(Me)
                    WindowMenus.DisableWindowRestoreButton(Me)
                    WindowMenus.DisableWindowCloseButton(Me)
                    General.SetAbstractFieldsStatus("2879", True)
                    General.SetAbstractFieldsStatus("btn2879", True)
                    ' The lookup call fills the schema strings, message, the three views, the
                    ' warning flag and DefaultValue. A False result sends focus to field 400 and
                    ' returns 0 without showing anything.
                    If objCStage.GetCSLookupValuesSSF25(sSite_recode, sHisto_recode, CInt(sTable), strSchema, strSchemaClassification, strMsg, objSchema, objNotes, objFootNotes, bWarningMsg227, DefaultValue) = False Then
                        TNM9_Method.SetFocus("400")
                        bReturn = False
                        Me.Close()
                        Exit Function
                    Else
                        ' When the warning flag comes back set, DefaultValue is written straight
                        ' into field 2879 and the field statuses are reversed. The function then
                        ' returns 1 without ever showing the dialog.
                        If bWarningMsg227 = True Then
                            Abstract.UpdateAbstractFieldData(DefaultValue, "2879", False)
                            '! Update the FieldProtectedSSF to True to avoid the getcstage call to be made in ValidateSiteSpecific functions
                            objbuffer.Rows(objNAACCRDict.GetIndexByNAACCRNumber(CInt("2879"), objbuffer))("FieldProtectedSSF") = True
                            General.SetAbstractFieldsStatus("2879", False)
                            General.SetAbstractFieldsStatus("btn2879", False)
                            bReturn = True
                            iReturnCode = 1
                            Me.Close()
                            Return iReturnCode
                        Else
                            ' The reminder is skipped when the focused control is the 2879 field
                            ' itself; either way the dialog is shown next.
                            If GlobalVariables.g_Control.Tag <> "2879" Then
                                MsgBox("Please select Collaborative Staging Site-specific Factor 25 value from the lookup in order to fill in defaults for other Site-specific factors.")
                            End If
                        End If
                    End If
                Else
                    ' Any other field gets the window buttons back, since the 2879 path may have
                    ' disabled them on this form's window.
                    Me.MinimizeBox = True
                    WindowMenus.EnableWindowMinimizeButton(Me)
                    WindowMenus.EnableWindowRestoreButton(Me)
                    WindowMenus.EnableWindowCloseButton(Me)
                    ' Same failure handling as the 2879 call: a False result sends focus to field
                    ' 400, clears bReturn and returns 0.
                    If objCStage.GetCSLookupValues(sSite_recode, sHisto_recode, CInt(sTable), strSchema, strSchemaClassification, strMsg, objSchema, objNotes, objFootNotes, sDefault, sMsg) = False Then
                        TNM9_Method.SetFocus("400")
                        bReturn = False
                        Me.Close()
                        Exit Function
                    End If
                End If

                ' Set only after a successful lookup, so 2 tells the caller the dialog is about to
                ' be shown.
                iReturnCode = 2

                With txtSchema
                    ' Shows the upper-cased schema name and its classification separated by " - ".
                    .Text = String.Format("{0} - {1}", strSchema.ToUpper, strSchemaClassification)
                    .Width = Me.Width - 25
                End With
                '!******************************************
                '!PUT SCHEMA TITLE AND MESSAGE FIELDS FIRST
                '!******************************************
                '!**********************************************************************************
                '!Multiple Site CodeIf site Code(400) falls in between "C76","C77","C772","C774"
                '!Cs Post Tumor should be shared out amongs multiple schemas. Usually this will
                '! return "OtherMulti" but it can potentially return other schemas
                '!"Mucosal Melanoma of the Head and Neck","Breast" and "Hepatocellular Carcinoma"
                '!**********************************************************************************
                If strMsg.Trim() <> "" Then
                    ' lblText serves as a measuring surface. It gets the same text and a matching
                    ' width, and the EM_GETLINECOUNT message returns how many wrapped lines
                    ' result. Each line is given 14.6 px, so 3 lines give a height of 43.8, stored
                    ' as 44.
                    scount = 0
                    With lblText
                        .Width = Me.Width - 70
                        .Text = strMsg
                        hWndText = .Handle
                        scount = GlobalVariables.SendMessageINT(hWndText.ToInt32, EM_GETLINECOUNT, 0, IntPtr.Zero)
                    End With
                    With txtMessage
                        .Top = iTop
                        .Left = 45
                        .Width = Me.Width - 70
                        .Height = (14.6 * scount)
                        .Text = strMsg.TrimEnd()
                        iTop = .Height + 10 + .Top
                        .Visible = True
                        .TabStop = False
                    End With
                End If
                If objSchema.Table.Rows.Count > 0 Then
                    ' Joins column 0 of every schema row with a blank line between entries,
                    ' turning DBNull into an empty entry. TrimEnd below drops the trailing line
                    ' breaks.
                    For iOuterLoop As Integer = 0 To objSchema.Table.Rows.Count - 1
                        sFiller = sFiller & IIf(IsDBNull((objSchema.Table.Rows(iOuterLoop)(0))), String.Empty, (objSchema.Table.Rows(iOuterLoop)(0))) + vbCrLf + vbCrLf
                    Next
                    scount = 0
                    With lblText
                        .Width = Me.Width - 25
                        .Text = sFiller
                        hWndText = .Handle
                        scount = GlobalVariables.SendMessageINT(hWndText.ToInt32, EM_GETLINECOUNT, 0, IntPtr.Zero)
                    End With
                    With txtNotes
                        .Top = iTop
                        .Left = 5
                        .Width = Me.Width - 25
                        .Height = (14.6 * scount)
                        .Text = sFiller.TrimEnd()
                        .Visible = True
                        iTop = .Height + 10 + .Top
                    End With
                End If
                If objNotes.Table.Rows.Count > 0 Then
                    With tblCSLookup
                        ' The notes view's table becomes the selectable grid; its rows supply the
                        ' value that ReturnSelection reads from column 0.
                        .DataSource = objNotes.Table

                        dcCell = tblCSLookup(0, 0)
                        ' Making the first cell current lets Enter or a double-click act on a row
                        ' straight away.
                        .CurrentCell = dcCell

                        .AutoResizeColumn(0, System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells)
                        .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                        .Top = iTop
                        .ReadOnly = True
                        .TabIndex = 0
                        .StandardTab = True
                        .TabStop = True
                        ' The grid fills the space left in the MDI height when more than 450 px
                        ' remain, otherwise it is fixed at 450. For example, MDI height 900 and
                        ' iTop 200 leave 665, so the height is 900 - 90 - 200 = 610 and iTop moves
                        ' to 820.
                        If ((AbstractPlusMDI.Height - 35) - iTop) > 450 Then
                            .Height = (AbstractPlusMDI.Height - 90 - iTop)
                        Else
                            .Height = 450
                        End If
                        .Width = Me.Width - 25
                        iTop = .Height + 10 + .Top

                        ' Every column except index 1 is set to 55 px, and column 1 takes the
                        ' rest, roughly 60 px less per extra column. With a grid width of 500 and
                        ' 3 columns the widths are 55, 380 and 55. With seven or more columns,
                        ' column 1 keeps its preferred cell width.
                        For iX As Integer = 0 To .Columns.Count - 1
                            iFldWidth = .Item(iX, 0).PreferredSize.Width

                            ' Checked first, so for field 2879 the last column is always 180 px,
                            ' even when it is column 1 of a two-column grid. Column 1 of a
                            ' three-column grid then shrinks to width - 220.
                            If iX = .Columns.Count - 1 And sFieldNumber = "2879" Then
                                iFldWidth = 180
                            ElseIf iX <> 1 Then
                                iFldWidth = 55
                            ElseIf iX = 1 And .Columns.Count = 2 Then
                                iFldWidth = .Width - 60
                            ElseIf iX = 1 And .Columns.Count = 3 And sFieldNumber = "2879" Then
                                iFldWidth = .Width - 220
                            ElseIf iX = 1 And .Columns.Count = 3 Then
                                iFldWidth = .Width - 120
                            ElseIf iX = 1 And .Columns.Count = 4 Then
                                iFldWidth = .Width - 180
                            ElseIf iX = 1 And .Columns.Count = 5 Then
                                iFldWidth = .Width - 250
                            ElseIf iX = 1 And .Columns.Count = 6 Then
                                iFldWidth = .Width - 310
                            End If
                            .Columns(iX).Width = iFldWidth
                        Next
                    End With

                End If
                '!******************************************
                '!PUT NOTES VALUES NEXT 'FOOTNOTES
                '!******************************************
                sFiller = String.Empty

                ' Footnotes are placed last, so iTop is not advanced after them.
                If objFootNotes.Table.Rows.Count > 0 Then
                    For iOuterLoop As Integer = 0 To objFootNotes.Table.Rows.Count - 1
                        sFiller = sFiller & IIf(IsDBNull((objFootNotes.Table.Rows(iOuterLoop)(0))), String.Empty, (objFootNotes.Table.Rows(iOuterLoop)(0))) + vbCrLf + vbCrLf
                    Next

                    scount = 0
                    With lblText
                        .Width = Me.Width - 25
                        .Text = sFiller
                        hWndText = .Handle
                        scount = GlobalVariables.SendMessageINT(hWndText.ToInt32, EM_GETLINECOUNT, 0, IntPtr.Zero)
                    End With
                    With txtFootNotes
                        .Top = iTop
                        .Left = 5
                        .Width = Me.Width - 25
                        .Height = (14.6 * scount)
                        .Text = sFiller.TrimEnd()
                        .Visible = True
                    End With
                End If

                ' Scrolls the panel back to its top before the dialog opens.
                Me.CSPanel.AutoScrollPosition = New Point(1, 1)

                ' Blocks until the form closes, normally through ReturnSelection or through a
                ' window button when they are enabled.
                ShowDialog(AbstractPlusMDI)

                ' Cleared after the dialog returns, whether or not a value was chosen.
                GlobalVariables.ShowComboDropDownOnFocus = False

            ' This mode leaves the return code at 0; callers learn the outcome only from bReturn.
            Case "SiteSpecific".ToUpper
                Dim dtLookup As DataTable
                Dim strTitle As String = String.Empty
                Dim sFieldDesc As String = String.Empty
                Dim DefaultValue As String = String.Empty
                Dim sDXDate As String
                Me.Text = String.Format("{0} - {1}", My.Resources.SurgeryCodeLookup, Me.sFieldLabel)

                '! Set the height and width
                Me.Width = AbstractPlusMDI.Width / 2.21
                Me.Left = AbstractPlusMDI.Width - Me.Width - 10
                Me.Top = 25
                Me.Height = AbstractPlusMDI.Height - 35

                ' The field's description from the layout is appended to the missing-field
                ' messages below; sFieldNumber must be numeric for CInt.
                sFieldDesc = objNAACCRDict.GetFieldDescriptionByNAACCR_Item_no(CInt(Me.sFieldNumber), objNAACCRLayout)

                sSite_recode = General.GetAbstractValues("400", True)
                ' Field 400 and then field 522 must be filled. Otherwise a stop message naming the
                ' field description appears, bReturn is cleared and 0 is returned.
                If String.IsNullOrEmpty(sSite_recode) Then
                    MessageBox.Show(My.Resources.SiteSpecificLookupMsgForMissingPSite & " " & sFieldDesc, My.Resources.CSLookupMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    bReturn = False
                    Me.Close()
                    Exit Function
                End If

                sHisto_recode = General.GetAbstractValues("522", True)
                If String.IsNullOrEmpty(sHisto_recode) Then
                    MessageBox.Show(My.Resources.SiteSpecificLookupMsgForMissingHistology & " " & sFieldDesc, My.Resources.CSLookupMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    bReturn = False
                    Me.Close()
                    Exit Function
                End If

                sDXDate = General.GetAbstractValues("390", True)
                Dim sDefaultDate As String = ""
                ' Only the first four characters of field 390 are used. Fewer than four leave an
                ' empty string, and an empty string sorts below "2010".
                If sDXDate.Length >= 4 Then
                    sDefaultDate = sDXDate.Substring(0, 4)
                End If
                ' Chooses between two title lookups by text comparison. For example, "20150301"
                ' gives "2015", which is not below "2010", so the 2010 lookup is used. "2008..."
                ' or an empty value picks the older lookup.
                If sDefaultDate < "2010" Then
                    strTitle = General.SurgeryTable_SiteLookup(sSite_recode, sHisto_recode)
                Else
                    strTitle = General.SurgeryTable_SiteLookup2010(sSite_recode, sHisto_recode)
                End If

                With txtSchema
                    ' The title code from the site lookup drives every objDBManager call in this
                    ' mode.
                    .Text = objDBManager.GetSurgeryTitle(strTitle)
                    .Width = Me.Width - 25
                End With

                'GET SURGERY HEADINGS
                sFiller = String.Empty
                dtLookup = objDBManager.GetSurgeryHeadings(strTitle)
                ' Headings fill txtMessage. Its height uses 15 px per measured line plus 2,
                ' slightly more than the 14.6 px used elsewhere, so 4 lines give 62.
                If dtLookup.Rows.Count > 0 Then
                    For iOuterLoop As Integer = 0 To dtLookup.Rows.Count - 1

                        sFiller = sFiller & IIf(IsDBNull((dtLookup.Rows(iOuterLoop)(0))), String.Empty, (dtLookup.Rows(iOuterLoop)(0))) + vbCrLf + vbCrLf
                    Next
                    With lblText
                        .Width = Me.Width - 45
                        .Text = sFiller
                        hWndText = .Handle
                        scount = GlobalVariables.SendMessageINT(hWndText.ToInt32, EM_GETLINECOUNT, 0, IntPtr.Zero)
                    End With
                    With txtMessage
                        .Top = iTop
                        .Left = 45
                        .Width = Me.Width - 35
                        .Height = (15 * scount) + 2
                        .Text = sFiller.TrimEnd()
                        iTop = .Height + 10 + .Top
                        .Visible = True
                        .TabStop = False
                    End With
                End If

                'GET SURGERY NOTES
                sFiller = String.Empty
                dtLookup = objDBManager.GetSurgeryNotes(strTitle)
                ' Notes are measured and stacked the same way as in CollabLookup, at 14.6 px per
                ' line.
                If dtLookup.Rows.Count > 0 Then
                    For iOuterLoop As Integer = 0 To dtLookup.Rows.Count - 1
                        sFiller = sFiller & IIf(IsDBNull((dtLookup.Rows(iOuterLoop)(0))), String.Empty, (dtLookup.Rows(iOuterLoop)(0))) + vbCrLf + vbCrLf
                    Next
                    scount = 0
                    With lblText
                        .Width = Me.Width - 25
                        .Text = sFiller
                        hWndText = .Handle
                        scount = GlobalVariables.SendMessageINT(hWndText.ToInt32, EM_GETLINECOUNT, 0, IntPtr.Zero)
                    End With
                    With txtNotes
                        .Top = iTop
                        .Left = 5
                        .Width = Me.Width - 25
                        .Height = (14.6 * scount)
                        .Text = sFiller.TrimEnd()
                        .Visible = True
                        iTop = .Height + 10 + .Top
                    End With
                End If

                'GET SURGERY LOOKUP TABLE
                dtLookup = objDBManager.GetSurgeryLookup(strTitle)

                ' The grid is sized by the same rule as in CollabLookup. With no lookup rows the
                ' grid stays unbound, and ReturnSelection then reads an empty value.
                If dtLookup.Rows.Count > 0 Then
                    With tblCSLookup
                        .DataSource = dtLookup

                        dcCell = .Item(0, 0)
                        .CurrentCell = dcCell

                        .AutoResizeColumn(0, DataGridViewAutoSizeColumnMode.DisplayedCells)
                        .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                        .Top = iTop

                        .ReadOnly = True
                        If ((AbstractPlusMDI.Height - 35) - iTop) > 450 Then
                            .Height = (AbstractPlusMDI.Height - 90 - iTop)
                        Else
                            .Height = 450
                        End If
                        .Width = Me.Width - 25
                        .TabIndex = 0
                        .StandardTab = True
                        .TabStop = True

                        ' Moves the running offset below the grid so the footnotes start 10 px
                        ' under it.
                        iTop = .Height + 10 + tblCSLookup.Top
                        For iX As Integer = 0 To .Columns.Count - 1

                            iFldWidth = .Item(iX, 0).PreferredSize.Width

                            ' Same width rule as CollabLookup without the field 2879 case: 55 px
                            ' for every column except index 1, which takes the rest.
                            If iX <> 1 Then
                                iFldWidth = 55
                            ElseIf iX = 1 And .Columns.Count = 2 Then
                                iFldWidth = .Width - 60
                            ElseIf iX = 1 And .Columns.Count = 3 Then
                                iFldWidth = .Width - 120
                            ElseIf iX = 1 And .Columns.Count = 4 Then
                                iFldWidth = .Width - 180
                            ElseIf iX = 1 And .Columns.Count = 5 Then
                                iFldWidth = .Width - 250
                            ElseIf iX = 1 And .Columns.Count = 6 Then
                                iFldWidth = .Width - 310
                            End If
                            .Columns(iX).Width = iFldWidth
                        Next

                    End With

                End If

                'GET SURGERY FOOTNOTES
                dtLookup = objDBManager.GetSurgeryFootnotes(strTitle)
                ' Footnotes come last, so the running offset is not advanced.
                If dtLookup.Rows.Count > 0 Then
                    sFiller = String.Empty
                    If dtLookup.Rows.Count > 0 Then
                        For iOuterLoop As Integer = 0 To dtLookup.Rows.Count - 1
                            sFiller = sFiller & IIf(IsDBNull((dtLookup.Rows(iOuterLoop)(0))), String.Empty, (dtLookup.Rows(iOuterLoop)(0))) + vbCrLf + vbCrLf
                        Next
                        scount = 0
                        With lblText
                            .Width = Me.Width - 25
                            .Text = sFiller
                            hWndText = .Handle
                            scount = GlobalVariables.SendMessageINT(hWndText.ToInt32, EM_GETLINECOUNT, 0, IntPtr.Zero)
                        End With
                        With txtFootNotes
                            .Top = iTop
                            .Left = 5
                            .Width = Me.Width - 25
                            .Height = (14.6 * scount)
                            .Text = sFiller.TrimEnd()
                            .Visible = True

                        End With

                    End If

                End If
                Me.CSPanel.AutoScrollPosition = New Point(1, 1)
                ShowDialog(AbstractPlusMDI)
                ' Set after the dialog closes, whatever ReturnSelection stored, so callers see
                ' True whenever this dialog was shown.
                bReturn = True
        End Select

        Return iReturnCode

    End Function
    ''' <summary>
    ''' Disposing here ends this instance's life on every close path, including the early exits, and
    ''' hands focus back to the main form.
    ''' </summary>
    Private Sub CSLookup_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Dispose()
        AbstractPlusMain.Focus()
    End Sub

    ''' <summary>
    ''' Resets the scroll before the form goes away.
    ''' </summary>
    Private Sub CSLookup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.CSPanel.AutoScrollPosition = New Point(0, 0)
    End Sub

    ''' <summary>
    ''' Keeps the lookup window owned by the MDI frame, so it stays in front of it.
    ''' </summary>
    Private Sub CSLookup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Owner = AbstractPlusMDI
    End Sub
    ''' <summary>
    ''' Turns navigation keys into panel scrolling. Down and PageDown move 50 px down and Up and
    ''' PageUp move 50 px up, keeping the horizontal offset. Home goes to the top, and End asks for
    ''' an offset equal to the panel's height. The handlers for txtMessage, txtFootNotes, txtSchema
    ''' and CSPanel use the same mapping.
    ''' </summary>
    Private Sub txtNotes_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtNotes.PreviewKeyDown
        If e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.Down Then
            Me.CSPanel.AutoScrollPosition = New Point(Me.CSPanel.HorizontalScroll.Value, Me.CSPanel.VerticalScroll.Value + 50)
        ElseIf e.KeyCode = Keys.PageUp Or e.KeyCode = Keys.Up Then
            Me.CSPanel.AutoScrollPosition = New Point(Me.CSPanel.HorizontalScroll.Value, Me.CSPanel.VerticalScroll.Value - 50)
        ElseIf e.KeyCode = Keys.Home Or e.Control + e.KeyCode = Keys.Home Then
            Me.CSPanel.AutoScrollPosition = New Point(0, 0)
        ElseIf e.KeyCode = Keys.End Or e.Control + e.KeyCode = Keys.End Then
            Me.CSPanel.AutoScrollPosition = New Point(0, Me.CSPanel.Height)
        End If
    End Sub

    ''' <summary>
    ''' Puts the caret at the start with nothing selected, so focusing the read-only text does not
    ''' highlight it.
    ''' </summary>
    Private Sub txtMessage_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMessage.GotFocus
        Me.txtMessage.Select(0, 0)
    End Sub
    ''' <summary>
    ''' Same scrolling key mapping as txtNotes.
    ''' </summary>
    Private Sub txtMessage_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtMessage.PreviewKeyDown
        If e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.Down Then
            Me.CSPanel.AutoScrollPosition = New Point(Me.CSPanel.HorizontalScroll.Value, Me.CSPanel.VerticalScroll.Value + 50)
        ElseIf e.KeyCode = Keys.PageUp Or e.KeyCode = Keys.Up Then
            Me.CSPanel.AutoScrollPosition = New Point(Me.CSPanel.HorizontalScroll.Value, Me.CSPanel.VerticalScroll.Value - 50)
        ElseIf e.KeyCode = Keys.Home Or e.Control + e.KeyCode = Keys.Home Then
            Me.CSPanel.AutoScrollPosition = New Point(0, 0)
        ElseIf e.KeyCode = Keys.End Or e.Control + e.KeyCode = Keys.End Then
            Me.CSPanel.AutoScrollPosition = New Point(0, Me.CSPanel.Height)
        End If
    End Sub
    ''' <summary>
    ''' Same scrolling key mapping as txtNotes.
    ''' </summary>
    Private Sub txtFootNotes_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtFootNotes.PreviewKeyDown
        If e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.Down Then
            Me.CSPanel.AutoScrollPosition = New Point(Me.CSPanel.HorizontalScroll.Value, Me.CSPanel.VerticalScroll.Value + 50)
        ElseIf e.KeyCode = Keys.PageUp Or e.KeyCode = Keys.Up Then
            Me.CSPanel.AutoScrollPosition = New Point(Me.CSPanel.HorizontalScroll.Value, Me.CSPanel.VerticalScroll.Value - 50)
        ElseIf e.KeyCode = Keys.Home Or e.Control + e.KeyCode = Keys.Home Then
            Me.CSPanel.AutoScrollPosition = New Point(0, 0)
        ElseIf e.KeyCode = Keys.End Or e.Control + e.KeyCode = Keys.End Then
            Me.CSPanel.AutoScrollPosition = New Point(0, Me.CSPanel.Height)
        End If
    End Sub

    ''' <summary>
    ''' Like txtMessage, focusing the schema box leaves its text unselected.
    ''' </summary>
    Private Sub txtSchema_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSchema.GotFocus
        Me.txtSchema.Select(0, 0)
    End Sub
    ''' <summary>
    ''' Same scrolling key mapping as txtNotes.
    ''' </summary>
    Private Sub txtSchema_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtSchema.PreviewKeyDown
        If e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.Down Then
            Me.CSPanel.AutoScrollPosition = New Point(Me.CSPanel.HorizontalScroll.Value, Me.CSPanel.VerticalScroll.Value + 50)
        ElseIf e.KeyCode = Keys.PageUp Or e.KeyCode = Keys.Up Then
            Me.CSPanel.AutoScrollPosition = New Point(Me.CSPanel.HorizontalScroll.Value, Me.CSPanel.VerticalScroll.Value - 50)
        ElseIf e.KeyCode = Keys.Home Or e.Control + e.KeyCode = Keys.Home Then
            Me.CSPanel.AutoScrollPosition = New Point(0, 0)
        ElseIf e.KeyCode = Keys.End Or e.Control + e.KeyCode = Keys.End Then
            Me.CSPanel.AutoScrollPosition = New Point(0, Me.CSPanel.Height)
        End If
    End Sub

    ''' <summary>
    ''' Same mapping when the panel itself has focus.
    ''' </summary>
    Private Sub CSPanel_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles CSPanel.PreviewKeyDown
        If e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.Down Then
            Me.CSPanel.AutoScrollPosition = New Point(Me.CSPanel.HorizontalScroll.Value, Me.CSPanel.VerticalScroll.Value + 50)
        ElseIf e.KeyCode = Keys.PageUp Or e.KeyCode = Keys.Up Then
            Me.CSPanel.AutoScrollPosition = New Point(Me.CSPanel.HorizontalScroll.Value, Me.CSPanel.VerticalScroll.Value - 50)
        ElseIf e.KeyCode = Keys.Home Or e.Control + e.KeyCode = Keys.Home Then
            Me.CSPanel.AutoScrollPosition = New Point(0, 0)
        ElseIf e.KeyCode = Keys.End Or e.Control + e.KeyCode = Keys.End Then
            Me.CSPanel.AutoScrollPosition = New Point(0, Me.CSPanel.Height)
        End If
    End Sub

    ''' <summary>
    ''' A double-click on any cell selects the current row's value.
    ''' </summary>
    Private Sub tblCSLookup_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tblCSLookup.CellDoubleClick
        ReturnSelection()
    End Sub


    ''' <summary>
    ''' Enter in the grid selects the current row's value in the same way as a double-click.
    ''' </summary>
    Private Sub tblCSLookup_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tblCSLookup.KeyDown
        If e.KeyCode = Keys.Return Then
            ReturnSelection()
        End If
    End Sub

    ''' <summary>
    ''' Takes the current row's column 0 value as the answer, prompting for an exact value when it
    ''' holds a range. The result is written to sFieldNumber's field, bReturn is set and the form is
    ''' closed.
    ''' </summary>
    Private Sub ReturnSelection()

        Dim strTest As String
        Dim LookupArray As Object
        Dim strMessage As String
        Dim strResponse As String = String.Empty

        If tblCSLookup.RowCount > 0 Then
            ' Concatenating String.Empty turns a Nothing cell into an empty string, so the checks
            ' below never see Nothing.
            strTest = tblCSLookup.CurrentRow.Cells(0).Value & String.Empty
        Else
            strTest = String.Empty
        End If

        ' A value containing "-" is a range whose lower and upper bounds come from splitting on
        ' the dash, and the user must type a value inside it.
        If strTest.IndexOf("-") >= 0 Then
            strMessage = String.Format("{0} {1}", My.Resources.CSLookupMsg, strTest)

            '! Its a range of values so prompt user
            LookupArray = strTest.Split("-")

            Do
                '! Prompt user for editable field
                strTest = InputBox(strMessage, My.Resources.CSLookupMsgTitle, strResponse, -1, -1)
                strResponse = String.Format("{0} {1}", My.Resources.CSLookupMsgError, CStr(LookupArray(0)).Length)

                ' An empty entry, including Cancel, leaves the method at once. Nothing is written,
                ' bReturn is not changed and the form stays open.
                If strTest.Length = 0 Then Exit Sub

            Loop Until strTest >= LookupArray(0) And strTest <= LookupArray(1) And (strTest.Trim().Length = CStr(LookupArray(0)).Length)
            ' Re-asserts MDI ownership after the InputBox prompts.
            Me.Owner = AbstractPlusMDI

        End If
        ' Both branches write the chosen text to the same field and suppress the combo drop-down
        ' on the next focus.
        If Me.sFieldNumber = "2879" Then
            GlobalVariables.ShowComboDropDownOnFocus = False
            Abstract.UpdateAbstractFieldData(strTest, Me.sFieldNumber)
        Else
            GlobalVariables.ShowComboDropDownOnFocus = False
            Abstract.UpdateAbstractFieldData(strTest, Me.sFieldNumber)
        End If

        ' An empty selection, such as an unbound grid, still writes an empty value, but reports
        ' False to the caller.
        If strTest <> String.Empty Then
            bReturn = True
        Else
            bReturn = False
        End If
        ' Closing ends the dialog in CalculateCSLookupValues and, through FormClosed, disposes the
        ' form.
        Me.Close()

    End Sub

End Class
