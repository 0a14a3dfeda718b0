' Grid-lookup helpers for the General module. They repoint a Stimulsoft report's OLE DB
' connections to the configured databases, split a field's lookup definition into a function name
' and a table, check a typed value against its lookup source, open the matching lookup dialog on
' F4, delete temporary audit databases and reset per-abstract global state. GetFunction_and_Table
' produces the function and table pair that ValidateGridLookupValues and ShowF4Lookup branch on.
' Validation and display share module state: ShowF4Lookup stores g_Control, which validation reads
' for its tag ranges. A failed check clears ShowComboDropDownOnFocus. While the GridLookup or
' DocQuery form is visible, no validation runs.
#Region " Imports "

Imports System.IO
Imports System.Reflection
Imports AbstractPlus.NAACCRLayout
Imports System.Data.OleDb
Imports AbstractPlus.TNM9
Imports Stimulsoft.Report
Imports AbstractPlus.Common
Imports AbstractPlus.TNM7.BLL
Imports AbstractPlusExceptions
Imports System.Windows.Forms
Imports AbstractPlus.BLL
Imports AbstractPlus.DAL
Imports AbstractPlus.Entities
Imports AbstractPlus.Utility
Imports AbstractPlus.Logger

#End Region

Partial Module General

#Region " Private Methods "

    ''' <summary>
    ''' This method determines if the database connection to a custom report
    ''' is pointing to the programs Absplus Access DB and corrects the 
    ''' connection to point to the proper location specified by the settings
    ''' in the App.config file.
    ''' </summary>
    Public Sub ConnectCurrentDBforCustomReport(ByRef rptReport As StiReport)
        Dim i As Integer
        Dim strConnectStr As String
        Dim strReportConnectStr As String
        Dim strTmp As String
        Dim bFound As Boolean

        ' Every dictionary database is cast to StiOleDbDatabase, so an entry of any other type
        ' makes CType throw, and that exception is rethrown to the caller.
        Try
            ' Loop through the number of databases
            For i = 0 To rptReport.Dictionary.Databases.Count - 1
                strReportConnectStr = CType(rptReport.Dictionary.Databases(i), Stimulsoft.Report.Dictionary.StiOleDbDatabase).ConnectionString
                If (strReportConnectStr.IndexOf("Absplus.mdb", 0) >= 0) Then
                    strConnectStr = dbConnection.AbsPlus.ConnectionString
                    CType(rptReport.Dictionary.Databases(i), Stimulsoft.Report.Dictionary.StiOleDbDatabase).ConnectionString = _
                        strConnectStr
                    ' The dictionary is re-synchronized after each connection change so the
                    ' report's data sources follow the new connection.
                    rptReport.Dictionary.Synchronize()
                    bFound = True
                    Exit For
                ElseIf (strReportConnectStr.IndexOf("Custom.mdb", 0) >= 0) Then
                    strConnectStr = dbConnection.Custom.ConnectionString
                    CType(rptReport.Dictionary.Databases(i), Stimulsoft.Report.Dictionary.StiOleDbDatabase).ConnectionString = _
                        strConnectStr
                    rptReport.Dictionary.Synchronize()
                    bFound = True
                    Exit For
                End If
            Next

            ' The Master database is only mapped or added when the configured database type equals
            ' the Access resource value.
            If My.Settings.DBType = My.Resources.DBTypeAccess Then
                strConnectStr = dbConnection.Master.ConnectionString

                ' Loop through the number of databases
                For i = 0 To rptReport.Dictionary.Databases.Count - 1
                    strTmp = CType(rptReport.Dictionary.Databases(i), Stimulsoft.Report.Dictionary.StiOleDbDatabase).ConnectionString
                    If (strTmp.IndexOf("Master.mdb", 0) >= 0) Then
                        CType(rptReport.Dictionary.Databases(i), Stimulsoft.Report.Dictionary.StiOleDbDatabase).ConnectionString = _
                            strConnectStr
                        rptReport.Dictionary.Synchronize()
                        bFound = True
                        Exit For
                    End If
                Next

                ' bFound is shared by both loops. If the first loop already matched Absplus.mdb or
                ' Custom.mdb, no Master entry is added, even when none exists. A report with no
                ' matching entries gets a new Master database under DatabaseNameMaster.
                If Not bFound Then
                    rptReport.Dictionary.Databases.Add(New Stimulsoft.Report.Dictionary.StiOleDbDatabase( _
                        My.Resources.DatabaseNameMaster, strConnectStr))
                    rptReport.Dictionary.Synchronize()
                End If
            End If
        Catch excError As Exception
            Throw excError
        End Try
    End Sub

    ''' <summary>
    ''' Parses the function string to retrieve the lookup function name and table
    ''' </summary>
    Public Sub GetFunction_and_Table(ByVal sender As String, ByRef strFunction As String, ByRef strTable As String)
        Dim strTemp As String
        Dim iStart As Integer
        Dim iEnd As Integer

        ' sender holds the field number as text. It is converted with CInt before the Try, so a
        ' non-numeric value throws without being logged here.
        strTemp = GetLookUpTableName(CInt(sender))
        Try
            ' The function name is the text before the first "(", or the whole definition when
            ' there is no parenthesis.
            If strTemp.IndexOf("(") >= 0 Then
                strFunction = strTemp.Substring(0, strTemp.IndexOf("("))
            Else
                strFunction = strTemp
            End If
            iStart = strTemp.IndexOf("(")
            iEnd = strTemp.IndexOf("preload")

            ' The table is the text between "(" and "preload". For "Lookup(Sites,preload)", iStart
            ' is 6 and iEnd is 13, so Substring gives "(Sites,", which becomes "Sites" below. If
            ' "preload" came before "(", the negative length would throw into the Catch.
            If iStart >= 0 And iEnd >= 0 Then
                strTable = strTemp.Substring(iStart, iEnd - iStart)
            ElseIf iEnd >= 0 Then
                strTable = strTemp.Substring(0, iEnd)
            ElseIf iStart >= 0 Then
                strTable = strTemp.Substring(iStart)
            Else
                ' With neither "(" nor "preload" present, the table name is the same as the
                ' function name.
                strTable = strFunction
            End If
            ' Parentheses and commas are removed, not split on, so "F(A,B,preload)" yields the
            ' table "AB".
            strTable = strTable.Replace("(", String.Empty)
            strTable = strTable.Replace(")", String.Empty)
            strTable = strTable.Replace(",", String.Empty).Trim()
        Catch excError As Exception
            Log.Write("Problem occurred in  General.GetFunction_and_Table " & excError.Message & vbNewLine & _
                "Field Name : " & sender, True, False)
            Throw excError
        End Try
    End Sub

    ''' <summary>
    ''' Validates lookup values against the tables used in grid lookup type functions
    ''' </summary>
    Public Function ValidateGridLookupValues(ByVal strFunction As String, ByVal strTable As String, _
                                        ByVal strSearch As String, ByVal strField As String, _
                                        ByVal ctl As Control) As Boolean
        ' The function returns True only when a function name is given, no lookup form is open,
        ' the check passes or is skipped, and nothing throws. Every other path returns False.
        Dim bRet As Boolean = True
        Dim bInCBS As Boolean = False

        If Len(strFunction) > 0 Then
            ' Do not show the lookup form if it is already open
            If GridLookup.Visible Or DocQuery.Visible Then
                Exit Function
            End If
            Try
                If g_Control Is Nothing Then Return False

                ' The Tag is compared numerically. Controls tagged 9000 through 9979 set bInCBS,
                ' which is passed on to ValidateGridLookup.
                If (g_Control.Tag >= 9000 And g_Control.Tag < 9980) Then
                    bInCBS = True
                Else
                    bInCBS = False
                End If
                Select Case strFunction.ToUpper
                    ' TNMLookup and DoctorQuery perform no check, so bRet stays True for them.
                    Case "TNMLookup".ToUpper
                        ' Ignore this check because this function returns null values often 
                        ' when customized to return values beyond the constraints of a 
                        ' single data source.
                        ' We determined in a change request that in this situation the 
                        ' Abstractor using a lookup will want to be more open to free 
                        ' text data entry.
                    Case "SpecialGeneric".ToUpper
                        'The SpecialGeneric lookup queries on a potentially unique field 
                        'within a table, handle per specifics of the look up table.
                        If Not objLookupHandler.ValidateGridLookup(strTable, strSearch,
                                                                   bInCBS) Then
                            ' Each failing branch sets bRet to False and clears
                            ' ShowComboDropDownOnFocus before showing the InvalidValue message.
                            ShowComboDropDownOnFocus = False
                            bRet = False
                            MessageBox.Show(My.Resources.InvalidValue,
                                            My.Resources.InvalidValueTitle,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Information)
                        End If
                        'County lookup relies on the State as a data source.
                    Case "County".ToUpper
                        Dim strCountyValues As String
                        ' The control tagged 1840 takes its county keys from the CurrState value.
                        ' Every other county field uses DxState.
                        If g_Control.Tag = 1840 Then
                            strCountyValues = GetAbstractValues(objNAACCRDict.GetNAACCRNumberByFieldName("CurrState"), True, False)
                        Else
                            strCountyValues = GetAbstractValues(objNAACCRDict.GetNAACCRNumberByFieldName("DxState"), True, False)
                        End If
                        ' Without a state value, the county error is shown and Exit Function
                        ' returns False. InvalidValue is not shown in this case.
                        If String.IsNullOrEmpty(strCountyValues) Then
                            MessageBox.Show(My.Resources.CountyLookupErr,
                                            My.Resources.GridLookUpCountyTitle,
                                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Function
                        End If
                        If Not objLookupHandler.ValidateCountyKeys(strCountyValues,
                                                                    strSearch) Then
                            ShowComboDropDownOnFocus = False
                            bRet = False
                            MessageBox.Show(My.Resources.InvalidValue,
                                            My.Resources.InvalidValueTitle,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Information)
                        End If
                    Case "DoctorQuery".ToUpper

                    Case "PrimarySite".ToUpper()
                        ' ICD 3rd edition primary site lookup.
                        If Not objLookupHandler.ValidatePSiteRecord(strSearch) Then
                            ShowComboDropDownOnFocus = False
                            bRet = False
                            MessageBox.Show(My.Resources.InvalidValue,
                                            My.Resources.InvalidValueTitle,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Information)
                        End If
                    Case "Histology2".ToUpper
                        ' ICD 2nd edition histology lookup.
                        If Not objLookupHandler.ValidateHistology2Record(strSearch) Then
                            ShowComboDropDownOnFocus = False
                            bRet = False
                            MessageBox.Show(My.Resources.InvalidValue,
                                            My.Resources.InvalidValueTitle,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Information)
                        End If
                    Case "Histology3".ToUpper
                        ' ICD 3rd edition histology lookup.
                        If Not objLookupHandler.ValidateHistology3Record(strSearch) Then
                            bRet = False
                            ShowComboDropDownOnFocus = False
                            MessageBox.Show(My.Resources.InvalidValue,
                                            My.Resources.InvalidValueTitle,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Information)
                        End If
                    Case Else
                        Select Case strTable.ToUpper
                            ' Values for the HOSPCODES table are accepted without any lookup
                            ' check.
                            Case Is = "HOSPCODES"
                            Case Else
                                ' If the value does not exist in the lookup file display 
                                ' message listing valid values.
                                If Not objLookupHandler.ValidateGridLookup(strTable, strSearch,
                                                                           bInCBS) Then
                                    bRet = False
                                    ShowComboDropDownOnFocus = False
                                    MessageBox.Show(My.Resources.InvalidValue,
                                                    My.Resources.InvalidValueTitle,
                                                    MessageBoxButtons.OK,
                                                    MessageBoxIcon.Information)
                                End If
                        End Select

                End Select
                Return bRet
            Catch excError As Exception
                ' Exceptions are reported and logged but not rethrown, and control falls through
                ' to Return False.
                MessageBox.Show(My.Resources.ContactSupportMsg,
                                My.Resources.ContactSupportTitle,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
                Log.Write("Problem occurred in  General.validateGridLookupValues " & excError.Message, True, False)
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' Shows the Lookup form on the F4 keypress event
    ''' </summary>
    Public Sub ShowF4Lookup(ByVal strFunction As String, ByVal strField As String, _
                            ByVal strTable As String, ByVal strSearch As String, _
                            ByVal ctl As Control)
        ' The control and its name are stored globally, and ValidateGridLookupValues later reads
        ' g_Control for its tag checks.
        g_Control = ctl
        g_strFieldName = ctl.Name
        ' If the lookup is already open, do not open it again
        ' Keeping manual lookup form open at all times.
        CloseOpenForms()
        Select Case strFunction.ToUpper
            Case "DoctorQuery".ToUpper
                With DocQuery
                    ' strField is the field number as text. It is converted with CInt to fetch the
                    ' label shown on the form.
                    .sFieldLabel = GetNAACCRDescription(CInt(strField))
                    .bEnableSelect = True ' added for Choose in Doctor Lookup to pass the physician id
                    ' For the doctor lookup, the parsed table part is passed in as CodeField.
                    .CodeField = strTable
                    .ShowDialog(AbstractPlusMDI)
                End With
            Case "Histology3".ToUpper
                ' ICD 3rd edition histology lookup.
                g_HistologyICDO3LookupForm.HistologyType = "ICDO3"
                ' The search box is cleared and the grid is reloaded with an empty filter, so
                ' earlier results do not carry over into this display.
                g_HistologyICDO3LookupForm.txtSearch.Text = ""
                g_HistologyICDO3LookupForm.dgLookup.DataSource = objDBManager.GetHistTypeICDO3Keys("", False)
                ' The width is the MDI width divided by 2.21 and rounded to an integer, so a
                ' 1600-pixel frame gives 724. The Left value right-aligns the form to the primary
                ' screen's working area, not to the MDI frame.
                g_HistologyICDO3LookupForm.Width = AbstractPlusMDI.Width / 2.21
                g_HistologyICDO3LookupForm.Left = (Screen.PrimaryScreen.WorkingArea.Width) - g_HistologyICDO3LookupForm.Width
                g_HistologyICDO3LookupForm.Top = 25
                g_HistologyICDO3LookupForm.Height = AbstractPlusMDI.Height - 35
                g_HistologyICDO3LookupForm.dgLookup.RowHeadersVisible = False
                g_HistologyICDO3LookupForm.txtSearch.Focus()
                g_HistologyICDO3LookupForm.ShowDialog(AbstractPlusMDI)
            Case "Histology2".ToUpper
                ' ICD 2nd edition histology lookup.
                g_HistologyICDO2LookupForm.HistologyType = "ICDO2"
                g_HistologyICDO2LookupForm.txtSearch.Text = ""
                g_HistologyICDO2LookupForm.dgLookup.DataSource = objDBManager.GetHistTypeICDO2Keys("")
                ' The ICD-O-2 form uses the same sizing and screen-edge placement as the ICD-O-3
                ' form above.
                g_HistologyICDO2LookupForm.Width = AbstractPlusMDI.Width / 2.21
                g_HistologyICDO2LookupForm.Left = (Screen.PrimaryScreen.WorkingArea.Width) - g_HistologyICDO2LookupForm.Width
                g_HistologyICDO2LookupForm.Top = 25
                g_HistologyICDO2LookupForm.Height = AbstractPlusMDI.Height - 35
                g_HistologyICDO2LookupForm.dgLookup.RowHeadersVisible = False
                g_HistologyICDO2LookupForm.txtSearch.Focus()
                g_HistologyICDO2LookupForm.ShowDialog(AbstractPlusMDI)
            Case Else

                With GridLookup
                    ' GridLookup receives the function, the table and the current text as its
                    ' starting selection. Unlike the histology forms, it is aligned 10 pixels
                    ' inside the MDI frame's right edge.
                    .sFunctionName = strFunction
                    .sFieldLabel = GetNAACCRDescription(CInt(strField))
                    .sTableName = strTable
                    .sCurrentSelection = strSearch
                    .Width = AbstractPlusMDI.Width / 2.21
                    .Left = AbstractPlusMDI.Width - .Width - 10
                    .Top = 25
                    .Height = AbstractPlusMDI.Height - 35
                    .ShowDialog(AbstractPlusMDI)
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Cleans up the abandoned physical audit databases
    ''' </summary>
    Public Sub CleanupTempAuditDBs()
        Dim i As Integer, sName As String
        Try
            ' File names Temp001.mdb through Temp999.mdb are probed in AuditDatabasePath.
            ' Format(i, "000") zero-pads the number, so 7 gives Temp007.mdb, and each file that
            ' exists is deleted.
            For i = 1 To 999
                sName = String.Format("Temp{0}.mdb", Format(i, "000"))
                If Dir(String.Format("{0}\{1}", objAppConfig.AuditDatabasePath, sName)) <> String.Empty Then _
                    Kill(String.Format("{0}\{1}", objAppConfig.AuditDatabasePath, sName))
            Next
        Catch excError As Exception
            ' The Catch sits outside the loop, so the first failed delete is logged and ends the
            ' cleanup, leaving the later files in place.
            Log.Write("Problem occurred in  General.CleanupTempAuditDBs " & excError.Message, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the Counters updated in this procedure
    ''' </summary>
    Public Sub ResetFlags_Counters()
        Try
            'Recalculating the current Edits50 schema number again
            g_iSchemaNumber = 0
            g_iEDITSErrorCount = 0
            colErrors.Clear()
            ' ReDim to 0 leaves a one-element array, at index 0, rather than an empty array.
            ReDim g_sMissingCritical(0)
            ' g_bGetDefaultSSF is the only flag set to True, so a default SSF is requested again
            ' after the reset.
            g_bGetDefaultSSF = True
            g_bRecvHemeWarning = False
            g_bRunningDefaultSSF = False
            g_bNew = False
            g_bAbstractChanged = False
            g_bAuditComplete = False

        Catch excError As Exception
            Log.Write("\AbstractPlus\General.ResetFlags_Counters", excError.Message, True)
            Throw excError
        End Try
    End Sub
#End Region

End Module
