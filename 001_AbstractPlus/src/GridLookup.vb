Imports System.Text

Imports AbstractPlus.Abstract
Imports AbstractPlus.Common
Imports AbstractPlus.GlobalVariables
Imports AbstractPlus.Logger

Public Class GridLookup

    Private _sTableName As String
    Private _sCurrentSelection As String
    Private _sFunctionName As String
    Private _sFieldLabel As String
    Private _iItemNo As Integer

    Private bSetup As Boolean

    Public Property sFunctionName As String
        Get
            Return _sFunctionName
        End Get
        Set (value As String)
            _sFunctionName = value
        End Set
    End Property

    Public Property ItemNumber As Integer
        Get
            Return _iItemNo
        End Get
        Set (value As Integer)
            _iItemNo = value
        End Set
    End Property

    Public Property sCurrentSelection As String
        Get
            Return _sCurrentSelection
        End Get
        Set (value As String)
            _sCurrentSelection = value
        End Set
    End Property

    Public Property sTableName As String
        Get
            Return _sTableName
        End Get
        Set (value As String)
            _sTableName = value
        End Set
    End Property

    Public Property sFieldLabel As String
        Get
            Return _sFieldLabel
        End Get
        Set (value As String)
            _sFieldLabel = value
        End Set
    End Property

    Private Sub GridLookup_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes the form as soon as it closes and returns focus to the main window.
        MyBase.Dispose()
        AbstractPlusMain.Focus()
    End Sub

    Private Sub GridLookup_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub GridLookup_Load(sender As Object, e As EventArgs) Handles Me.Load

        AbstractPlusMDI.Cursor = Cursors.WaitCursor
        ' While True, bSetup blocks TextChanged, double-click and Enter on the grid from querying
        ' or returning a value during layout.
        bSetup = True

        lblHemeDB.Text = My.Resources.GridLookupHistHemeMsg
        lblHemeDB2.Text = My.Resources.GridLookupHistHemeMsg2

        grpMain.Text = String.Format("{0}{1}", My.Resources.GridLookUpSelect, sFieldLabel)
        Me.Text = String.Format("{0}{1}", My.Resources.GridLookUpCode, sFieldLabel)

        ' And and AndAlso share precedence, so this is (three name checks) AndAlso Not
        ' GetGridLookupValues(). For PrimarySite, Histology2 and Histology3 the grid is not filled
        ' here. For every other name, a failed load closes the form before any layout runs.
        If sFunctionName.ToUpper <> "PrimarySite".ToUpper And
           sFunctionName.ToUpper <> "Histology3".ToUpper And
           sFunctionName.ToUpper <> "Histology2".ToUpper AndAlso Not GetGridLookupValues() Then
            Me.Close()
        Else
            If sFunctionName.ToUpper <> "Histology3".ToUpper Then
                lblHemeDB.Visible = False
                lblHemeDB2.Visible = False
                btnHemeDB.Visible = False
                lblHemebtn.Visible = False
                btnHelp.Visible = False
                grpMain.Top = 5
                grpMain.Height = Me.Height - (grpMain.Top + 40)

                tblItems.Height = grpMain.Height - (tblItems.Top + 10)
            Else
                lblHemeDB.Visible = True
                lblHemeDB2.Visible = True
                btnHemeDB.Visible = True
                lblHemebtn.Visible = True
                btnHelp.Visible = True
                txtSizer.Text = My.Resources.GridLookupHistHemeMsg
                Dim nLines As Integer
                With txtSizer
                    .Width = lblHemeDB.Width
                    .Multiline = True
                    .WordWrap = True
                    ' The hidden multiline txtSizer is set to the label's width so EM_GETLINECOUNT
                    ' reports how many lines the message wraps to. Each line counts as 14.6 px,
                    ' plus one spare line: 3 lines gives 14.6 * 4 = 58.4, stored as 58.
                    nLines = SendMessageINT(.Handle.ToInt32, EM_GETLINECOUNT, 0, IntPtr.Zero)
                    lblHemeDB.Height = 14.6 * (nLines + 1)
                    btnHemeDB.Top = lblHemeDB.Top + lblHemeDB.Height + 5
                    lblHemebtn.Top = lblHemeDB.Top + lblHemeDB.Height + 12
                    lblHemeDB2.Top = btnHemeDB.Top + btnHemeDB.Height + 5
                    ' Centres the button and its caption label as one block with a 6 px gap
                    ' between them. The Double result is rounded when assigned to Left.
                    btnHemeDB.Left = (Me.Width - (btnHemeDB.Width + lblHemebtn.Width + 6)) / 2
                    lblHemebtn.Left = btnHemeDB.Left + btnHemeDB.Width + 6
                End With

                txtSizer.Text = My.Resources.GridLookupHistHemeMsg2
                With txtSizer
                    .Width = lblHemeDB2.Width
                    nLines = SendMessageINT(.Handle.ToInt32, EM_GETLINECOUNT, 0, IntPtr.Zero)
                    ' This label gets no spare line: 2 lines gives 29.2, stored as 29.
                    lblHemeDB2.Height = (14.6 * nLines)
                End With

                ' The grid group is placed after both message labels, so it must stay after their
                ' heights are set.
                grpMain.Top = lblHemeDB2.Top + lblHemeDB2.Height + 5

                grpMain.Height = Me.Height - (grpMain.Top + 40)
                tblItems.Height = grpMain.Height - (tblItems.Top + 10)
            End If

            bSetup = False

            txtSearch.Text = String.Empty
            txtSearch.Focus()
        End If

        AbstractPlusMDI.Cursor = Cursors.Default
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        GetGridLookupValues()
    End Sub

    Public Function GetGridLookupValues() As Boolean
        If String.IsNullOrEmpty(sFunctionName) Then
            Return False
        End If

        Dim dt As DataTable
        Dim bCPHMance As Boolean = False
        Try
            ' Field numbers from 9000 to 9979 set bCPHMance, which is passed to the generic
            ' lookup.
            If g_strFieldName >= 9000 And g_strFieldName < 9980 Then bCPHMance = True Else bCPHMance = False

            Select Case sFunctionName.ToUpper
                Case "SpecialGeneric".ToUpper
                    dt = objLookupHandler.GetGridLookup(sTableName, txtSearch.Text, bCPHMance).Tables(0)
                    tblItems.DataSource = dt
                    tblItems.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    If dt.Rows.Count > 0 Then
                        tblItems.AutoResizeColumn(0, DataGridViewAutoSizeColumnMode.AllCells)
                    End If
                Case "County".ToUpper
                    Dim StateCode As String
                    Dim sSpecChar As String
                    ' Item 1840 looks up counties by the current state and every other item by the
                    ' diagnosis state. With no state, nothing is queried and False is returned,
                    ' which closes the form during load.
                    If _iItemNo = 1840 Then
                        StateCode = General.GetAbstractValues(objNAACCRDict.GetNAACCRNumberByFieldName("CurrState"), True, False).Trim
                    Else
                        StateCode = General.GetAbstractValues(objNAACCRDict.GetNAACCRNumberByFieldName("DxState"), True, False).Trim
                    End If

                    If String.IsNullOrEmpty(StateCode) Then
                        MessageBox.Show(My.Resources.CountyLookupErr, My.Resources.GridLookUpCountyTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If

                    If Not String.IsNullOrEmpty(txtSearch.Text) Then
                        sSpecChar = txtSearch.Text
                    Else
                        sSpecChar = String.Empty
                    End If
                    ' An empty search uses the overload without a filter.
                    If String.IsNullOrEmpty(sSpecChar) Then
                        dt = objDBManager.GetCountyKeys(StateCode)
                    Else
                        dt = objDBManager.GetCountyKeys(StateCode, sSpecChar)
                    End If

                    tblItems.DataSource = dt
                    tblItems.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    If dt.Rows.Count > 0 Then
                        tblItems.AutoResizeColumn(0, DataGridViewAutoSizeColumnMode.AllCells)
                    End If
                Case "PrimarySite".ToUpper
                    dt = objDBManager.GetPSiteKeys(txtSearch.Text)
                    tblItems.DataSource = dt
                    tblItems.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    tblItems.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

                    If dt.Rows.Count > 0 Then
                        tblItems.AutoResizeColumn(0, DataGridViewAutoSizeColumnMode.AllCells)
                    End If
                Case "Histology2".ToUpper
                    dt = objDBManager.GetHistTypeICDO2Keys(txtSearch.Text)

                    tblItems.DataSource = dt
                    tblItems.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    tblItems.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

                    If dt.Rows.Count > 0 Then
                        tblItems.AutoResizeColumn(0, DataGridViewAutoSizeColumnMode.AllCells)
                    End If
                Case "Histology3".ToUpper
                    dt = objDBManager.GetHistTypeICDO3Keys(txtSearch.Text, False)

                    tblItems.DataSource = dt
                    tblItems.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    tblItems.AutoResizeRows()
                    If dt.Rows.Count > 0 Then
                        tblItems.AutoResizeColumn(0, DataGridViewAutoSizeColumnMode.AllCells)
                    End If
                Case "107|STAGE2018LOOKUP".ToUpper
                    TNM9_Method.TNM9_GetSchemaIndex(58)

                Case Else
                    dt = objLookupHandler.GetGridLookup(sTableName, txtSearch.Text, bCPHMance).Tables(0)
                    If IsNothing(dt) Then
                        Return True
                    End If
                    tblItems.DataSource = dt
                    tblItems.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    If dt.Rows.Count > 0 Then
                        tblItems.AutoResizeColumn(0, DataGridViewAutoSizeColumnMode.AllCells)
                    End If
            End Select
            Return True
        Catch ex As Exception
            MessageBox.Show(My.Resources.ContactSupportMsg, My.Resources.ContactSupportTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Log.Write("Error in CreateAuditAbstractFields " & ex.Message, True, False)
        End Try
    End Function

    Private Sub tblItems_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles tblItems.CellDoubleClick
        ' Ignores double-clicks while the form is still being laid out.
        If bSetup Then Exit Sub
        ReturnSelection()
    End Sub

    Private Sub ReturnSelection()
        Dim sTableRowCode As String = String.Empty
        Dim sTableRowValue As String = String.Empty

        If tblItems.RowCount > 0 Then
            ' Formatting with {0} turns a null or DBNull cell into an empty string.
            sTableRowCode = String.Format("{0}", tblItems.CurrentRow.Cells(0).Value)
            sTableRowValue = String.Format("{0}", tblItems.CurrentRow.Cells(1).Value)
        End If

        If sTableRowCode <> String.Empty Then
            Dim sPrefix As String
            Dim sSuffix As String
            ' Only codes containing a dash are range candidates, and HOSPCODES rows are never
            ' treated as ranges.
            If sTableName.ToUpper <> "HOSPCODES" AndAlso sTableRowCode.IndexOf("-") > -1 Then
                sPrefix = String.Empty
                sSuffix = String.Empty
                If IsRangeCode(sTableRowCode.Trim, sPrefix, sSuffix) Then
                    ' InputBox returns an empty string on Cancel, so cancelling clears the code
                    ' instead of keeping the range text.
                    Dim sInputDialog As String = InputBox("Please enter a value between " & sPrefix & " and " & sSuffix,
                                                          "Value range between " & sPrefix & " and " & sSuffix)
                    If sInputDialog.Trim <> "" Then
                        ' Bounds are inclusive. For 8000-8005, "8003" is accepted and "8006" is
                        ' rejected. The typed text is stored as entered, not reformatted.
                        If IsNumeric(sInputDialog) AndAlso
                           CDbl(sInputDialog) >= Double.Parse(sPrefix) AndAlso
                           CDbl(sInputDialog) <= Double.Parse(sSuffix) Then
                            sTableRowCode = sInputDialog
                        Else
                            MessageBox.Show("Invalid value" & vbCrLf & _
                                       "Please enter a value between " & sPrefix & " and " & sSuffix,
                                       "Value range", MessageBoxButtons.OK)
                            ' A rejected value leaves the dialog open so the user can pick again.
                            Exit Sub
                        End If
                    Else
                        sTableRowCode = ""
                    End If
                End If
                ' Close does not end this method: the tag trimming and the field update below
                ' still run.
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If

            ' For tags 522 and 420 only the first four characters are kept; a shorter code (or the
            ' empty one a cancelled range leaves) is kept whole.
            Select Case g_Control.Tag
                Case "522"
                    sTableRowCode = Mid(sTableRowCode, 1, 4)
                Case "420"
                    sTableRowCode = Mid(sTableRowCode, 1, 4)
            End Select
        End If
        ' With no rows or an empty code, an empty value is written to the field.
        UpdateAbstractFieldData(sTableRowCode, g_strFieldName, False, True, "")
        Me.Close()
    End Sub

    ''' <summary>
    ''' In reverse mode the trailing digits are collected back to front and then reversed: "ABC12"
    ''' gives "12". In forward mode the leading digits are collected: "34XY" gives "34".
    ''' </summary>
    Private Function extractNumber(ByVal selectedCode As String, ByVal isReverse As Boolean) As String

        Dim sbReturnVal As New StringBuilder

        Try
            Dim arrCode As Object = selectedCode.ToCharArray

            If isReverse = True Then

                ' for front part of the ranged code
                For inx As Integer = arrCode.Length To 1 Step -1

                    If IsDigitsOnly(arrCode(inx - 1).ToString) = True Then

                        sbReturnVal.Append(arrCode(inx - 1))
                    Else
                        ' IsRangeCode calls reverse mode only with a prefix holding a non-digit,
                        ' so the scan always stops here and the digits come back in order.
                        Return reverseString(sbReturnVal.ToString)
                    End If
                Next
            Else

                ' for end part of the ranged code
                Dim inx As Integer = 0
                While inx < arrCode.Length
                    If IsDigitsOnly(arrCode(inx).ToString) = True Then
                        sbReturnVal.Append(arrCode(inx))
                    Else
                        Return sbReturnVal.ToString
                    End If
                    inx += 1
                End While
            End If

            Return sbReturnVal.ToString

        Catch ex As Exception
            Throw (ex)
        End Try

    End Function

    Private Function reverseString(ByVal selectedCode As String) As String

        Dim sbReturnVal As New StringBuilder

        Try
            Dim arrCode As Object = selectedCode.ToCharArray

            ' for entire String
            For inx As Integer = arrCode.Length To 1 Step -1
                sbReturnVal.Append(arrCode(inx - 1))
            Next

            Return sbReturnVal.ToString

        Catch ex As Exception
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' A code is a range only if it is longer than 3 characters after trimming, its first dash is
    ''' not the first character, and both sides yield digits. "8000-8005" gives 8000 and 8005.
    ''' "C18-C20" fails because the suffix does not start with a digit.
    ''' </summary>
    Private Function IsRangeCode(ByVal selectedCode As String, ByRef prefix As String, ByRef suffix As String) As Boolean

        Try
            Dim arrRangedCode As Object = selectedCode.ToCharArray
            If selectedCode.Trim.Length > 3 Then
                ' find a dash
                Dim dashLocation As Integer = selectedCode.IndexOf("-")
                If dashLocation > 0 Then
                    prefix = selectedCode.Substring(0, dashLocation).Trim
                    suffix = selectedCode.Substring(dashLocation + 1, selectedCode.Length - (dashLocation + 1)).Trim
                    If IsDigitsOnly(prefix) = False Then
                        ' extract number from the string navigating from the back of the char array
                        ' stop checking at the first digit besides number and return the number
                        prefix = extractNumber(prefix, True)
                    End If

                    ' The suffix is always reduced to its leading digits, even when it is already
                    ' all digits.
                    suffix = extractNumber(suffix, False)

                    ' if prefix or suffix is empty then return false
                    If prefix.Length > 0 AndAlso suffix.Length > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' Only ASCII 0-9 count as digits, and an empty string returns True.
    ''' </summary>
    Private Function IsDigitsOnly(ByVal str As String) As Boolean
        For Each ch As Char In str
            If ch < "0"c OrElse ch > "9"c Then Return False
        Next

        Return True
    End Function

    Private Sub tblItems_KeyDown(sender As Object, e As KeyEventArgs) Handles tblItems.KeyDown
        If Not bSetup AndAlso e.KeyCode = Keys.Enter Then
            ReturnSelection()
        End If
    End Sub

    Private Sub txtSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSearch.KeyDown
        If Not bSetup AndAlso e.KeyCode = Keys.Down Then
            tblItems.Focus()
        End If
        ' Enter returns the current grid row even while bSetup is True.
        If e.KeyCode = Keys.Enter Then
            ReturnSelection()
        End If
    End Sub

    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        If bSetup Then Exit Sub
        GetGridLookupValues()
    End Sub

    Private Sub btnHemeDB_Click(sender As Object, e As EventArgs) Handles btnHemeDB.Click
        Load_SEER_Heme_DB()
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ' Get help on this form
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TopicId, "12")
    End Sub

    Private Sub tblItems_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles tblItems.CellContentClick

    End Sub

    Private Sub GridLookup_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    End Sub
End Class
