' Fills the main and alternate abstract panels from the audit tables of the selected abstract, so
' the audit part of the form shows stored values. It copies the abstract buffer into seven audit
' buffers, has the database manager load them, then walks each table's rows. Each row's control is
' found by a prefix plus the row's field number (cbo, txt, adt, chk, cls, dis, rec, typ or the
' bare number). Text values are written into text boxes, combobox values are matched to a
' selection, and error rows set a check state. It shares module and global state: the loading flag
' read by change handlers, both panels, the new and audit-complete flags, and the patient name
' built at the end.
Imports AbstractPlus.Common
Imports AbstractPlus.DAL
Imports AbstractPlus.BLL
Imports AbstractPlus.Entities
Imports AbstractPlus.Utility
Imports AbstractPlus.XMLExchange
Imports AbstractPlus.RPCombobox
Imports System.Linq
Imports AbstractPlus.Uencr
Imports AbstractPlus.Logger

Partial Friend Module Abstract
    ''' <summary>
    ''' Needs objbuffer to hold the abstract's field table and g_iSelectedAbstract to name the
    ''' abstract, since both go to the loader. g_pnlMain and g_pnlAlternate must already hold the
    ''' field controls; a row with no matching control is skipped. An exception inside the Try is
    ''' logged and passed on to the caller.
    ''' </summary>
    Public Sub InitAuditAbstractFields()
        '******************************************************************************************************************************************
        '*    Name:  InitAuditAbstractFields()
        '*
        '*    Determines data type and then populates the appropriate controls for the audit fields
        '* 
        '******************************************************************************************************************************************
        Dim objString As String
        ' These three collect the values of field numbers 2230, 2240 and 2250 and feed the patient
        ' name built at the end; each stays empty when no such row fills it.
        Dim strAuditFirstName As String = String.Empty
        Dim strAuditMiddleName As String = String.Empty
        Dim strAuditLastName As String = String.Empty
        ' Holds the current row's FieldDefault, with DBNull turned into an empty string; every
        ' loop reassigns it at the top of each iteration, so a default never carries over to the
        ' next row.
        Dim strAuditDefault As String = String.Empty
        ' Extra characters allowed beyond FieldLength when a control's MaxLength is set: zero
        ' normally, two for the dashes added to a social field.
        Dim iLengthCollector As Integer = 0
        Dim AbstractLoaded As Boolean
        ' Shared by all loops. The first loop needs it to be Nothing at the start of each row,
        ' because it only searches for a txt control while ctl is still Nothing.
        Dim ctl As Control = Nothing
        Dim pan As Panel
        ' Set from Find results on the alternate panel, which are typed as Control; the assignment
        ' relies on implicit narrowing to ProgressBar.
        Dim ProgressBar As ProgressBar
        '**************************************************
        ' Load the Audit Abstract and display the results 
        '**************************************************
        ' The audit buffers have the abstract buffer's fields; each is filled from its own audit
        ' table by the load below.
        objAuditbuffer = objbuffer.Copy()
        ' Copy gives each buffer its own rows, so what the loader puts into one table does not
        ' show up in another table or in objbuffer.
        objACommbuffer = objbuffer.Copy()
        objRCommbuffer = objbuffer.Copy()
        objClsbuffer = objbuffer.Copy()
        objDisbuffer = objbuffer.Copy()
        objTypbuffer = objbuffer.Copy()
        objErrbuffer = objbuffer.Copy()
        ' The Boolean result decides whether any control is filled. When it is False, all row
        ' loops are skipped and the patient name stays empty. The copies and this call run before
        ' the Try, so an exception from them is not logged by this routine.
        AbstractLoaded = GlobalVariables.objDBManager.LoadAuditAbstract(g_iSelectedAbstract, objbuffer, objAuditbuffer, objACommbuffer, objRCommbuffer, objClsbuffer, objDisbuffer, objTypbuffer, objErrbuffer)
        ' The Find calls on this panel pass False for searchAllChildren, so only its direct
        ' children match; the progress bar lookups on the alternate panel pass True and also reach
        ' nested controls.
        pan = g_pnlMain
        Try
            ' Change handlers check this flag so that filling the controls below is not saved back
            ' as an edit. It is cleared at the end of the Try, and also before an exception is
            ' rethrown.
            g_bLoadingAbstract = True 'so that we don't resave the controls again
            ' Cleared before loading, so a name from an abstract shown earlier does not remain
            ' when this abstract has no value for field 2230.
            g_strPaientName = String.Empty
            If AbstractLoaded Then
                ' These locals refer to the same DataTable objects as the module buffers, so
                ' values written into rows, such as FieldLength, change the buffers themselves.
                ' The first loop reads objbuffer, which was also passed to the loader, and the
                ' common loop reads objAuditbuffer.
                Dim dtAudit As DataTable = objbuffer
                Dim dtAuditCommon As DataTable = objAuditbuffer
                Dim dtAbstractComm As DataTable = objACommbuffer
                Dim dtClass As DataTable = objClsbuffer
                Dim dtDisp As DataTable = objDisbuffer
                Dim dtRxhospCommon As DataTable = objRCommbuffer
                Dim dtType As DataTable = objTypbuffer
                ' OBJErrbuffer is the same variable as objErrbuffer, since Visual Basic
                ' identifiers ignore case.
                Dim dtErr As DataTable = OBJErrbuffer
                ' Shared by every loop and not reset between rows; each branch assigns it before
                ' it is used.
                Dim strAuditLocal As String = String.Empty
                '********************************************
                ' get all the FieldsInfo from the Audit table
                '********************************************
                If dtAudit.Rows.Count > 0 Then
                    ' The loop variable Row below is this same variable, because names ignore
                    ' case, so the loop overwrites this first-row assignment before it is read.
                    ' Each later table repeats the pattern.
                    Dim row As DataRow = dtAudit.Rows(0)
                    For Each Row In dtAudit.Rows
                        ' IIf evaluates both of its arguments, and the DBNull test picks the
                        ' result, so a DBNull default is stored as an empty string.
                        strAuditDefault = IIf(IsDBNull(Row("FieldDefault")), String.Empty, Row("FieldDefault"))
                        '************************************
                        ' Find the control for the current  
                        '************************************
                        If Row("FieldSection").ToString().ToUpper() = My.Resources.AuditSectionName And g_bNew Then
                            ' A combobox takes priority. For field 120 the name searched is
                            ' cbo120, and txt120 is tried only when no such combobox exists.
                            If pan.Controls.Find(String.Format("cbo{0}", Row("FieldNumber")), False).Length > 0 Then
                                ctl = pan.Controls.Find(String.Format("cbo{0}", Row("FieldNumber")), False)(0)
                            End If
                            '*******************************************
                            ' or a TextBox with this FieldNumber Exists
                            '********************************************
                            If ctl Is Nothing Then
                                If pan.Controls.Find(String.Format("txt{0}", Row("FieldNumber")), False).Length > 0 Then
                                    ctl = pan.Controls.Find(String.Format("txt{0}", Row("FieldNumber")), False)(0)
                                End If
                            End If
                            '***************************************
                            ' Found the control it is either a 
                            ' RPCombobox or a Standard Text Box
                            '***************************************
                            If Not ctl Is Nothing Then
                                ' Holds the value to show for this row: the user's initials for
                                ' field 570, otherwise the stored value, with DBNull shown as
                                ' empty.
                                Dim strInitials As String
                                '*********************************************************
                                ' Populate the Control with the data from the Abstract 
                                '*********************************************************
                                If Row("FieldNumber") = "570" Then
                                    strInitials = g_UserInfo.Initials
                                ElseIf IsDBNull(Row("FieldValue")) Then
                                    strInitials = String.Empty
                                Else
                                    strInitials = CStr(Row("FieldValue"))
                                End If
                                ' The name parts captured here are overwritten later in the same
                                ' iteration when the bare-number lookup below also finds a control
                                ' for the row.
                                Select Case Row("FieldNumber")
                                    Case "2230" : strAuditFirstName = strInitials
                                    Case "2240" : strAuditMiddleName = strInitials
                                    Case "2250" : strAuditLastName = strInitials
                                End Select
                                ' The type is compared by full name, so only an exact RPCombobox
                                ' takes the selection path; any other control, including a
                                ' subclass, has its Text set instead.
                                If ctl.GetType().FullName = GetType(RPCombobox.RPCombobox).FullName Then
                                    ' The index that Findstring returns for the value becomes the
                                    ' combobox selection.
                                    CType(ctl, RPCombobox.RPCombobox).SelectedIndex = CType(ctl, RPCombobox.RPCombobox).Findstring(strInitials)
                                Else
                                    '****************************
                                    ' Populate the standard Text  
                                    '****************************
                                    iLengthCollector = 0
                                    ' A social field is shown as groups of three, two and four
                                    ' digits. Example: 12345678 pads to 012345678 and displays as
                                    ' 012-34-5678. A value longer than nine characters keeps only
                                    ' its first nine, so 1234567890 becomes 123-45-6789. The test
                                    ' matches only if the resource holds the upper-case field
                                    ' name.
                                    If Row("FieldName").ToString().ToUpper() = My.Resources.SocialField And Not String.IsNullOrEmpty(strInitials) Then
                                        strInitials = strInitials.PadLeft(9, "0"c)
                                        strInitials = String.Format("{0}-{1}-{2}", strInitials.Substring(0, 3), strInitials.Substring(3, 2), strInitials.Substring(5, 4))
                                    End If
                                    ctl.Text = strInitials
                                End If
                            End If
                        End If
                        '*************************************************
                        ' If Audit Field has Default Text use it 
                        ' Else its not New or no Default is contained in 
                        ' the XML Value OK Override It
                        '*************************************************
                        If Not String.IsNullOrEmpty(IIf(IsDBNull(Row("FieldValue")), String.Empty, Row("FieldValue"))) Then
                            '**************************************************
                            ' Is Text Box Control exist
                            '**************************************************
                            If pan.Controls.Find(Row("FieldNumber"), False).Length > 0 Then
                                ' This second pass runs for every row with a non-empty value, new
                                ' abstract or not, and looks for a control named by the bare field
                                ' number with no prefix.
                                ctl = pan.Controls.Find(Row("FieldNumber"), False)(0)
                                If Not ctl Is Nothing Then
                                    If String.IsNullOrEmpty(Row("FieldValue")) Then
                                        If String.IsNullOrEmpty(strAuditDefault) Then
                                            strAuditLocal = String.Empty
                                        Else
                                            strAuditLocal = strAuditDefault
                                        End If
                                    Else
                                        strAuditLocal = Row("FieldValue")
                                    End If

                                    '******************************************************
                                    ' Need to load audit data here for specific formating
                                    '******************************************************
                                    Select Case Row("FieldNumber")
                                        Case "2230" : strAuditFirstName = strAuditLocal
                                        Case "2240" : strAuditMiddleName = strAuditLocal
                                        Case "2250" : strAuditLastName = strAuditLocal
                                    End Select
                                    '****************************************
                                    ' Madatory when figuring with controols
                                    '****************************************
                                    If ctl.GetType().FullName = GetType(RPCombobox.RPCombobox).FullName Then
                                        ' Same exact-type test as above: a bare-number control
                                        ' that is not an RPCombobox gets the text, with a social
                                        ' field formatted first.
                                        CType(ctl, RPCombobox.RPCombobox).SelectedIndex = CType(ctl, RPCombobox.RPCombobox).Findstring(strAuditLocal)
                                    Else
                                        iLengthCollector = 0
                                        If Row("FieldName").ToString().ToUpper() = My.Resources.SocialField And Not String.IsNullOrEmpty(strAuditLocal) Then
                                            strAuditLocal = strAuditLocal.PadLeft(9, "0"c)
                                            strAuditLocal = String.Format("{0}-{1}-{2}", strAuditLocal.Substring(0, 3), strAuditLocal.Substring(3, 2), strAuditLocal.Substring(5, 4))
                                        End If
                                        ctl.Text = strAuditLocal
                                    End If

                                    ' Only field numbers 2861 through 2930 are checked for
                                    ' protection. CInt throws on a non-numeric FieldNumber, and
                                    ' the Catch below then logs and rethrows. Example: field 2900
                                    ' with FieldProtected true disables its control and passes
                                    ' btn2900 and False to SetAbstractFieldsStatus.
                                    Select Case CInt(Row("FieldNumber"))
                                        Case CInt("2861") To CInt("2930")
                                            '*************************************************
                                            'If Abstract Audit is Protectedand Authored by Abstractor
                                            'Then Disable this Audit Control, and turn of the button
                                            '*************************************************
                                            If Row("FieldProtected") Then
                                                ctl.Enabled = False
                                                ' The button name is btn plus the field number
                                                ' converted to an integer, so leading zeros are
                                                ' dropped: a FieldNumber of 02900 gives btn2900.
                                                SetAbstractFieldsStatus("btn" & CInt(Row("FieldNumber")), False)
                                            End If
                                    End Select
                                End If
                            Else
                                '*********************************
                                ' Check the Alternate Abstract
                                '*********************************
                                If g_pnlAlternate.Controls.Find(Row("FieldNumber"), False).Length > 0 Then
                                    ' When the main panel has no control with the bare field
                                    ' number, the alternate panel is searched by the same name.
                                    ctl = g_pnlAlternate.Controls.Find(Row("FieldNumber"), False)(0)
                                    If Not ctl Is Nothing Then
                                        If String.IsNullOrEmpty(Row("FieldValue")) Then
                                            If String.IsNullOrEmpty(strAuditDefault) Then
                                                strAuditLocal = String.Empty
                                            Else
                                                strAuditLocal = strAuditDefault
                                            End If
                                        Else
                                            strAuditLocal = Row("FieldValue")
                                        End If
                                        'If String is NEW and Default value is empty 
                                        'And Audit Has Default Initials let's over ride
                                        If g_bNew AndAlso String.IsNullOrEmpty(strAuditLocal.Trim()) AndAlso Not String.IsNullOrEmpty(strAuditDefault) Then
                                            strAuditLocal = Row("FieldDefault")
                                        End If
                                        ' The alternate control is cast straight to TextBox, with
                                        ' no type test as on the main panel.
                                        CType(ctl, TextBox).Text = strAuditLocal
                                        ' A multiline text box has a progress bar named pb plus
                                        ' the field number, found at any depth in the alternate
                                        ' panel, that shows how much of MaxLength the text uses.
                                        If CType(ctl, TextBox).Multiline Then
                                            If g_pnlAlternate.Controls.Find(String.Format("pb{0}", Row("FieldNumber")), True).Length > 0 Then
                                                ProgressBar = g_pnlAlternate.Controls.Find(String.Format("pb{0}", Row("FieldNumber")), True)(0)
                                                If Not ProgressBar Is Nothing Then
                                                    ' The value is TextLength divided by MaxLength times
                                                    ' 100, rounded by CLng, then integer-divided by 1.
                                                    ' Example: 50 characters with a MaxLength of 200
                                                    ' gives 25; 1 character of 3 gives 33.33, which CLng
                                                    ' rounds to 33.
                                                    ProgressBar.Value = CLng(CType(ctl, TextBox).TextLength / CType(ctl, TextBox).MaxLength * 100) \ 1
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' The reset lets the next row's cbo and txt search run, since the txt
                        ' search only happens while ctl is Nothing. Without it, when no cbo
                        ' control matched, the previous row's control would receive the next row's
                        ' value.
                        ctl = Nothing
                    Next
                End If
                '*************************************************
                ' get all the FieldsInfo from the AuditCommon table
                '*************************************************
                If dtAuditCommon.Rows.Count > 0 Then
                    ' Common rows are filled whether or not the abstract is new, with no section
                    ' test as in the first table.
                    Dim row As DataRow = dtAuditCommon.Rows(0)
                    For Each Row In dtAuditCommon.Rows
                        strAuditDefault = IIf(IsDBNull(Row("FieldDefault")), String.Empty, Row("FieldDefault"))
                        '**************************************************************
                        ' Is there Audit Defualt Text before we display this feature 
                        '**************************************************************
                        If Not String.IsNullOrEmpty(IIf(IsDBNull(Row("FieldValue")), String.Empty, Row("FieldValue"))) Then

                            '***********************************************
                            ' Is Combo Box Control exist
                            '  Could be also a MaskEdit Control for Version 
                            '  2.9
                            '***********************************************
                            If pan.Controls.Find(String.Format("cbo{0}", Row("FieldNumber")), False).Length > 0 Then
                                ' Lookup order is cbo plus the field number, then txt on the main
                                ' panel, then txt on the alternate panel; only the first control
                                ' found is filled.
                                ctl = pan.Controls.Find(String.Format("cbo{0}", Row("FieldNumber")), False)(0)
                                If Not ctl Is Nothing Then
                                    If String.IsNullOrEmpty(Row("FieldValue")) Then
                                        If String.IsNullOrEmpty(strAuditDefault) Then
                                            strAuditLocal = String.Empty
                                        Else
                                            strAuditLocal = strAuditDefault
                                        End If
                                    Else
                                        strAuditLocal = Row("FieldValue")
                                    End If
                                    If ctl.GetType().FullName = GetType(RPCombobox.RPCombobox).FullName Then
                                        CType(ctl, RPCombobox.RPCombobox).SelectedIndex = CType(ctl, RPCombobox.RPCombobox).Findstring(strAuditLocal)
                                    Else
                                        ' Reset for each row, so the two extra characters for a
                                        ' social field never reach the next field's MaxLength.
                                        iLengthCollector = 0
                                        If Row("FieldName").ToString().ToUpper() = My.Resources.SocialField And Not String.IsNullOrEmpty(strAuditLocal) Then
                                            strAuditLocal = strAuditLocal.PadLeft(9, "0"c)
                                            strAuditLocal = String.Format("{0}-{1}-{2}", strAuditLocal.Substring(0, 3), strAuditLocal.Substring(3, 2), strAuditLocal.Substring(5, 4))
                                            ' Two more characters make room for the dashes: a
                                            ' FieldLength of 9 gives a MaxLength of 11, which fits
                                            ' 012-34-5678 exactly. In this branch a cbo control
                                            ' that is not an RPCombobox is cast to MaskedTextBox
                                            ' for a social field and to TextBox otherwise.
                                            iLengthCollector = 2
                                            CType(ctl, MaskedTextBox).MaxLength = (CInt(String.Format("{0}", Row("FieldLength"))) + iLengthCollector)
                                        Else
                                            ' Example: a FieldLength of 30 gives a MaxLength of
                                            ' 30, since iLengthCollector is zero here.
                                            CType(ctl, TextBox).MaxLength = (CInt(String.Format("{0}", Row("FieldLength"))) + iLengthCollector)
                                        End If
                                        ctl.Text = strAuditLocal
                                    End If
                                    ' Same protection rule as in the first table: a protected
                                    ' field in 2861 through 2930 disables its control and its btn
                                    ' button.
                                    Select Case CInt(Row("FieldNumber"))
                                        Case CInt("2861") To CInt("2930")
                                            '*************************************************
                                            'If Abstract Audit is Protectedand Authored by Abstractor
                                            'Then Disable this Audit Control, and turn of the button
                                            '*************************************************
                                            If Row("FieldProtected") Then
                                                ctl.Enabled = False
                                                SetAbstractFieldsStatus("btn" & CInt(Row("FieldNumber")), False)
                                            End If
                                    End Select
                                End If
                            ElseIf pan.Controls.Find(String.Format("txt{0}", Row("FieldNumber")), False).Length > 0 Then
                                '***********************************************
                                '  If the control is a TextBox
                                '************************************************
                                ctl = pan.Controls.Find(String.Format("txt{0}", Row("FieldNumber")), False)(0)
                                ' A main-panel txt control gets the text, with a social field
                                ' formatted, but its MaxLength is left unchanged.
                                If Not ctl Is Nothing Then
                                    iLengthCollector = 0
                                    If String.IsNullOrEmpty(Row("FieldValue")) Then
                                        If String.IsNullOrEmpty(strAuditDefault) Then
                                            strAuditLocal = String.Empty
                                        Else
                                            strAuditLocal = strAuditDefault
                                        End If
                                    Else
                                        strAuditLocal = Row("FieldValue")
                                    End If
                                    '**************************************
                                    ' Populate the standard Text  
                                    '**************************************                                   
                                    If Row("FieldName").ToString().ToUpper() = My.Resources.SocialField And Not String.IsNullOrEmpty(strAuditLocal) Then
                                        strAuditLocal = strAuditLocal.PadLeft(9, "0"c)
                                        strAuditLocal = String.Format("{0}-{1}-{2}", strAuditLocal.Substring(0, 3), strAuditLocal.Substring(3, 2), strAuditLocal.Substring(5, 4))
                                    End If
                                    ctl.Text = strAuditLocal
                                    ' Same protection rule as for the cbo branch above.
                                    Select Case CInt(Row("FieldNumber"))
                                        Case CInt("2861") To CInt("2930")
                                            '*************************************************
                                            'If Abstract Audit is Protectedand Authored by Abstractor
                                            'Then Disable this Audit Control, and turn of the button
                                            '*************************************************
                                            If Row("FieldProtected") Then
                                                ctl.Enabled = False
                                                SetAbstractFieldsStatus("btn" & CInt(Row("FieldNumber")), False)
                                            End If
                                    End Select
                                End If
                            Else '*****************************************
                                ' Check the Alternate Abstract Screen 
                                '*****************************************
                                If g_pnlAlternate.Controls.Find(String.Format("txt{0}", Row("FieldNumber")), False).Length > 0 Then
                                    ' For the common table the alternate panel is searched with
                                    ' the txt prefix, unlike the bare number used for the first
                                    ' table.
                                    ctl = g_pnlAlternate.Controls.Find(String.Format("txt{0}", Row("FieldNumber")), False)(0)

                                    If Not ctl Is Nothing Then
                                        If String.IsNullOrEmpty(Row("FieldValue")) Then
                                            If String.IsNullOrEmpty(strAuditDefault) Then
                                                strAuditLocal = String.Empty
                                            Else
                                                strAuditLocal = strAuditDefault
                                            End If
                                        Else
                                            strAuditLocal = Row("FieldValue")
                                        End If
                                        ' Here no social-number formatting and no default override
                                        ' for new abstracts take place, unlike the first table's
                                        ' alternate branch.
                                        CType(ctl, TextBox).Text = strAuditLocal
                                        If CType(ctl, TextBox).Multiline Then
                                            ' The progress bar here is named rpb plus the field
                                            ' number, not pb as for the first table; its
                                            ' percentage is computed the same way.
                                            If g_pnlAlternate.Controls.Find(String.Format("rpb{0}", Row("FieldNumber")), True).Length > 0 Then
                                                ProgressBar = g_pnlAlternate.Controls.Find(String.Format("rpb{0}", Row("FieldNumber")), True)(0)
                                                If Not ProgressBar Is Nothing Then
                                                    ProgressBar.Value = CLng(CType(ctl, TextBox).TextLength / CType(ctl, TextBox).MaxLength * 100) \ 1
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                '***************************************************
                ' Get all the FieldsInfo from the AbstractComm table
                '***************************************************
                If dtAbstractComm.Rows.Count > 0 Then
                    Dim row As DataRow = dtAbstractComm.Rows(0)
                    For Each Row In dtAbstractComm.Rows
                        strAuditDefault = IIf(IsDBNull(Row("FieldDefault")), String.Empty, Row("FieldDefault"))
                        '**************************************
                        ' Populate the standard Text  
                        ' What if this is a Date or Other than 
                        '  Text
                        '*************************************
                        If Not String.IsNullOrEmpty(IIf(IsDBNull(Row("FieldValue")), String.Empty, Row("FieldValue"))) AndAlso pan.Controls.Find(String.Format("adt{0}", Row("FieldNumber")), False).Length > 0 Then
                            ' Comment rows go only to adt controls on the main panel, and only
                            ' when the stored value is non-empty.
                            ctl = pan.Controls.Find(String.Format("adt{0}", Row("FieldNumber")), False)(0)
                            If Not ctl Is Nothing Then
                                ' The row's FieldLength is overwritten with 255. Because
                                ' dtAbstractComm is objACommbuffer itself, the change stays in the
                                ' module buffer after this routine returns.
                                Row("FieldLength") = 255
                                If String.IsNullOrEmpty(Row("FieldValue")) Then
                                    If String.IsNullOrEmpty(strAuditDefault) Then
                                        CType(ctl, TextBox).Text = String.Empty
                                    Else
                                        CType(ctl, TextBox).Text = strAuditDefault
                                    End If
                                Else
                                    CType(ctl, TextBox).Text = Row("FieldValue")
                                    ' Setting SelectionStart to 1 places the caret after the first
                                    ' character of the shown text.
                                    CType(ctl, TextBox).SelectionStart = 1
                                End If
                            End If
                        End If
                    Next
                End If
                '*****************************************
                ' get all the FieldsInfo from the ErrInfo
                '*****************************************
                If dtErr.Rows.Count > 0 Then
                    Dim Row As DataRow = dtErr.Rows(0)
                    For Each Row In dtErr.Rows
                        strAuditDefault = IIf(IsDBNull(Row("FieldDefault")), String.Empty, Row("FieldDefault"))
                        ' Error rows map to chk controls on the main panel, and only rows with a
                        ' non-empty value are used.
                        If Not String.IsNullOrEmpty(IIf(IsDBNull(Row("FieldValue")), String.Empty, Row("FieldValue"))) AndAlso pan.Controls.Find(String.Format("chk{0}", Row("FieldNumber")), False).Length > 0 Then
                            ctl = pan.Controls.Find(String.Format("chk{0}", Row("FieldNumber")), False)(0)
                            If Not ctl Is Nothing Then
                                If String.IsNullOrEmpty(Row("FieldValue")) Then
                                    If String.IsNullOrEmpty(strAuditDefault) Then
                                        strAuditLocal = String.Empty
                                    Else
                                        strAuditLocal = strAuditDefault
                                    End If
                                Else
                                    strAuditLocal = Row("FieldValue")
                                End If
                                ' Only an exact CheckBox type, compared by full name, has its
                                ' state set.
                                If ctl.GetType().FullName = GetType(CheckBox).FullName Then
                                    ' Any value other than True, such as 1 or Yes, unchecks the
                                    ' box.
                                    If strAuditLocal = "True" Then
                                        CType(ctl, CheckBox).CheckState = CheckState.Checked
                                    Else
                                        CType(ctl, CheckBox).CheckState = CheckState.Unchecked
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                '**********************************************************************
                ' Load the classification, disposition, record created and type fields
                '**********************************************************************
                If g_bAuditComplete Then
                    '*****************************************
                    ' get the FieldsInfo from thedtClass table
                    '*****************************************
                    If dtClass.Rows.Count > 0 Then
                        ' This table and the next three are read only when g_bAuditComplete is
                        ' set; otherwise their controls keep whatever they held before.
                        Dim Row As DataRow = dtClass.Rows(0)
                        For Each Row In dtClass.Rows
                            strAuditDefault = IIf(IsDBNull(Row("FieldDefault")), String.Empty, Row("FieldDefault"))
                            ' Classification rows select a matching entry in the cls control,
                            ' which is cast directly to RPCombobox.
                            If Not String.IsNullOrEmpty(IIf(IsDBNull(Row("FieldValue")), String.Empty, Row("FieldValue"))) AndAlso pan.Controls.Find(String.Format("cls{0}", Row("FieldNumber")), False).Length > 0 Then
                                ctl = pan.Controls.Find(String.Format("cls{0}", Row("FieldNumber")), False)(0)
                                If Not ctl Is Nothing Then
                                    ' FieldLength is set to 5 in the buffer row, as it is for type
                                    ' rows below.
                                    Row("FieldLength") = 5
                                    ' String.Format turns the stored value into text for
                                    ' Findstring, so a non-string column is matched by its string
                                    ' form.
                                    CType(ctl, RPCombobox.RPCombobox).SelectedIndex = CType(ctl, RPCombobox.RPCombobox).Findstring(String.Format("{0}", Row("FieldValue")))
                                End If
                            End If
                        Next
                    End If
                    '*********************************************
                    ' get the FieldsInfo from the dtDisp ample 1
                    '*********************************************
                    If dtDisp.Rows.Count > 0 Then
                        Dim Row As DataRow = dtDisp.Rows(0)
                        For Each Row In dtDisp.Rows
                            strAuditDefault = IIf(IsDBNull(Row("FieldDefault")), String.Empty, Row("FieldDefault"))
                            If Not String.IsNullOrEmpty(IIf(IsDBNull(Row("FieldValue")), String.Empty, Row("FieldValue"))) AndAlso pan.Controls.Find(String.Format("dis{0}", Row("FieldNumber")), False).Length > 0 Then
                                ' Disposition rows select a matching entry in the dis combobox;
                                ' their FieldLength is not changed.
                                ctl = pan.Controls.Find(String.Format("dis{0}", Row("FieldNumber")), False)(0)
                                If Not ctl Is Nothing Then
                                    CType(ctl, RPCombobox.RPCombobox).SelectedIndex = CType(ctl, RPCombobox.RPCombobox).Findstring(String.Format("{0}", Row("FieldValue")))
                                End If
                            End If
                        Next
                    End If
                    '******************************************
                    ' get the FieldsInfo from the dtRxHospCom
                    '******************************************
                    If dtRxhospCommon.Rows.Count > 0 Then
                        Dim Row As DataRow = dtRxhospCommon.Rows(0)
                        For Each Row In dtRxhospCommon.Rows
                            strAuditDefault = IIf(IsDBNull(Row("FieldDefault")), String.Empty, Row("FieldDefault"))
                            If Not String.IsNullOrEmpty(IIf(IsDBNull(Row("FieldValue")), String.Empty, Row("FieldValue"))) AndAlso pan.Controls.Find(String.Format("rec{0}", Row("FieldNumber")), False).Length > 0 Then
                                ' rec controls are filled like the adt controls above, including
                                ' the FieldLength of 255 written into the buffer and the caret
                                ' after the first character.
                                ctl = pan.Controls.Find(String.Format("rec{0}", Row("FieldNumber")), False)(0)
                                If Not ctl Is Nothing Then
                                    Row("FieldLength") = 255
                                    If String.IsNullOrEmpty(Row("FieldValue")) Then
                                        If String.IsNullOrEmpty(strAuditDefault) Then
                                            CType(ctl, TextBox).Text = String.Empty
                                        Else
                                            CType(ctl, TextBox).Text = strAuditDefault
                                        End If
                                    Else
                                        CType(ctl, TextBox).Text = Row("FieldValue")
                                        CType(ctl, TextBox).SelectionStart = 1
                                    End If
                                End If
                            End If
                        Next
                    End If
                    '******************************************
                    ' get the FieldsInfo from the dtTypeComm
                    '*****************************************
                    If dtType.Rows.Count > 0 Then
                        Dim Row As DataRow = dtType.Rows(0)
                        For Each Row In dtType.Rows
                            strAuditDefault = IIf(IsDBNull(Row("FieldDefault")), String.Empty, Row("FieldDefault"))
                            If Not String.IsNullOrEmpty(IIf(IsDBNull(Row("FieldValue")), String.Empty, Row("FieldValue"))) AndAlso pan.Controls.Find(String.Format("typ{0}", Row("FieldNumber")), False).Length > 0 Then
                                ' Type rows select a matching entry in the typ combobox through
                                ' objString, which this loop alone uses.
                                ctl = pan.Controls.Find(String.Format("typ{0}", Row("FieldNumber")), False)(0)
                                If Not ctl Is Nothing Then
                                    Row("FieldLength") = 5
                                    If String.IsNullOrEmpty(Row("FieldValue")) Then
                                        If String.IsNullOrEmpty(strAuditDefault) Then
                                            objString = String.Empty
                                        Else
                                            objString = strAuditDefault
                                        End If
                                    Else
                                        objString = Row("FieldValue")
                                    End If
                                    CType(ctl, RPCombobox.RPCombobox).SelectedIndex = CType(ctl, RPCombobox.RPCombobox).Findstring(objString)
                                End If
                            End If
                        Next
                    End If
                End If
            End If

            '**********************************************************
            ' This code assignes the global patient first name values
            ' which is then used to update the abstractor Info screen
            '*********************************************************
            If Not String.IsNullOrEmpty(strAuditFirstName) Then
                ' Example: parts Ann, B and Cole give "Ann, B Cole", with the field 2230 value
                ' first and followed by a comma. An empty middle part leaves two spaces, as in
                ' "Ann,  Cole". The name is built only when the field 2230 value is non-empty.
                g_strPaientName = String.Format("{0}, {1} {2}", strAuditFirstName, strAuditMiddleName, strAuditLastName)
            End If

            g_bLoadingAbstract = False
        Catch ex As Exception
            g_bLoadingAbstract = False
            ' The log entry holds the module and routine name and the exception message. The
            ' exception then goes to the caller, and controls filled before the failure keep their
            ' new values.
            Log.Write("AbstractPlus\Abstract.InitAuditAbstractFields", ex.Message, True)
            Throw ex
        End Try
    End Sub

End Module
