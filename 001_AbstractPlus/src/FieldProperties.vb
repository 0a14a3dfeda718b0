''' <summary>
''' Edits one field's layout entry. OK writes only the flagged changes, either to the audit list or
''' to the display-type list, depending on g_bAudit.
''' </summary>
Public Class FieldProperties
    ''' <summary>
    ''' Flag variables to tell the form to update the audit proctection, invisiblity, and labels.
    ''' </summary>
    Private bProChg, bInvChg, bValChg, bLblChg, bFMsgChg As Boolean
    ''' <summary>
    ''' The itemvalue to be passed into this form. a concatenation of %-delimited single-character codes and data.
    ''' The codes are below
    ''' </summary>
    ''' <remarks>Codes:
    ''' <list type="">    
    ''' <item> n=ItemNumber Number of item</item>
    ''' <item>l=Prompt Field Prompt</item>
    ''' <item>p=Protect Is field to be protected, boolean t/f</item>
    ''' <item>i=Invisible Is field to be hidden, boolean t/f</item>
    ''' <item>v=VAlue default Value</item> 
    ''' </list>
    ''' </remarks>
    Public Property strItemVal() As String
    ''' <summary>
    ''' Needed as public property to hide HIDPRE and ItemLength. Filled in by the calling form.
    ''' </summary>
    Public Property CurrentDisplayType() As Integer
    ''' <summary>
    ''' Needed as public property to prevent project from changing name
    ''' </summary>
    Public Property strFieldName() As String


    ''' <summary>
    ''' Set from the "n=" entry in Load. It stays 0 if strItemVal has none.
    ''' </summary>
    Private iNAACCRNum As Integer
    ''' <summary>
    ''' Control in which to set/get default value
    ''' </summary>
    Dim txtDefaultVal As Control
    ''' <summary>
    ''' Only flagged fields are written back. Protect and invisible are stored as the strings
    ''' "True"/"False", so Load's CBool can read them again.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim strTmp As String

        If g_bAudit Then 'update auditdisplay

            If bProChg Then
                'args in SetListItemValues: lstSelection, ItemKeyString, bReplaceOrDelete, strReplaceVal) `key can be a string of multiple keys delimited by %%
                If chkProtect.Checked = True Then
                    strTmp = "True"
                Else
                    strTmp = "False"
                End If
                SetListItemValues(ManageAuditDisplayTypes.lstSelectedDF, "p=", True, strTmp)
            End If

            If bInvChg Then
                'args in SetListItemValues: lstSelection, ItemKeyString, bReplaceOrDelete, strReplaceVal) `key can be a string of multiple keys delimited by %%
                If chkInvisible.Checked = True Then
                    strTmp = "True"
                Else
                    strTmp = "False"
                End If
                SetListItemValues(ManageAuditDisplayTypes.lstSelectedDF, "i=", True, strTmp)
            End If

            If bLblChg Then
                SetListItemValues(ManageAuditDisplayTypes.lstSelectedDF, "l=", True, (txtDefaultLbl.Text))
            End If
            If bValChg Then
                ' Compares exact type names. The control is always one of the ComboBox or TextBox
                ' built in Load.
                If txtDefaultVal.GetType().FullName = GetType(ComboBox).FullName Then
                    SetListItemValues(ManageAuditDisplayTypes.lstSelectedDF, "v=", True, CStr(CType(txtDefaultVal, ComboBox).SelectedValue))
                Else
                    SetListItemValues(ManageAuditDisplayTypes.lstSelectedDF, "v=", True, txtDefaultVal.Text.Trim)
                End If
            End If
            ' Needs a selected row in lstSelectedDF. SelectedIndex -1 would throw here.
            ManageAuditDisplayTypes.lstSelectedDF.Items(ManageAuditDisplayTypes.lstSelectedDF.SelectedIndex).value = strItemVal
        Else 'changes via manage display types

            If bProChg Then
                'args in SetListItemValues: lstSelection, ItemKeyString, bReplaceOrDelete, strReplaceVal) `key can be a string of multiple keys delimited by %%
                If chkProtect.Checked = True Then
                    strTmp = "True"
                Else
                    strTmp = "False"
                End If
                SetListItemValues(ManageDisplayTypes.lstSelectedDF, "p=", True, strTmp)
            End If
            If bInvChg Then
                'args in SetListItemValues: lstSelection, ItemKeyString, bReplaceOrDelete, strReplaceVal) `key can be a string of multiple keys delimited by %%
                If chkInvisible.Checked = True Then
                    strTmp = "True"
                Else
                    strTmp = "False"
                End If
                SetListItemValues(ManageDisplayTypes.lstSelectedDF, "i=", True, strTmp)
            End If
            If bLblChg Then
                SetListItemValues(ManageDisplayTypes.lstSelectedDF, "l=", True, (txtDefaultLbl.Text))
            End If
            If bValChg Then
                If txtDefaultVal.GetType().FullName = GetType(ComboBox).FullName Then
                    SetListItemValues(ManageDisplayTypes.lstSelectedDF, "v=", True, Trim(CStr(CType(txtDefaultVal, ComboBox).SelectedValue)))
                Else
                    SetListItemValues(ManageDisplayTypes.lstSelectedDF, "v=", True, txtDefaultVal.Text.Trim)
                End If
            End If
            ManageDisplayTypes.lstSelectedDF.Items(ManageDisplayTypes.lstSelectedDF.SelectedIndex).value = strItemVal
        End If
        If bFMsgChg Then
            ' Single quotes are doubled, so O'Brien is passed as O''Brien.
            objDBManager.UpdateFieldMessage(txtFieldMessage.Text.Trim.Replace("'", "''"), iNAACCRNum)
        End If
        ' Set even when no flag changed.
        g_bUpdateDBMwAbs = True
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub chkProtect_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkProtect.CheckedChanged
        bProChg = True
    End Sub

    Private Sub chkInvisible_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkInvisible.CheckedChanged
        bInvChg = True
    End Sub
    Private Sub FieldProperties_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Focus goes back to whichever list form OK would have written to.
        MyBase.Dispose()
        If g_bAudit Then
            ManageAuditDisplayTypes.Focus()
        Else
            ManageDisplayTypes.Focus()
        End If
    End Sub
    Private Sub FieldProperties_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim iSubElems As Integer
        Dim ItemEntries() As String
        Dim strTmp As String = String.Empty


        ' Element 0 is skipped by both loops below. Each later entry must hold at least one
        ' character, and the data starts at offset 2, so "n=150" yields "150".
        ItemEntries = strItemVal.Split("%")


        'find itemnumber for things
        For iSubElems = 1 To UBound(ItemEntries) 'Note Ubound returns index number of last element in array (0 based)
            If ItemEntries(iSubElems).ToString.Trim.Substring(0, 1) = "n" Then
                iNAACCRNum = CInt(ItemEntries(iSubElems).ToString.Substring(2))
            End If
        Next

        '''''Create TextBox and parent to the textbox'''''
        Dim tempTextBox As TextBox
        Dim tempComboBox As ComboBox
        ' Prompt type "T" gets a drop-down restricted to lookup rows. Any other type gets a
        ' free-text box.
        If String.Format("{0}", objNAACCRLayout.Rows(objNAACCRDict.GetIndexByNAACCRNumber(iNAACCRNum)).Item("FieldPromptType")) = "T" Then
            tempComboBox = New ComboBox
            With tempComboBox
                .Top = 168
                .Left = 15
                .Height = 21
                .Width = 315
                .DropDownStyle = ComboBoxStyle.DropDownList 'user can only choose items in list
                Try
                    ' If the lookup fails, the error is shown and logged, and Load continues with
                    ' an empty drop-down.
                    .DataSource = objLookupHandler.GetLookup(iNAACCRNum, objNAACCRLayout.Rows(objNAACCRDict.GetIndexByNAACCRNumber(iNAACCRNum)).Item("FieldPromptIndex"))
                Catch ex As Exception
                    Dim msg As String = String.Format("{0} {1}{2}{3}", My.Resources.MissingTable, objNAACCRLayout.Rows(objNAACCRDict.GetIndexByNAACCRNumber(iNAACCRNum)).Item("FieldPromptIndex"), vbCrLf, My.Resources.MissingTable2)
                    MessageBox.Show(msg, My.Resources.MissingTableTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Logger.Log.Write("Error in FieldProperties:Load " & vbCrLf & msg & ex.Message, True, False)
                End Try

                .DisplayMember = My.Resources.ColumnHeaderLabelField 'must correspond to a field in the lookup
                .ValueMember = "Value"
                ' Nothing is preselected until a "v=" entry sets SelectedValue.
                .SelectedIndex = -1
                .Sorted = False 'do not sort
                ' The list is 100 pixels wider than the box, so 415.
                .DropDownWidth = .Width + 100
                .Anchor = (AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right)
                .AccessibleRole = AccessibleRole.ComboBox
                .TabStop = True
                .TabIndex = 4
                .Visible = True
            End With
            ' Handlers are attached before the value loop below, so loading a "v=" entry can
            ' already set bValChg.
            AddHandler tempComboBox.SelectedValueChanged, Sub() SetValueChageFlag()
            txtDefaultVal = tempComboBox
        Else
            tempTextBox = New TextBox
            With tempTextBox
                .Top = 168
                .Left = 15
                .Height = 21
                .Width = 315
                .Anchor = (AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right)
                .AccessibleRole = AccessibleRole.Text
                .TabStop = True
                .TabIndex = 4
                .Visible = True
                ' Typed text is forced to upper case.
                .CharacterCasing = CharacterCasing.Upper
                If objNAACCRLayout.Rows(objNAACCRDict.GetIndexByNAACCRNumber(iNAACCRNum)).Item("FieldName").ToString.ToUpper = My.Resources.SocialField Then
                    ' This field allows two characters beyond FieldLength, e.g. 9 becomes 11.
                    .MaxLength = objNAACCRLayout.Rows(objNAACCRDict.GetIndexByNAACCRNumber(iNAACCRNum)).Item("FieldLength") + 2
                Else
                    .MaxLength = objNAACCRLayout.Rows(objNAACCRDict.GetIndexByNAACCRNumber(iNAACCRNum)).Item("FieldLength") 'ItemLength
                End If
            End With
            AddHandler tempTextBox.TextChanged, Sub() SetValueChageFlag()
            txtDefaultVal = tempTextBox
        End If
        Me.Controls.Add(txtDefaultVal)


        'pick up and display values from the string
        'For each element of the array, loop through a case select 
        For iSubElems = 1 To UBound(ItemEntries)

            ' Unlike the "n" search above, the entry is not trimmed first, so a leading space
            ' makes the code fall through every case.
            Select Case ItemEntries(iSubElems).ToString.Substring(0, 1)

                Case "v"
                    If txtDefaultVal.GetType().FullName = GetType(ComboBox).FullName Then
                        CType(txtDefaultVal, ComboBox).SelectedValue = ItemEntries(iSubElems).ToString.Substring(2)
                    Else
                        txtDefaultVal.Text = ItemEntries(iSubElems).ToString.Substring(2)
                    End If
                Case "l"
                    ' This assignment fires TextChanged, so bLblChg is set even without a user
                    ' edit.
                    txtDefaultLbl.Text = ItemEntries(iSubElems).ToString.Substring(2)
                Case "p"
                    ' CBool accepts "True"/"False" or numbers. Other text, such as "t", throws.
                    If CBool(ItemEntries(iSubElems).ToString.Substring(2)) Then
                        chkProtect.Checked = True
                    Else
                        chkProtect.Checked = False
                    End If
                Case "i"
                    If CBool(ItemEntries(iSubElems).ToString.Substring(2)) Then
                        chkInvisible.Checked = True
                    Else
                        chkInvisible.Checked = False

                    End If
            End Select
        Next
        ' The field's current message, as opposed to the default one below.
        txtFieldMessage.Text = GetPrompt(iNAACCRNum, False).Trim
        txtDefaultMsg.Text = GetPrompt(iNAACCRNum, True).Trim

        ' Fields whose name contains PROJECT keep their label locked.
        If strFieldName.ToUpper.IndexOf("PROJECT") >= 0 Then 'only allow changes to field name or labels for non user-defined fields
            txtDefaultLbl.Enabled = False
        End If


        ' Fields protected in the layout are forced protected, and the user cannot clear it.
        ' Setting Checked can fire CheckedChanged and set bProChg.
        If objNAACCRLayout.Rows(objNAACCRDict.GetIndexByNAACCRNumber(iNAACCRNum)).Item("FieldProtected") = True Then
            chkProtect.Checked = True
            chkProtect.Enabled = False
        End If

        ' This check runs after the protected check above, so type "X" overrides it. It clears and
        ' locks protect, invisible and the default value.
        If String.Format("{0}", objNAACCRLayout.Rows(objNAACCRDict.GetIndexByNAACCRNumber(iNAACCRNum)).Item("FieldPromptType")) = "X" Then
            chkProtect.Checked = False
            chkInvisible.Checked = False
            chkProtect.Enabled = False
            chkInvisible.Enabled = False
            txtDefaultVal.Enabled = False
        End If

    End Sub

    Private Sub txtDefaultLbl_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtDefaultLbl.TextChanged
        bLblChg = True
    End Sub

    ''' <summary>
    ''' Checking or unchecking both reload the default message and flag it for saving.
    ''' </summary>
    Private Sub chkDefualtFieldMsg_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDefualtFieldMsg.CheckedChanged
        txtFieldMessage.Text = GetPrompt(iNAACCRNum, True).Trim
        bFMsgChg = True
    End Sub

    Private Sub txtFieldMessage_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFieldMessage.TextChanged
        bFMsgChg = True
    End Sub


    Private Sub SetValueChageFlag()
        bValChg = True
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "24")
    End Sub
End Class
