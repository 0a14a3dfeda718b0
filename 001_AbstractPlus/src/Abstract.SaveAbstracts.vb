' Gathers the values a user has entered in the abstract form's controls into in-memory DataTable
' buffers and writes them to the database through objDBManager. One of three modes runs, chosen by
' global flags: case finding, audit, or normal abstract editing. Each mode walks its buffer rows,
' finds the control named after the row's FieldNumber, and stores either the combobox selection or
' the text in FieldValue, with the AbsRefID row and field defaults as fallbacks. It then checks
' the abstract lock, saves it as new or as an update, and keeps the returned id in
' g_iSelectedAbstract. The status bar of the MDI form is shown busy throughout and reset by
' ResetSaveStatus on every exit except an exception.
Imports AbstractPlus.Common
Imports AbstractPlus.InterOp
Imports AbstractPlus.Logger
Imports AbstractPlus.Utility
Imports System.Reflection
Imports System.Xml.XPath

Partial Module Abstract

#Region "Save"

    ''' <summary>
    ''' Returns True only after one of the three save branches completes, and False when the
    ''' abstract is locked or a validation or logging step stops the save. bShowMessage matters only
    ''' in audit mode, where it enables the missing-classification check. Every save call returns
    ''' the stored id, which replaces g_iSelectedAbstract, so an id of 0 becomes the new record's
    ''' id.
    ''' </summary>
    Public Function SaveAbstracts(Optional bShowMessage As Boolean = True) As Boolean
        Dim drRow As DataRow
        Dim myCtl As Control
        ' Object because it holds a combobox item's Value, control text, a space-padded blank, or
        ' the integers 1 and 0 in the audit checkbox loop.
        Dim value As Object = String.Empty
        Dim lstRPCboValue As RPCombobox.RPCombobox
        Dim sDefault As String = String.Empty
        Dim bIsMTypeRecord As Boolean
        ' The new table is replaced by the copy taken at the start of the Try block.
        Dim objABuffer As New DataTable
        Dim objMTypeRecord As New DataTable
        Dim isErrorCheck As Boolean

        Try
            ' The copy on the next line is taken after this call and before any control is read,
            ' so objABuffer keeps the buffer as it stood before this save's edits. IsMTypeRecord
            ' later compares that snapshot with the refreshed objbuffer.
            TNM9_Method.Clear_ValueFromBuffer(objbuffer, dtControlTable)
            objABuffer = objbuffer.Copy

            'Compute/derive field changed
            Dim strOldPath As String = String.Empty
            If g_bCSInputChanged Then
                ' Substring(0, 6) throws if the version string is shorter than six characters, and
                ' the Catch block then reports and rethrows before anything is saved.
                UpdateAbstractFieldData(objCStage.getVersion.Substring(0, 6), "2937", False, False, strOldPath)
            End If

            ' The busy cursor and marquee are reset in the Done block, or before an early return.
            Dim status As AbstractPlusMDI = My.Forms.AbstractPlusMDI
            status.Cursor = Cursors.WaitCursor
            status.tsStatus.Text = My.Resources.SavingAbstract
            status.ProgressBar.Style = ProgressBarStyle.Marquee
            status.ProgressBar.Visible = True

            With AbstractPlusMain

                ' Audit and normal layouts keep separate splitter positions. My.Settings.Save
                ' below persists them before any database work, so the layout is kept even if the
                ' save fails.
                If g_bAudit Then
                    objApp.AuditSplitterDistance = .SplitContainer1.SplitterDistance
                    My.Settings.AuditSplitterDistance = objApp.AuditSplitterDistance
                Else
                    objApp.SplitterDistance = .SplitContainer1.SplitterDistance
                    My.Settings.SplitterDistance = objApp.SplitterDistance
                End If

            End With

            My.Settings.Save()

            ' Case finding and normal mode both fill objbuffer. Audit mode fills seven separate
            ' buffers instead.
            If g_bCaseFind Then

                ' For each row the value comes from the first rule that applies. A found control
                ' gives its combobox selection, or a blank, or its text. A row named AbsRefID gets
                ' the selected abstract id. Otherwise a non-blank default is used, and failing
                ' that, FieldValue is left unchanged.
                For Each drRow In objbuffer.Rows

                    'Get default/blankable value
                    sDefault = IIf(IsDBNull(drRow.Item("FieldDefault")), String.Empty, drRow.Item("FieldDefault"))

                    ' In case finding, controls are named by the bare field number and are
                    ' searched in the main panel's sections, then in the alternate panel.
                    If g_pnlMain.Controls.Find(drRow.Item("FieldNumber"), True).Length > 0 Then
                        myCtl = g_pnlMain.Controls.Find(drRow.Item("FieldNumber"), True)(0)
                    ElseIf g_pnlAlternate.Controls.Find(drRow.Item("FieldNumber"), False).Length > 0 Then
                        myCtl = g_pnlAlternate.Controls.Find(drRow.Item("FieldNumber"), False)(0)
                    Else
                        myCtl = Nothing
                    End If

                    value = String.Empty
                    If Not (myCtl Is Nothing) Then

                        ' The type test compares full names exactly, so any other control type,
                        ' including a class derived from RPCombobox, is read through Text.
                        If myCtl.GetType.FullName = GetType(RPCombobox.RPCombobox).FullName Then

                            lstRPCboValue = CType(myCtl, RPCombobox.RPCombobox)

                            If Not lstRPCboValue.SelectedIndex = -1 Then
                                value = lstRPCboValue.SelectedItem.Value
                            Else
                                ' An unselected combobox writes a blank as wide as the field. For
                                ' example, FieldLength 3 gives three spaces rather than an empty
                                ' string.
                                value = Space(drRow.Item("FieldLength"))
                            End If

                        Else
                            value = myCtl.Text
                        End If

                        drRow.Item("FieldValue") = value

                    ElseIf String.Compare(drRow.Item("FieldName"), "AbsRefID", True) = 0 Then

                        drRow.Item("FieldValue") = g_iSelectedAbstract
                    Else
                        If Not String.IsNullOrEmpty(sDefault.Trim) Then
                            drRow.Item("FieldValue") = sDefault
                        End If
                    End If
                    value = String.Empty
                Next

                With objDBManager
                    ' On a locked abstract nothing is written and the function returns False. The
                    ' Done block is skipped, so the change flags stay set.
                    If Not absLock.IsAbstractLocked() Then
                        ' An id of 0 means the abstract has not been stored yet, so it is inserted
                        ' with the user's initials, status and record version. Otherwise the
                        ' existing record is updated.
                        If g_iSelectedAbstract = 0 Then
                            g_iSelectedAbstract = .SaveNewCaseFinding(g_iSelectedAbstract, objbuffer, g_UserInfo.Initials, g_iStatus, objApp.RecordVersion)
                            InitAbstractFields()
                        Else
                            g_iSelectedAbstract = .SaveAbstract(g_iSelectedAbstract, objbuffer, g_iStatus, False)
                            InitAbstractFields()
                        End If
                    Else
                        MessageBox.Show("Change cannot be saved " & vbCrLf & "Abstract " & g_iSelectedAbstract & " is locked by " & absLock.GetAbstractLockedBy())
                        ResetSaveStatus(status)
                        Return isErrorCheck
                    End If
                End With

            Else
                ' Audit controls carry a prefix before the field number. The audit buffer uses txt
                ' and cbo, and the others use adt, rec, dis, cls, typ and chk. Each search is
                ' limited to the panel's direct children.
                If g_bAudit Then
                    Dim missingclass As Boolean = False

                    ' Reset before the checkbox loop counts checked error boxes, so the total
                    ' passed to the save methods covers only this save.
                    g_iAuditErrorCount = 0

                    'GET VALUES FOR
                    '1)AUDIT buffer
                    For Each drRow In objAuditbuffer.Rows

                        'Get default/blankable value
                        sDefault = IIf(IsDBNull(drRow.Item("FieldDefault")), String.Empty, drRow.Item("FieldDefault"))

                        With g_pnlMain
                            ' The lookup tries txt, then cbo in the main panel, and then txt in
                            ' the alternate panel. The first match wins.
                            If .Controls.Find(String.Format("txt{0}", drRow.Item("FieldNumber")), False).Length > 0 Then
                                myCtl = .Controls.Find(String.Format("txt{0}", drRow.Item("FieldNumber")), False)(0)
                            ElseIf .Controls.Find(String.Format("cbo{0}", drRow.Item("FieldNumber")), False).Length > 0 Then
                                myCtl = .Controls.Find(String.Format("cbo{0}", drRow.Item("FieldNumber")), False)(0)
                            ElseIf g_pnlAlternate.Controls.Find(String.Format("txt{0}", drRow.Item("FieldNumber")), False).Length > 0 Then
                                myCtl = g_pnlAlternate.Controls.Find(String.Format("txt{0}", drRow.Item("FieldNumber")), False)(0)
                            Else
                                myCtl = Nothing
                            End If
                        End With

                        value = String.Empty
                        If Not (myCtl Is Nothing) Then

                            If myCtl.GetType.FullName = GetType(RPCombobox.RPCombobox).FullName Then

                                lstRPCboValue = CType(myCtl, RPCombobox.RPCombobox)

                                If lstRPCboValue.SelectedIndex <> -1 Then
                                    value = lstRPCboValue.SelectedItem.Value
                                Else
                                    ' Unlike the case-finding loop, an unselected audit combobox
                                    ' falls back to the field default before padding with spaces.
                                    If Not String.IsNullOrEmpty(sDefault.Trim) Then
                                        value = sDefault
                                    Else
                                        value = Space(drRow.Item("FieldLength"))
                                    End If
                                End If

                            Else
                                value = myCtl.Text
                                ' Blank or whitespace-only text is replaced by a non-blank
                                ' default, so clearing a defaulted field still saves the default.
                                If String.IsNullOrEmpty(value.ToString.Trim) AndAlso Not String.IsNullOrEmpty(sDefault.Trim) Then
                                    value = sDefault
                                End If
                            End If

                            drRow.Item("FieldValue") = value

                        ElseIf String.Compare(drRow.Item("FieldName"), "AbsRefID", True) = 0 Then
                            drRow.Item("FieldValue") = g_iSelectedAbstract
                        Else
                            If Not String.IsNullOrEmpty(sDefault.Trim) Then
                                drRow.Item("FieldValue") = sDefault
                            End If
                        End If
                        value = String.Empty
                    Next

                    With g_pnlMain
                        '2) AUDIT Computer buffer
                        For Each drRow In objACommbuffer.Rows

                            If .Controls.Find(String.Format("adt{0}", drRow.Item("FieldNumber")), False).Length > 0 Then
                                myCtl = .Controls.Find(String.Format("adt{0}", drRow.Item("FieldNumber")), False)(0)
                            Else
                                myCtl = Nothing
                            End If

                            If Not myCtl Is Nothing Then
                                value = myCtl.Text
                                If Not IsDBNull(value) Then
                                    drRow.Item("FieldValue") = value
                                End If

                            ElseIf String.Compare(drRow.Item("FieldName"), "AbsRefID", True) = 0 Then
                                drRow.Item("FieldValue") = g_iSelectedAbstract
                            End If

                        Next

                        '3) AUDIT Recommended buffer
                        For Each drRow In objRCommbuffer.Rows

                            If .Controls.Find(String.Format("rec{0}", drRow.Item("FieldNumber")), False).Length > 0 Then
                                myCtl = .Controls.Find(String.Format("rec{0}", drRow.Item("FieldNumber")), False)(0)
                            Else
                                myCtl = Nothing
                            End If

                            If Not myCtl Is Nothing Then
                                value = myCtl.Text
                                If Not IsDBNull(value) Then
                                    drRow.Item("FieldValue") = value
                                End If
                            ElseIf String.Compare(drRow.Item("FieldName"), "AbsRefID", True) = 0 Then

                                drRow.Item("FieldValue") = g_iSelectedAbstract
                            End If
                        Next

                        '4) AUDIT N Discrep buffer
                        For Each drRow In objDisbuffer.Rows

                            If .Controls.Find(String.Format("dis{0}", drRow.Item("FieldNumber")), False).Length > 0 Then
                                myCtl = .Controls.Find(String.Format("dis{0}", drRow.Item("FieldNumber")), False)(0)
                            Else
                                myCtl = Nothing
                            End If

                            If Not myCtl Is Nothing Then
                                ' A control named dis plus the field number must be an RPCombobox,
                                ' or the cast throws and the Catch block reports it.
                                lstRPCboValue = CType(myCtl, RPCombobox.RPCombobox)

                                If Not lstRPCboValue.SelectedIndex = -1 Then
                                    value = lstRPCboValue.SelectedItem.Value
                                Else
                                    value = Space(drRow.Item("FieldLength"))
                                End If
                                If Not IsDBNull(value) Then
                                    drRow.Item("FieldValue") = value
                                End If

                            ElseIf String.Compare(drRow.Item("FieldName"), "AbsRefID", True) = 0 Then
                                drRow.Item("FieldValue") = g_iSelectedAbstract
                            End If
                        Next

                        '5) AUDIT Classification buffer
                        For Each drRow In objClsbuffer.Rows
                            ' Reset on every row because the blank test below decides whether this
                            ' classification is missing.
                            value = String.Empty
                            If .Controls.Find(String.Format("cls{0}", drRow.Item("FieldNumber")), False).Length > 0 Then
                                myCtl = .Controls.Find(String.Format("cls{0}", drRow.Item("FieldNumber")), False)(0)
                            Else
                                myCtl = Nothing
                            End If

                            If Not (myCtl Is Nothing) Then
                                If myCtl.GetType.FullName = GetType(RPCombobox.RPCombobox).FullName Then
                                    lstRPCboValue = CType(myCtl, RPCombobox.RPCombobox)

                                    If lstRPCboValue.SelectedIndex <> -1 Then
                                        value = lstRPCboValue.SelectedItem.Value
                                    Else
                                        value = Space(drRow.Item("FieldLength"))
                                    End If

                                    drRow.Item("FieldValue") = value

                                End If
                            ElseIf String.Compare(drRow.Item("FieldName"), "AbsRefID", True) = 0 Then
                                drRow.Item("FieldValue") = g_iSelectedAbstract
                            End If

                            ' A blank classification counts as missing when its matching chk box
                            ' is checked. For example, an unselected cls12 with FieldLength 2
                            ' yields two spaces, which trim to empty. If chk12 is checked,
                            ' missingclass becomes True.
                            If String.IsNullOrEmpty(value.ToString.Trim) Then
                                If .Controls.Find(String.Format("chk{0}", drRow.Item("FieldNumber")), False).Length > 0 Then
                                    myCtl = .Controls.Find(String.Format("chk{0}", drRow.Item("FieldNumber")), False)(0)
                                Else
                                    myCtl = Nothing
                                End If

                                If Not (myCtl Is Nothing) AndAlso myCtl.GetType.FullName = GetType(CheckBox).FullName Then

                                    If CType(myCtl, CheckBox).Checked Then

                                        missingclass = True

                                    End If

                                End If
                            End If
                        Next

                        '6) AUDIT Types buffer
                        For Each drRow In objTypbuffer.Rows

                            If .Controls.Find(String.Format("typ{0}", drRow.Item("FieldNumber")), False).Length > 0 Then
                                myCtl = .Controls.Find(String.Format("typ{0}", drRow.Item("FieldNumber")), False)(0)
                            Else
                                myCtl = Nothing
                            End If

                            If Not (myCtl Is Nothing) Then
                                ' Type rows are written only from an RPCombobox, so a control of
                                ' any other type leaves FieldValue as it was.
                                If myCtl.GetType.FullName = GetType(RPCombobox.RPCombobox).FullName Then
                                    lstRPCboValue = CType(myCtl, RPCombobox.RPCombobox)

                                    If lstRPCboValue.SelectedIndex <> -1 Then
                                        value = lstRPCboValue.SelectedItem.Value
                                    Else
                                        value = Space(drRow.Item("FieldLength"))
                                    End If

                                    drRow.Item("FieldValue") = value

                                End If
                            ElseIf String.Compare(drRow.Item("FieldName"), "AbsRefID", True) = 0 Then

                                drRow.Item("FieldValue") = g_iSelectedAbstract
                            End If

                        Next

                        '7) AUDIT Checkboxes(E) buffer
                        For Each drRow In objErrbuffer.Rows
                            ' Each checked error box stores 1 and adds to the count, and each
                            ' unchecked box stores 0. Three checked boxes give g_iAuditErrorCount
                            ' 3.
                            If .Controls.Find(String.Format("chk{0}", drRow.Item("FieldNumber")), False).Length > 0 Then
                                myCtl = .Controls.Find(String.Format("chk{0}", drRow.Item("FieldNumber")), False)(0)
                            Else
                                myCtl = Nothing
                            End If

                            If Not myCtl Is Nothing Then
                                If myCtl.GetType.FullName = GetType(System.Windows.Forms.CheckBox).FullName Then
                                    If CType(myCtl, CheckBox).Checked Then
                                        value = 1
                                        g_iAuditErrorCount += 1
                                    Else
                                        value = 0
                                    End If
                                End If
                                If Not IsDBNull(value.ToString.Trim) Then
                                    drRow.Item("FieldValue") = value
                                End If

                            ElseIf String.Compare(drRow.Item("FieldName"), "AbsRefID", True) = 0 Then

                                drRow.Item("FieldValue") = g_iSelectedAbstract
                            End If
                        Next

                    End With

                    ' The stored status is read before validation because it decides whether the
                    ' classification check applies. It is also the status passed to the save.
                    g_iStatus = objDBManager.GetAuditAbstractStatus(CLng(g_iSelectedAbstract))

                    ' The check applies only when the caller asked for messages and the status is
                    ' F or FP. A caller passing False saves even with missing classifications.
                    If bShowMessage And (g_iStatus = AbstractStatus.F Or g_iStatus = AbstractStatus.FP) Then
                        'check E column
                        If missingclass Then
                            MessageBox.Show(My.Resources.MissingClassificationValues, My.Resources.SaveAuditAbstractTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            isErrorCheck = False
                            ' Nothing is written to the database on this path, so the change
                            ' flags stay set. The function returns False here.
                            ResetSaveStatus(status)
                            Return isErrorCheck
                        End If
                    End If

                    With objDBManager
                        If Not absLock.IsAbstractLocked() Then
                            ' g_bNew forces an insert even when an id is already set. It is
                            ' cleared afterwards so the next save updates that record.
                            If g_iSelectedAbstract = 0 Or g_bNew Then
                                g_iSelectedAbstract = .SaveNewAuditAbstract(g_iSelectedAbstract, objACommbuffer, objClsbuffer, objDisbuffer, _
                     objRCommbuffer, objTypbuffer, objErrbuffer, objAuditbuffer, g_UserInfo.Initials, g_iStatus, objApp.RecordVersion, g_iAuditErrorCount)
                                g_bNew = False
                            Else
                                g_iSelectedAbstract = .SaveAuditAbstract(g_iSelectedAbstract, objACommbuffer, objClsbuffer, objDisbuffer, _
                                    objRCommbuffer, objTypbuffer, objErrbuffer, objAuditbuffer, g_UserInfo.Initials, g_iStatus, g_iAuditErrorCount, False)
                            End If

                        Else
                            MessageBox.Show("Change cannot be saved " & vbCrLf & "Abstract " & g_iSelectedAbstract & " is locked by " & absLock.GetAbstractLockedBy())
                            ResetSaveStatus(status)
                            Return isErrorCheck
                        End If

                    End With

                Else

                    ' In normal mode there is no default fallback. Rows without a control keep
                    ' their value unless they are the AbsRefID row.
                    For Each drRow In objbuffer.Rows

                        If drRow.Item("FieldName").ToString.Trim.ToLower <> "rectype" Then
                            'Get default/blankable value
                            sDefault = IIf(IsDBNull(drRow.Item("FieldDefault")), String.Empty, drRow.Item("FieldDefault"))
                        End If

                        ' The main panel is searched recursively by the bare field number, as in
                        ' case finding.
                        If g_pnlMain.Controls.Find(drRow.Item("FieldNumber"), True).Length > 0 Then
                            myCtl = g_pnlMain.Controls.Find(drRow.Item("FieldNumber"), True)(0)
                        ElseIf g_pnlAlternate.Controls.Find(drRow.Item("FieldNumber"), False).Length > 0 Then
                            myCtl = g_pnlAlternate.Controls.Find(drRow.Item("FieldNumber"), True)(0)
                        Else
                            myCtl = Nothing
                        End If

                        If Not (myCtl Is Nothing) Then

                            If myCtl.GetType.FullName = GetType(RPCombobox.RPCombobox).FullName Then
                                lstRPCboValue = CType(myCtl, RPCombobox.RPCombobox)
                                If Not lstRPCboValue.SelectedIndex = -1 Then
                                    value = lstRPCboValue.SelectedItem.Value
                                Else
                                    value = Space(drRow.Item("FieldLength"))
                                End If
                            Else
                                value = myCtl.Text
                            End If
                            drRow.Item("FieldValue") = value

                        ElseIf String.Compare(drRow.Item("FieldName"), "AbsRefID", True) = 0 Then

                            drRow.Item("FieldValue") = g_iSelectedAbstract
                        End If
                        value = String.Empty
                    Next

                    'Check AbstractFields table to see if this is an M-Type records. 
                    MTypeRecordFields = objDBManager.GetMTypeRecordField()

                    'Check with most current records, which is gotten from the main panel recently (objbuffer), to compare to the current records in database
                    bIsMTypeRecord = IsMTypeRecord(g_iSelectedAbstract, objABuffer, objbuffer, objMTypeRecord)

                    ' The lock is checked after the M-type comparison but before the abstract is
                    ' added to the M-type list or saved. A locked abstract therefore changes
                    ' nothing in the database.
                    If absLock.IsAbstractLocked() Then
                        MessageBox.Show("Change cannot be saved " & vbCrLf & "Abstract " & g_iSelectedAbstract & " is locked by " & absLock.GetAbstractLockedBy())
                        ResetSaveStatus(status)
                        Return isErrorCheck
                    End If

                    'Add it to the MTypeRecord List
                    If bIsMTypeRecord Then

                        ' The abstract is listed before saving, using the id as it stood before
                        ' the save.
                        objDBManager.AddToMTypeRecordList(g_iSelectedAbstract)

                    End If

                    With objDBManager
                        ' If SaveAbstract returns 0, the update is treated as having found no
                        ' record and the buffer is inserted as new. For example, id 57 returning 0
                        ' leads to SaveNewAbstract, and its new id replaces 57.
                        If g_iSelectedAbstract = 0 Then
                            g_iSelectedAbstract = .SaveNewAbstract(g_iSelectedAbstract, objbuffer, g_UserInfo.Initials, g_iStatus, objApp.RecordVersion)
                            InitAbstractFields()
                        Else
                            g_iSelectedAbstract = .SaveAbstract(g_iSelectedAbstract, objbuffer, g_iStatus, False)
                            If g_iSelectedAbstract = 0 Then
                                'add the new record
                                g_iSelectedAbstract = .SaveNewAbstract(g_iSelectedAbstract, objbuffer, g_UserInfo.Initials, g_iStatus, objApp.RecordVersion)
                            End If
                            InitAbstractFields()
                        End If
                    End With

                    ' The abstract rows are already written when this logging runs. A logging
                    ' failure returns False and skips only the Done block's flag reset.
                    If bIsMTypeRecord Then
                        If Not LogMTypeRecordValue(objMTypeRecord) Then
                            MessageBox.Show("Could not save Abstracts due to having problem while recording 'M-Type Record Value' Change", "Saving Abstracts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            isErrorCheck = False
                            ResetSaveStatus(status)
                            Return isErrorCheck
                        End If
                    End If
                End If

            End If

            ' Reached only when one of the three branches has finished its save.
            isErrorCheck = True

            g_bRecvHemeWarning = False
Done:
            ' This block clears the change flags, so the form no longer treats the abstract as
            ' edited until the user changes it again.
            AbstractPlusMain.cboDisplayTypes.Enabled = True
            g_bAbstractChanged = False
            g_IsChanged = False
            ' InitAbstractFields above set it to fill the controls; later edits mark the abstract changed again.
            g_bLoadingAbstract = False

            ' The saved message is set before ResetSaveStatus because that method leaves the
            ' status text alone.
            status.tsStatus.Text = My.Resources.StatusLabelAbstractSaved
            ResetSaveStatus(status)

            ' This puts the caret back in the text box that was being edited. The control
            ' named by g_TBChangedName must be a TextBox, or the cast throws. Equals, as before
            ' any text box has changed (Nothing) '=' would match the unnamed labels.
            For Each ctl As Control In AbstractPlusMain.pnlText.Controls
                ' Debug.WriteLine calls are compiled only into builds that define DEBUG.
                Debug.WriteLine(vbNewLine + CStr(DateTime.Now) + " SaveAbstracts: myCtlName " + ctl.Name)
                If ctl.Name.Equals(g_TBChangedName) Then
                    Dim TBChanged As TextBox = CType(ctl, TextBox)
                    ' The caret position saved before the save is restored, since refreshing the
                    ' fields may have moved it.
                    TBChanged.SelectionStart = g_TBSelectionStart
                End If
            Next


            Return isErrorCheck
        Catch ex As Exception
            ' Any failure is shown, logged with the method's path, and rethrown, so callers see
            ' the exception rather than a False result.
            MessageBox.Show(ex.Message, "Saving Abstracts", MessageBoxButtons.OK)
            Log.Write("AbstractPlus\Abstract.SaveAbstracts", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Stops the marquee, hides the progress bar and restores the default cursor. It does not touch
    ''' the status text, so callers set that first if they need to.
    ''' </summary>
    Private Sub ResetSaveStatus(status As AbstractPlusMDI)
        With status
            .ProgressBar.Style = ProgressBarStyle.Continuous
            .ProgressBar.Visible = False
            .Cursor = Cursors.Default
        End With
    End Sub

#End Region


End Module
