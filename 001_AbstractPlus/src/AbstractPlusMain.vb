' Runs the editing window for one abstract. On load it reads the user's field-message preference,
' starts autosave and sizes the split panels from the splitter distance stored for audit or normal
' mode. While the form is open, most handlers act on the shared g_Control (the field that has
' focus): showing its prompt, opening value lookups, copying diagnosis values into other fields,
' and plain clipboard edits. The handlers share module-level flags such as g_bAbstractChanged,
' g_bAudit and g_bCaseFind. Closing may show the save dialog and cancel the close; otherwise it
' stores the splitter distance, returns to the finder or case-finding form, resets shared state
' and unlocks the abstract.
Imports System.Configuration
Imports AbstractPlus.BLL
Imports AbstractPlus.Logger
Imports Microsoft.Win32

Friend Class AbstractPlusMain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' When True, cboDisplayTypes_SelectedIndexChanged returns at once, so changing the display
    ''' combo while it is being filled neither saves settings nor reloads the form. FormClosing sets
    ''' it back to False.
    ''' </summary>
    Public bSetup As Boolean

    ''' <summary>
    ''' Clears the selected abstract before SetMDIMenuStatus runs, so that call sees no abstract
    ''' open.
    ''' </summary>
    Private Sub AbstractPlusMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        g_iSelectedAbstract = 0
        SetMDIMenuStatus()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Converts the configured interval from minutes to milliseconds, for example 5 * 60 * 1000 =
    ''' 300000. A value of zero or less turns autosave off. Load calls it, and calling it again
    ''' applies a changed setting.
    ''' </summary>
    Public Sub AutoSaveStart()
        Dim iAutoSaveInterval As Long = objAppConfig.AutoSaveInterval * 60 * 1000

        If objAppConfig.AutoSaveInterval > 0 Then
            AutoSaveTimer.Interval = iAutoSaveInterval
            AutoSaveTimer.Enabled = True
        Else
            AutoSaveTimer.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Saves only when the case-status input or the abstract has unsaved changes, so idle ticks
    ''' write nothing. It makes the same SaveAbstracts(True) call as the EDITS menu.
    ''' </summary>
    Private Sub AutoSaveTimer_Tick(sender As Object, e As EventArgs) Handles AutoSaveTimer.Tick
        If (g_bCSInputChanged Or g_bAbstractChanged) Then
            SaveAbstracts(True)
        End If
    End Sub

    Sub AbstractPlusMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Preference rows for the current user. A row with PreferenceID 1 means field messages
            ' are shown; chkShowToolTips_CheckedChanged adds or removes that row.
            userPreference = objDBManager.GetUserPreference(g_UserInfo.UserID)

            If Not userPreference.[Select]("PreferenceID=1").Length > 0 Then
                ' If this differs from the checkbox's current state, setting Checked raises
                ' CheckedChanged. That handler sets g_bShowFieldMsg and writes preference 1 back,
                ' so g_bShowFieldMsg follows the stored choice.
                chkShowFieldMessages.Checked = False
            Else
                chkShowFieldMessages.Checked = True
            End If

            ' The form opens with no unsaved changes, so autosave and the close-time save dialog
            ' stay idle until an edit sets this flag.
            g_bAbstractChanged = False
            ' initialize autosave timer
            AutoSaveStart()

            WindowState = FormWindowState.Maximized
            With SplitContainer1
                .Width = Me.Width - 20
                If g_bAudit = True Then
                    ' Audit and normal mode each keep their own splitter distance. FormClosing and
                    ' the display-type handler write these values back.
                    .SplitterDistance = objApp.AuditSplitterDistance
                Else
                    .SplitterDistance = objApp.SplitterDistance
                End If
                ' When the form is resized, Panel1 keeps its width and Panel2 takes the
                ' difference.
                .FixedPanel = FixedPanel.Panel1
            End With

            Me.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            ' A fixed single border stops the user from resizing the maximized form.
            FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle

            DisableWindowsMenus_ButtonsExceptClose(Me)

        Catch ex As Exception
            Logger.Log.Write("Problem occurred in AbstractPlusMain.mnuFieldMsg_Click", ex.Message, True)
            Throw ex
        End Try

    End Sub
    Private Sub AbstractPlusMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try

            ' Puts the shared focus, combo and default-SSF flags back to their starting values, so
            ' the next abstract opened starts with them.
            blnFireGotFocus = True
            blnFireLostFocus = True
            ShowComboDropDownOnFocus = True
            g_bRunningDefaultSSF = False
            g_bGetDefaultSSF = True

            ' The popup is one shared instance. It is hidden here so a field message does not stay
            ' on screen after the form closes.
            g_MessagePopup = PopUpMessage.GetSingleton
            If g_MessagePopup.Visible Then g_MessagePopup.Hide()
            g_bRecvHemeWarning = False
            ' The SaveAbstract dialog reports a cancel by leaving g_bClosing False. In that case
            ' the close is cancelled and the abstract stays open, changed and locked.
            If g_bAbstractChanged Then
                g_bClosing = True
                Dim OpenSave As SaveAbstract = SaveAbstract
                OpenSave.ShowDialog(AbstractPlusMDI)
                OpenSave.Close()
                If Not g_bClosing Then
                    g_bAbstractChanged = True
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            ' Stores the current splitter distance under the active mode's key, as a string, and
            ' saves it. Load reads the same keys through objApp.
            If g_bAudit Then
                objApp.AuditSplitterDistance = SplitContainer1.SplitterDistance
                My.Settings.AuditSplitterDistance = CStr(objApp.AuditSplitterDistance)
            Else
                objApp.SplitterDistance = SplitContainer1.SplitterDistance
                My.Settings.SplitterDistance = CStr(objApp.SplitterDistance)
            End If
            My.Settings.Save()

            ' Other open forms are closed before the form the user came from is shown again.
            CloseOpenForms()

            Dim oOpenFind As OpenFind = OpenFind

            ' Returns to where the abstract was opened from. Case finding shows its form again
            ' after DoEvents clears pending messages. Audit restores the finder to normal size.
            ' Otherwise the finder is closed and disposed.
            If g_bCaseFind Then
                My.Application.DoEvents()
                OpenCaseFinding.Show(AbstractPlusMDI)
            ElseIf g_bAudit Then
                oOpenFind.WindowState = FormWindowState.Normal
                oOpenFind.Show(AbstractPlusMDI)
            Else
                oOpenFind.Close()
                oOpenFind.Dispose()
            End If

            ' These steps run only when the close goes ahead. The cancel path above exits first,
            ' so bSetup stays set and the lock stays in place.
            ResetFlags_Counters()
            Call RefreshMDI()
            bSetup = False
            ' The lock is released last, after the save dialog and settings are done, so the
            ' record is freed only once the close is committed.
            absLock.UnlockAbstract()

            ' Default primary site and histology to blank upon close.
            TNM_PrimarySite = String.Empty
            TNM_HistoCode = String.Empty
            TNM_DxDate = String.Empty
            TNM_Behavior = String.Empty


        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.AbstractPlusMain_FormClosing", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Handles a new display type. It stores the splitter distance for the current mode; in normal,
    ''' non-case-finding mode it also records the chosen display as the default. It then rebuilds
    ''' the form through LoadAbstractPlusMain.
    ''' </summary>
    Private Sub cboDisplayTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDisplayTypes.SelectedIndexChanged
        Try
            If bSetup = True Then Exit Sub

            If g_bAudit Then
                objApp.AuditSplitterDistance = SplitContainer1.SplitterDistance
                My.Settings.AuditSplitterDistance = CStr(objApp.AuditSplitterDistance)
            Else
                objApp.SplitterDistance = SplitContainer1.SplitterDistance
                My.Settings.SplitterDistance = CStr(objApp.SplitterDistance)

                If Not g_bCaseFind Then
                    ' The selected combo item exposes a Value, which is stored as the default
                    ' display ID for g_lDisplayType. Audit mode and case finding skip this.
                    objDisplayHandler.SaveDefaultDisplayID(cboDisplayTypes.Items(cboDisplayTypes.SelectedIndex).Value, g_lDisplayType)
                End If
            End If

            My.Settings.Save()

            ' Settings are saved before the reload, so the rebuilt layout can read the splitter
            ' distance just stored.
            Call LoadAbstractPlusMain()

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.cboDisplayTypes_SelectedIndexChanged", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Saves the abstract, runs EDITS, and opens the error window for the field that had focus. A
    ''' new abstract with no changes, a failed save, or no saved abstract ID each stops with a
    ''' message.
    ''' </summary>
    Private Sub mnuEDITSInformation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEDITSInformation.Click
        Dim tmpControl As Control = Nothing
        Try
            ' A new abstract with no changes is refused with the same message used below when
            ' there is no selected abstract ID.
            If g_bAbstractChanged = False And g_bNew Then
                MessageBox.Show(My.Resources.RunEditsNewAbsError, My.Resources.StatusLabelEDITS, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Edits run only after a successful save. If SaveAbstracts returns False, the user is
            ' told and nothing else happens.
            If SaveAbstracts(True) = False Then
                MessageBox.Show(My.Resources.SaveAbstractFailed, My.Resources.SaveAbstractTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' The focused control is captured before forms are closed and edits run, so the error
            ' window is titled with the field the menu was used on.
            tmpControl = g_Control

            ' A late-bound call on the menu item that raised the event.
            sender.pressed()
            CloseOpenForms()

            My.Application.DoEvents()
            ' RunEdit returns the error count, which is kept in g_iEDITSErrorCount for
            ' UpdateDisplay and the error window.
            If g_iSelectedAbstract > 0 Then
                g_iEDITSErrorCount = RunEdit(True)
            Else
                MessageBox.Show(My.Resources.RunEditsNewAbsError, My.Resources.StatusLabelEDITS, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            UpdateDisplay()

            With DisplayEditErrors
                ' Docks the error window on the right of the MDI parent. For a 1600-pixel-wide
                ' parent: 1600 / 2.21 + 25 ≈ 749 wide, Left = 1600 - 749 - 10 = 841, leaving a
                ' 10-pixel margin.
                .Width = (AbstractPlusMDI.Width / 2.21) + 25
                .Left = AbstractPlusMDI.Width - DisplayEditErrors.Width - 10
                .Top = 25
                .Height = AbstractPlusMDI.Height - 35
                .WindowState = FormWindowState.Normal
                .sField = GetNAACCRDescription(tmpControl.Tag)
                .Show(AbstractPlusMDI)
            End With

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.mnuEDITSInformation_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub mnuFieldContextHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFieldContextHelp.Click
        Try
            If g_Control IsNot Nothing Then
                If IsNumeric(g_Control.Tag) Then
                    If g_Control.Tag > 9000 Then
                    End If
                End If
            End If

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.mnuFieldContextHelp_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Shows the focused field's prompt in the shared popup, placed just below and to the right of
    ''' the field.
    ''' </summary>
    Private Sub mnuFieldMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFieldMsg.Click
        Try
            Dim x As Integer, strPrompt As String, iAdd As Integer
            Dim y As Integer


            ' Buttons get an 80-pixel horizontal offset and other controls 50. Example: a text box
            ' at Left 100, Top 200, Height 20 puts the popup at x = 150, y = 20 + 200 + 170 = 390.
            If g_Control.GetType().FullName = GetType(Button).FullName Then
                iAdd = 80
            Else
                iAdd = 50
            End If
            x = g_Control.Left + iAdd
            y = g_Control.Top + g_Control.Height + 170

            strPrompt = GetPrompt(g_Control.Tag, False)

            ' When CopyDx is on and the prompt has real text, primary-site fields 2350 and 2392
            ' get a note about copying. These are the same two tags mnuFieldCS copies diagnosis
            ' values into.
            If strPrompt.Length > 0 And strPrompt <> Nothing And strPrompt <> vbCrLf And objApp.CopyDx = True Then
                If g_Control.Tag = "2350" Then 'Primary Site
                    strPrompt = String.Format("{0}{1}", strPrompt, My.Resources.CopyDxToCurr)
                End If
                If g_Control.Tag = "2392" Then 'Follow-up primary site
                    strPrompt = String.Format("{0}{1}", strPrompt, My.Resources.CopyDxToFUP)
                End If
            End If

            g_MessagePopup = PopUpMessage.GetSingleton
            If g_MessagePopup.Visible Then g_MessagePopup.Hide()

            ' With no prompt, the popup shows the generic no-message text with a Warning caption
            ' instead of Information.
            If Not String.IsNullOrEmpty(strPrompt) Then
                g_MessagePopup.LoadMsg(GetNAACCRDescription(g_Control.Tag), strPrompt.TrimEnd(), x, y, SystemColors.Info, SystemColors.Info, SystemColors.InfoText, "Information", AbstractPlusMDI, "AbstractPlusMDI")
            Else
                g_MessagePopup.LoadMsg(GetNAACCRDescription(g_Control.Tag), My.Resources.NoFieldMsg.TrimEnd(), x, y, SystemColors.Info, SystemColors.Info, SystemColors.InfoText, "Warning", AbstractPlusMDI, "AbstractPlusMDI")
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.mnuFieldMsg_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Opens the lookup that fits the focused field. GetFunction_and_Table maps the field name to a
    ''' function name and table, and the function name picks the branch. isF4KeyPressed is True
    ''' while this runs.
    ''' </summary>
    Private Sub mnuFieldValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFieldValues.Click

        Dim table As String = String.Empty
        Dim func As String = String.Empty

        Try
            ' The Finally block clears this flag even when a lookup throws.
            isF4KeyPressed = True
            CloseOpenForms()
            If Not g_Control.Name Is Nothing Then
                g_strFieldName = g_Control.Name
            Else
                g_strFieldName = ""
            End If

            ' func and table are filled in by reference. If the field name matches nothing, both
            ' stay empty and no branch below runs.
            GetFunction_and_Table(g_strFieldName, func, table)

            ' The uppercased function name is compared with a literal that already contains the
            ' item prefix and a pipe.
            If func.ToUpper = "107|STAGE2018LOOKUP" Then
                TNM9_Method.ShowValueLookup_Click(sender, e)
            ElseIf func.ToUpper = "TNMLookup".ToUpper() Then

            ElseIf func = "CollabLookup" Or func = "SiteSpecific".ToUpper() Then
                ' run default CS/SSF calculations if this field value is not set and g_bGetDefaultSSF is true
                If func = "CollabLookup" And g_bGetDefaultSSF And g_bRunningDefaultSSF = False Then Default_CS_SSF_Values(False)

                ' This branch matches func exactly "CollabLookup" or exactly "SITESPECIFIC",
                ' without uppercasing func. Only CollabLookup first fills default CS/SSF values,
                ' and only when g_bGetDefaultSSF is set and no default run is in progress. The
                ' lookup form is set up, its calculation runs, and then it is closed.
                Dim oCSLookup As CSLookup = CSLookup
                oCSLookup.sFieldLabel = GetNAACCRDescription(g_strFieldName)
                oCSLookup.sFieldNumber = g_strFieldName
                oCSLookup.sTable = table
                oCSLookup.CalculateCSLookupValues(func, False)
                oCSLookup.Close()

                ' Field 2879 also rechecks the CS/SSF values after the lookup.
                If g_strFieldName = "2879" Then Call Recheck_CS_SSF_Values()

            ElseIf func.ToUpper = "DoctorQuery".ToUpper() Then
                ' A doctor query dialog with selection enabled. The lookup table name is passed as
                ' its code field.
                Dim oDocQuery As DocQuery = DocQuery
                oDocQuery.sFieldLabel = GetNAACCRDescription(g_strFieldName)
                oDocQuery.bEnableSelect = True
                oDocQuery.CodeField = table
                oDocQuery.ShowDialog(AbstractPlusMDI)

            ElseIf func.ToUpper = "Histology3".ToUpper() Then
                ' The search box is cleared and the grid is bound to the full ICD-O-3 key list
                ' through an empty filter, so each opening starts unfiltered.
                g_HistologyICDO3LookupForm.HistologyType = "ICDO3"
                g_HistologyICDO3LookupForm.txtSearch.Text = ""

                'ICDO3 takes a long time to bind
                g_HistologyICDO3LookupForm.dgLookup.DataSource = objDBManager.GetHistTypeICDO3Keys("", False)

                g_HistologyICDO3LookupForm.Width = AbstractPlusMDI.Width / 2.21
                ' Left is measured from the primary screen's working area, not the MDI parent.
                ' With a 1920-pixel screen and a 1600-pixel parent, width ≈ 724 and Left ≈ 1196.
                g_HistologyICDO3LookupForm.Left = Screen.PrimaryScreen.WorkingArea.Width - g_HistologyICDO3LookupForm.Width
                g_HistologyICDO3LookupForm.Top = 25
                g_HistologyICDO3LookupForm.Height = AbstractPlusMDI.Height - 35
                g_HistologyICDO3LookupForm.dgLookup.RowHeadersVisible = False
                g_HistologyICDO3LookupForm.txtSearch.Focus()
                g_HistologyICDO3LookupForm.ShowDialog(AbstractPlusMDI)

            ElseIf func.ToUpper() = "Histology2".ToUpper() Then
                ' Same set-up as the ICD-O-3 branch, using the ICD-O-2 form and key list.
                g_HistologyICDO2LookupForm.HistologyType = "ICDO2"

                g_HistologyICDO2LookupForm.txtSearch.Text = ""
                g_HistologyICDO2LookupForm.dgLookup.DataSource = objDBManager.GetHistTypeICDO2Keys("")

                g_HistologyICDO2LookupForm.Width = AbstractPlusMDI.Width / 2.21
                g_HistologyICDO2LookupForm.Left = Screen.PrimaryScreen.WorkingArea.Width - g_HistologyICDO2LookupForm.Width
                g_HistologyICDO2LookupForm.Top = 25
                g_HistologyICDO2LookupForm.Height = AbstractPlusMDI.Height - 35
                g_HistologyICDO2LookupForm.dgLookup.RowHeadersVisible = False
                g_HistologyICDO2LookupForm.txtSearch.Focus()
                g_HistologyICDO2LookupForm.ShowDialog(AbstractPlusMDI)
            ElseIf func.Length > 4 Then
                Dim oGridLookup As GridLookup = GridLookup
                ' Combo boxes only get focus back, because they carry their own drop-down list.
                If g_Control.GetType().FullName = GetType(ComboBox).FullName Then
                    g_Control.Focus()
                Else
                    oGridLookup.sCurrentSelection = g_Control.Text
                    oGridLookup.sTableName = table
                    oGridLookup.sFunctionName = func
                    ' The item number comes from the field name's digits, for example "txt2350"
                    ' gives 2350. A name with no digits makes Int32.Parse throw, and the Catch
                    ' block logs and rethrows that.
                    oGridLookup.sFieldLabel = GetNAACCRDescription(Int32.Parse(System.Text.RegularExpressions.Regex.Replace(g_strFieldName, "[^\d]", "")))
                    oGridLookup.Width = AbstractPlusMDI.Width / 2.21
                    ' GridLookup here is the same default instance as oGridLookup, so its Width is
                    ' the one set on the line above.
                    oGridLookup.Left = AbstractPlusMDI.Width - GridLookup.Width - 10
                    oGridLookup.Top = 25
                    oGridLookup.Height = AbstractPlusMDI.Height - 35
                    oGridLookup.ItemNumber = Int32.Parse(System.Text.RegularExpressions.Regex.Replace(g_strFieldName, "[^\d]", ""))
                    oGridLookup.ShowDialog(AbstractPlusMDI)
                    oGridLookup = Nothing
                End If
            End If

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.mnuFieldValues_Click", ex.Message, True)
            Throw ex
        Finally
            isF4KeyPressed = False
        End Try
    End Sub

    ''' <summary>
    ''' Copies or calculates values for the focused field. First a mapping from item number 1 to
    ''' item number 2 is looked up in DataItemCopyDT; if one exists, that copy is done and nothing
    ''' else runs. Otherwise the field's tag picks a staging calculation, an age update or a
    ''' diagnosis-field copy.
    ''' </summary>
    Private Sub mnuFieldCS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFieldCS.Click
        Try
            Dim intDIControl1 As Integer = 0
            Dim intDIControl2 As Integer = 0

            If g_Control IsNot Nothing Then
                With g_pnlMain.Controls
                    ' The tag must parse as a Short. A non-numeric tag or one above 32767 throws
                    ' into the Catch block.
                    intDIControl1 = CType(Short.Parse(g_Control.Tag.ToString()), Integer)
                    Dim myDataRows As DataRow()
                    ' Only the first matching row is used. No row, or a mapped value of 0, leaves
                    ' intDIControl2 at 0 and falls through to the tag cases.
                    myDataRows = DataItemCopyDT.Select("NAACCRItemNumber1 = " & intDIControl1)
                    If myDataRows.Length > 0 Then intDIControl2 = myDataRows(0)("NAACCRItemNumber2")

                    If intDIControl2 > 0 Then
                        Call CopyValueFromDataItem(intDIControl1, intDIControl2)
                        Exit Sub
                    Else
                        Select Case g_Control.Tag
                            Case "3650" ' CS Clin stage TNM T
                                g_bShowMsgs = True
                                Call TNM7_Method.CalculateCliTNMStaging(sender, e)
                            Case "3655" ' CS Path stage TNM T
                                g_bShowMsgs = True
                                Call TNM7_Method.CalculatePathTNMStaging(sender, e)
                            Case "230", "240", "390" 'DOB and DX date
                                ' Age at diagnosis is recalculated only when AutoFillAge is 2.
                                ' Other settings leave it alone.
                                If objApp.AutoFillAge = 2 Then GetAgeAtDx()
                                Exit Sub
                            Case "2350" 'Primary Site
                                ' Copies diagnosis values into the current-site fields. Sources
                                ' are found by control name, searching nested panels: 2330→2350,
                                ' 70→1810, 80→1820, 100→1830, 2335→2355, 90→1840, 102→1832. Each
                                ' copy points g_Control at the source control, so afterwards
                                ' g_Control is the last source found, not the field the menu was
                                ' opened on.
                                If objApp.CopyDx = True Then
                                    If .Find("2330", True).Length > 0 Then
                                        g_Control = .Find("2330", True)(0)
                                        If g_Control IsNot Nothing Then
                                            UpdateAbstractFieldData(g_Control.Text, "2350", False, False, "")
                                        End If
                                    End If

                                    If .Find("70", True).Length > 0 Then
                                        g_Control = .Find("70", True)(0)
                                        If g_Control IsNot Nothing Then
                                            UpdateAbstractFieldData(g_Control.Text, "1810", False, False, "")
                                        End If
                                    End If

                                    If .Find("80", True).Length > 0 Then
                                        g_Control = .Find("80", True)(0)
                                        If g_Control IsNot Nothing Then
                                            ' Control 80 is read as an RPCombobox, and its
                                            ' ComboText is copied rather than Text.
                                            UpdateAbstractFieldData(CType(g_Control, RPCombobox.RPCombobox).ComboText, "1820", False, False, "")
                                        End If
                                    End If

                                    If .Find("100", True).Length > 0 Then
                                        g_Control = .Find("100", True)(0)
                                        If g_Control IsNot Nothing Then
                                            UpdateAbstractFieldData(g_Control.Text, "1830", False, False, "")
                                        End If
                                    End If

                                    If .Find("2335", True).Length > 0 Then
                                        g_Control = .Find("2335", True)(0)
                                        If g_Control IsNot Nothing Then
                                            UpdateAbstractFieldData(g_Control.Text, "2355", False, False, "")
                                        End If
                                    End If

                                    If .Find("90", True).Length > 0 Then
                                        g_Control = .Find("90", True)(0)
                                        If g_Control IsNot Nothing Then
                                            UpdateAbstractFieldData(g_Control.Text, "1840", False, False, "")
                                        End If
                                    End If

                                    If .Find("102", True).Length > 0 Then
                                        g_Control = .Find("102", True)(0)
                                        If g_Control IsNot Nothing Then
                                            UpdateAbstractFieldData(g_Control.Text, "1832", False, False, "")
                                        End If
                                    End If
                                End If
                                Exit Sub
                            ' Same copy as the 2350 case, into the follow-up targets: 2330→2392,
                            ' 70→1842, 80→1844, 100→1846, 2335→2393, 102→1847. This also moves
                            ' g_Control to the last source found.
                            Case "2392" ' first update/follow-up primary site as multiple primary Site
                                If objApp.CopyDx = True Then
                                    If .Find("2330", True).Length > 0 Then
                                        g_Control = .Find("2330", True)(0)
                                        If g_Control IsNot Nothing Then
                                            UpdateAbstractFieldData(g_Control.Text, "2392", False, False, "")
                                        End If
                                    End If

                                    If .Find("70", True).Length > 0 Then
                                        g_Control = .Find("70", True)(0)
                                        If g_Control IsNot Nothing Then
                                            UpdateAbstractFieldData(g_Control.Text, "1842", False, False, "")
                                        End If
                                    End If

                                    If .Find("80", True).Length > 0 Then
                                        g_Control = .Find("80", True)(0)
                                        If g_Control IsNot Nothing Then
                                            UpdateAbstractFieldData(CType(g_Control, RPCombobox.RPCombobox).ComboText, "1844", False, False, "")
                                        End If
                                    End If

                                    If .Find("100", True).Length > 0 Then
                                        g_Control = .Find("100", True)(0)
                                        If g_Control IsNot Nothing Then
                                            UpdateAbstractFieldData(g_Control.Text, "1846", False, False, "")
                                        End If
                                    End If

                                    If .Find("2335", True).Length > 0 Then
                                        g_Control = .Find("2335", True)(0)
                                        If g_Control IsNot Nothing Then
                                            UpdateAbstractFieldData(g_Control.Text, "2393", False, False, "")
                                        End If
                                    End If

                                    If .Find("102", True).Length > 0 Then
                                        g_Control = .Find("102", True)(0)
                                        If g_Control IsNot Nothing Then
                                            UpdateAbstractFieldData(g_Control.Text, "1847", False, False, "")
                                        End If
                                    End If
                                End If
                                Exit Sub
                            ' Any of these collaborative-stage fields triggers a full CS
                            ' recalculation with messages turned on.
                            Case "2940", "2950", "2960", "2970", "2980", "2990", "3000", "3010", "3020", "3030", "3040", "3050", "3400", "3402", "3410", "3412", "3420", "3422", "3430" ' Collaborative stage
                                g_bShowMsgs = True
                                csCalculateValues()
                                Exit Sub
                        End Select
                    End If
                End With
            End If
        Catch ex As Exception
            ' Unlike the other handlers, this one shows the error to the user before logging and
            ' rethrowing.
            MessageBox.Show("Problem occurred in AbstractPlusMain.mnuFieldMsg_Click" & vbCrLf & ex.Message, "Abstract Plus")
            Logger.Log.Write("AbstractPlus.Utility\Configuration.mnuFieldMsg_Click" & vbCrLf & ex.Message, True, False)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Copies the selected text to the clipboard. Controls reporting a combo-box accessible role
    ''' are skipped. A control whose exact type is MaskedTextBox uses that type; any other control
    ''' is treated as a TextBox, so a control of a different type fails the cast and goes to the
    ''' Catch block.
    ''' </summary>
    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        Dim objText As New System.Windows.Forms.TextBox
        Dim objMaskText As New MaskedTextBox
        Try
            If g_Control IsNot Nothing Then

                If g_Control.AccessibleRole <> AccessibleRole.ComboBox Then
                    ' The full type names must match exactly, so a subclass of MaskedTextBox takes
                    ' the TextBox branch.
                    If g_Control.GetType().FullName = GetType(MaskedTextBox).FullName Then
                        objMaskText = g_Control
                        If objMaskText.SelectionLength > 0 Then
                            objMaskText.Copy()
                        End If
                    Else
                        objText = g_Control
                        If objText.SelectionLength > 0 Then
                            objText.Copy()
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.mnuCopy_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Cuts the selection using the same type dispatch as mnuCopy_Click. With no selection, nothing
    ''' happens.
    ''' </summary>
    Private Sub mnuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCut.Click
        Dim objText As New System.Windows.Forms.TextBox
        Dim objMaskText As New MaskedTextBox

        Try
            If g_Control.AccessibleRole <> AccessibleRole.ComboBox Then
                If g_Control.GetType().FullName = GetType(MaskedTextBox).FullName Then
                    objMaskText = g_Control
                    If objMaskText.SelectionLength > 0 Then
                        objMaskText.Cut()
                    End If
                Else
                    objText = g_Control
                    If objText.SelectionLength > 0 Then
                        objText.Cut()
                    End If
                End If
            End If

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.mnuCut_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Clears the whole field, not just the selection.
    ''' </summary>
    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        Dim objText As New System.Windows.Forms.TextBox
        Dim objMaskText As New MaskedTextBox
        Try
            If g_Control.AccessibleRole <> AccessibleRole.ComboBox Then
                If g_Control.GetType().FullName = GetType(MaskedTextBox).FullName Then
                    objMaskText = g_Control
                    objMaskText.Clear()
                Else
                    objText = g_Control
                    objText.Clear()
                End If
            End If

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.mnuDelete_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Pastes into the focused field. For text boxes, the resulting text is passed to
    ''' ReplaceSpecialChars. Errors are logged and shown to the user, with ex.Message as the
    ''' caption, instead of being rethrown.
    ''' </summary>
    Private Sub mnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
        Dim objText As New System.Windows.Forms.TextBox
        Dim objMaskText As New MaskedTextBox
        Dim oTextbox As TextBox
        Try
            If g_Control.AccessibleRole <> AccessibleRole.ComboBox Then
                If g_Control.GetType().FullName = GetType(MaskedTextBox).FullName Then
                    objMaskText = g_Control
                    objMaskText.Paste()
                Else
                    oTextbox = g_Control
                    oTextbox.Paste()

                    ReplaceSpecialChars(oTextbox.Text)
                End If
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.mnuPaste_Click", ex.Message, True)
            MessageBox.Show("Problem found while pasting content ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Selects all text so a following cut, copy or delete acts on the whole field.
    ''' </summary>
    Private Sub mnuSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectAll.Click
        Dim objText As New System.Windows.Forms.TextBox
        Dim objMaskText As New MaskedTextBox

        Try
            If g_Control.AccessibleRole <> AccessibleRole.ComboBox Then
                If g_Control.GetType().FullName = GetType(MaskedTextBox).FullName Then
                    objMaskText = g_Control
                    objMaskText.SelectAll()
                Else
                    objText = g_Control
                    objText.SelectAll()
                End If
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.mnuSelectAll_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Undoes the control's last edit.
    ''' </summary>
    Private Sub mnuUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUndo.Click
        Dim objText As New System.Windows.Forms.TextBox
        Dim objMaskText As New MaskedTextBox

        Try
            If g_Control.AccessibleRole <> AccessibleRole.ComboBox Then
                If g_Control.GetType().FullName = GetType(MaskedTextBox).FullName Then
                    objMaskText = g_Control
                    objMaskText.Undo()
                Else
                    objText = g_Control
                    objText.Undo()
                End If
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.mnuUndo_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Turning Held on adds 2 to the status code and turning it off removes it: 0↔2 and 1↔3.
    ''' Example: status 1 with the box checked becomes 3. Any other pairing, such as 2 with the box
    ''' checked, stays unchanged.
    ''' </summary>
    Private Sub chkHeld_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHeld.CheckedChanged
        Try
            ' For a saved abstract, the status is read fresh from the database, so the toggle
            ' starts from the stored value rather than an old in-memory one.
            If g_iSelectedAbstract > 0 Then
                If g_bAudit = True Then
                    g_iStatus = objDBManager.GetAuditAbstractStatus(g_iSelectedAbstract)
                Else
                    g_iStatus = objDBManager.GetAbstractStatus(g_iSelectedAbstract)
                End If
            End If

            If g_iStatus = 0 And chkHeld.CheckState = CheckState.Checked Then
                g_iStatus = 2
            ElseIf g_iStatus = 2 And chkHeld.CheckState = CheckState.Unchecked Then
                g_iStatus = 0
            ElseIf g_iStatus = 1 And chkHeld.CheckState = CheckState.Checked Then
                g_iStatus = 3
            ElseIf g_iStatus = 3 And chkHeld.CheckState = CheckState.Unchecked Then
                g_iStatus = 1
            End If

            ' Only a saved abstract is written to the database; otherwise the new code stays in
            ' g_iStatus. In audit mode both the audit record and the regular record get the
            ' status; case finding and normal mode write only the regular one.
            If g_iSelectedAbstract > 0 Then
                If g_bAudit = True Then
                    objDBManager.SaveAuditAbstractStatus(g_iSelectedAbstract, g_iStatus, chkHeld.Checked)
                    objDBManager.SaveAbstractStatus(g_iSelectedAbstract, g_iStatus, chkHeld.Checked)
                ElseIf g_bCaseFind Then
                    objDBManager.SaveAbstractStatus(g_iSelectedAbstract, g_iStatus, chkHeld.Checked)
                Else
                    objDBManager.SaveAbstractStatus(g_iSelectedAbstract, g_iStatus, chkHeld.Checked)
                End If
            End If

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMain.chkHeld_CheckedChanged", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Keeps g_bShowFieldMsg in step with the checkbox and stores the choice as preference 1,
    ''' saving it when checked and deleting it when unchecked. Load checks whether that row exists.
    ''' </summary>
    Private Sub chkShowToolTips_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowFieldMessages.CheckedChanged
        Try
            g_bShowFieldMsg = chkShowFieldMessages.Checked

            If g_bShowFieldMsg Then
                Call objDBManager.SaveUserPreference(g_UserInfo.UserID, 1) 'using PreferenceID 1 for Show Field level ToolTip
            Else
                objDBManager.DeletePreference(g_UserInfo.UserID, 1) 'using PreferenceID 1 for Show Field level ToolTip
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\AbstractPlusMain.chkShowToolTips_CheckedChanged", ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Runs EDITS on the open abstract and updates the display. Unsaved changes are saved first,
    ''' and when ShowEDITErrors is on the error window opens with no field filter, unlike the
    ''' field-specific window opened from mnuEDITSInformation_Click.
    ''' </summary>
    Private Sub mnuRunEDITS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRunEDITS.Click
        Try

            ' Clearing g_bNew means mnuEDITSInformation_Click no longer refuses this abstract as a
            ' new, unchanged one.
            g_bNew = False
            AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelEDITS
            If g_bAbstractChanged Then
                Call SaveAbstracts(True)
            End If
            ' Edits run only for an abstract with a saved ID. Otherwise the old error count is
            ' kept.
            If g_iSelectedAbstract > 0 Then
                g_iEDITSErrorCount = Abstract.RunEdit(True)
            End If
            UpdateDisplay()
            If objApp.ShowEDITErrors Then
                CloseOpenForms()
                With DisplayEditErrors
                    .Width = (AbstractPlusMDI.Width / 2.21) + 25
                    .Left = AbstractPlusMDI.Width - DisplayEditErrors.Width - 10
                    .Top = 25
                    .Height = AbstractPlusMDI.Height - 35
                    .WindowState = FormWindowState.Normal
                    .sField = String.Empty
                    .Show(AbstractPlusMDI)
                End With
            End If
            AbstractPlusMDI.tsStatus.Text = My.Resources.StatusLabelEDITSDone
            ' Restores the normal cursor after the status bar reports EDITS finished.
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.mnuRunEDITS_Click", ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Moves keyboard focus to the display-type combo.
    ''' </summary>
    Private Sub mnuDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDisplay.Click
        cboDisplayTypes.Focus()
    End Sub

    ''' <summary>
    ''' Moves keyboard focus to the section combo.
    ''' </summary>
    Private Sub mnuSections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSections.Click
        cboAbstractSections.Focus()
    End Sub

    ''' <summary>
    ''' Focuses the first free-text field, found by the name in g_strFirstTxtField anywhere inside
    ''' pnlText. If no control has that name, nothing happens.
    ''' </summary>
    Private Sub mnuTextFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTextFields.Click
        Try

            Dim txt As TextBox
            If pnlText.Controls.Find(g_strFirstTxtField, True).Length > 0 Then
                txt = pnlText.Controls.Find(g_strFirstTxtField, True)(0)
            Else
                txt = Nothing
            End If
            If txt IsNot Nothing Then
                txt.Focus()
            End If

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.mnuTextFields_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub AbstractPlusMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    End Sub

    ''' <summary>
    ''' After the user confirms, clears CS input, SSF, version and derived values, then sets
    ''' g_bGetDefaultSSF. That makes the next CollabLookup in mnuFieldValues_Click fill in default
    ''' SSF values again.
    ''' </summary>
    Private Sub mnuClearCSFields_Click(sender As Object, e As EventArgs) Handles mnuClearCSFields.Click
        Try
            If MessageBox.Show(My.Resources.RgtClkMenuClearCSFieldsMsg, My.Resources.RgtClkMenuClearCSFieldsMsgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                Clear_InputField_CS()
                ClearCS_SSF_Values(True)
                ClearCS_Version_Values()
                Clear_DerivedCSValues()
                g_bGetDefaultSSF = True
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.mnuClearCSFields_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        Try
            If g_Control IsNot Nothing Then
                If IsNumeric(g_Control.Tag) Then
                    If g_Control.Tag > 9000 Then
                    End If
                End If
            Else
                If g_bAudit Then
                End If
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.Utility\Configuration.btnHelp_Click", ex.Message, True)
            Throw ex
        End Try

    End Sub

End Class
