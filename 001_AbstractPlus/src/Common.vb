' Opens the lookup dialog that fits the focused field when F4 is pressed, moves focus to a named
' control, and turns comma-separated text into integers. Record locking for the selected abstract
' sits in AbstractLock. The lookup code reads the shared g_Control and writes g_strFieldName.
' AbstractLock reads g_iSelectedAbstract and g_UserInfo and keeps lock rows through objDBManager
' and objDatamanager. Lock rows are keyed by abstract number and user ID, so a lock taken by one
' user blocks the others until UnlockAbstract clears it.
#Region "Imports"
Imports AbstractPlus.DAL
Imports AbstractPlus.Entities
Imports AbstractPlus.NAACCRLayout
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports AbstractPlus.Logger

#End Region

Partial Module Abstract

    ''' <summary>
    ''' Picks a lookup from the focused control's name. General.GetFunction_and_Table maps that name
    ''' to a function name and a table or field name, and the function name chooses the branch.
    ''' isF4KeyPressed stays True for the whole call, and the Finally block clears it even on an
    ''' early Exit Sub or an exception.
    ''' </summary>
    Public Sub DispayLookupDiaglog(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim strField, strFunction As String
        strField = ""
        strFunction = ""
        Try
            isF4KeyPressed = True
            ' Other open forms are closed before a new lookup dialog is shown.
            General.CloseOpenForms()
            If Not g_Control.Name Is Nothing Then
                g_strFieldName = g_Control.Name
            Else
                g_strFieldName = ""
            End If

            General.GetFunction_and_Table(g_strFieldName, strFunction, strField)

            ' The function name is compared in upper case, so this branch is reached only when the
            ' mapped name is "107|STAGE2018LOOKUP" in any letter case.
            If strFunction.ToUpper = "107|STAGE2018LOOKUP" Then
                TNM9_Method.ShowValueLookup_Click(sender, e)
            ElseIf strFunction.ToUpper = "TNMLookup".ToUpper Then
            ElseIf strFunction = "CollabLookup" Or strFunction = "SiteSpecific".ToUpper Then

                If strFunction = "CollabLookup" Then
                    ' Default site-specific values are filled in first only when they are
                    ' requested and are not already being filled, which keeps that routine from
                    ' running inside itself.
                    If g_bGetDefaultSSF = True And g_bRunningDefaultSSF = False Then
                        General.Default_CS_SSF_Values(False)
                    End If
                End If
                With CSLookup
                    ' CInt needs g_strFieldName to be purely numeric here, for example "2879". A
                    ' name with letters makes CInt throw, and the Catch block logs and rethrows
                    ' the error.
                    .sFieldLabel = General.GetNAACCRDescription(CInt(g_strFieldName))
                    .sFieldNumber = g_strFieldName
                    .sTable = strField
                    .CalculateCSLookupValues(strFunction, False)
                    ' CSLookup is closed right after CalculateCSLookupValues returns, so it works
                    ' as a calculator here rather than as a dialog the user sees.
                    .Close()
                End With

                ' After the lookup for field 2879, the site-specific values are checked again.
                If g_strFieldName = "2879" Then
                    General.Recheck_CS_SSF_Values()
                End If

            ElseIf strFunction.ToUpper = "DoctorQuery".ToUpper Then
                With DocQuery
                    .sFieldLabel = General.GetNAACCRDescription(CInt(g_strFieldName))
                    .bEnableSelect = True
                    .CodeField = strField
                    .ShowDialog(AbstractPlusMDI)
                End With
            ElseIf strFunction.ToUpper = "Histology3".ToUpper Then
                g_HistologyICDO3LookupForm.HistologyType = "ICDO3"
                g_HistologyICDO3LookupForm.txtSearch.Text = ""

                ' The grid starts with every ICD-O-3 histology key, since the search text is
                ' empty.
                g_HistologyICDO3LookupForm.dgLookup.DataSource = objDBManager.GetHistTypeICDO3Keys("", False)

                ' The form is half the MDI width divided by 2.21 and is docked against the right
                ' edge of the primary screen. For example, an MDI width of 1400 gives a width of
                ' about 633, and on a 1920-pixel working area Left becomes 1287.
                g_HistologyICDO3LookupForm.Width = AbstractPlusMDI.Width / 2.21
                g_HistologyICDO3LookupForm.Left = Screen.PrimaryScreen.WorkingArea.Width - g_HistologyICDO3LookupForm.Width
                g_HistologyICDO3LookupForm.Top = 25
                g_HistologyICDO3LookupForm.Height = AbstractPlusMDI.Height - 35
                g_HistologyICDO3LookupForm.dgLookup.RowHeadersVisible = False
                g_HistologyICDO3LookupForm.txtSearch.Focus()
                g_HistologyICDO3LookupForm.ShowDialog(AbstractPlusMDI)

            ElseIf strFunction.ToUpper = "Histology2".ToUpper Then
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

            ElseIf strFunction.Length > 4 Then
                With GridLookup
                    ' A ComboBox only gets its focus back. Exit Sub still runs the Finally block,
                    ' so the F4 flag is reset.
                    If g_Control.GetType().FullName = GetType(ComboBox).FullName Then
                        g_Control.Focus()
                        Exit Sub
                    Else
                        .sCurrentSelection = g_Control.Text
                    End If
                    .sTableName = strField
                    .sFunctionName = strFunction
                    ' Non-digit characters are removed before parsing, so "txt2879" becomes 2879.
                    ' A name with no digits leaves an empty string, and Integer.Parse then throws.
                    .sFieldLabel = General.GetNAACCRDescription(Integer.Parse(Regex.Replace(g_strFieldName, "[^\d]", "")))
                    .Width = AbstractPlusMDI.Width / 2.21
                    ' Unlike the histology forms, this form is placed against the right edge of
                    ' the MDI window, 10 pixels in, not against the screen.
                    .Left = AbstractPlusMDI.Width - GridLookup.Width - 10
                    .Top = 25
                    .Height = AbstractPlusMDI.Height - 35
                    .ItemNumber = Integer.Parse(Regex.Replace(g_strFieldName, "[^\d]", ""))
                    .ShowDialog(AbstractPlusMDI)
                End With
            End If

        Catch ex As Exception
            Log.Write("AbstractPlus.Utility\Configuration.mnuFieldValues_Click", ex.Message, True)
            Throw ex
        Finally
            isF4KeyPressed = False
        End Try
    End Sub
    ''' <summary>
    ''' Searches the main panel and its child controls for the given name and focuses the first
    ''' match. If nothing matches, nothing happens.
    ''' </summary>
    Public Sub SetFocusCtl(ByVal strFieldName As String)
        Dim ctl As Control = Nothing
        Dim p As Panel = g_pnlMain
        Try
            Debug.WriteLine(DateTime.Now & " SetFocusCtl " & strFieldName)
            If p.Controls.Find(strFieldName, True).Length > 0 Then
                ctl = p.Controls.Find(strFieldName, True)(0)
            ElseIf p.Controls.Find(strFieldName, False).Length > 0 Then
                ctl = p.Controls.Find(strFieldName, False)(0)
            End If
            If ctl IsNot Nothing Then
                ctl.Focus()
            End If
        Catch ex As Exception
            Log.Write(ex.Message, "AbstractPlus\Abstract.SetFocusCtl ", True)
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Returns the integers found in comma-separated text and skips parts that do not parse. For
    ''' example, "5,a, 7" yields 5 and 7, because surrounding white space is allowed. Null or empty
    ''' text yields an empty sequence.
    ''' </summary>
    Private Iterator Function StringToIntList(ByVal str As String) As IEnumerable(Of Integer)
        If String.IsNullOrEmpty(str) Then
            Return
        End If
        For Each sPart As String In str.Split(","c)
            Dim iValue As Integer
            If Integer.TryParse(sPart, iValue) Then
                Yield iValue
            End If
        Next
    End Function
End Module

#Region "AbstractLock class"
Public Class AbstractLock
#Region "Public Functions"
    ''' <summary>
    ''' Returns True when another user holds the lock on the selected abstract, after telling the
    ''' user in a message box. Otherwise it takes or refreshes the lock for the current user and
    ''' returns False.
    ''' </summary>
    Public Function LockAbstract() As Boolean

        Dim dateTimeStamp As Date
        Dim bIsLocked As Boolean = False
        Dim dtLockInfo As DataTable = New DataTable
        Dim sLockedBy As String = String.Empty
        Dim sLockedName As String
        Dim iAbstractNum As Integer = g_iSelectedAbstract

        Try
            dtLockInfo = objDBManager.GetAbstractLockInfo(Integer.Parse(iAbstractNum))
            If dtLockInfo.Rows.Count > 0 Then
                ' If several lock rows come back, the last row's user and time stamp are the ones
                ' used.
                For Each dr As DataRow In dtLockInfo.Rows
                    sLockedBy = dr("UserID").ToString
                    dateTimeStamp = dr("DateTimeStamp").ToString
                Next
                ' A lock held by the current user does not block, so that user can reopen the
                ' abstract.
                If sLockedBy.Trim.Length > 0 AndAlso g_UserInfo.UserID <> sLockedBy Then
                    sLockedName = objDBManager.LogInUser(sLockedBy).Name
                    MessageBox.Show("Abstract " & iAbstractNum & " is locked by user " & sLockedName & " since " & dateTimeStamp & vbCrLf & "Please try again later", "Abstract Lock", MessageBoxButtons.OK)
                    Return True
                End If
            End If
            ' Abstract number 0 is never locked.
            If iAbstractNum <> 0 Then
                objDatamanager.LockOrUpdateLockAbstract(iAbstractNum, g_UserInfo.UserID)
            End If
            Return False
        Catch ex As Exception
            Log.Write("Problem occurred  in AbstractLock.LockAbstract", ex.Message, True)
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Clears the lock on the selected abstract for the current user and returns True. An exception
    ''' is logged and then rethrown.
    ''' </summary>
    Public Function UnlockAbstract() As Boolean

        Try
            objDBManager.UnlockAbstract(g_iSelectedAbstract, g_UserInfo.UserID)
            Return True
        Catch ex As Exception
            Log.Write("Problem occurred  in AbstractLock.UnlockAbstract", ex.Message, True)
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Returns True only when a lock row names a user other than the current one. When there are no
    ''' lock rows, control reaches the end of the function and it returns the default, False.
    ''' </summary>
    Public Function IsAbstractLocked() As Boolean

        Dim dtLockInfo As DataTable = New DataTable
        Dim sLockedBy As String = String.Empty
        Dim iAbstractNum As Integer = g_iSelectedAbstract
        Dim sUserInfo As New UserInformation

        Try
            dtLockInfo = objDBManager.GetAbstractLockInfo(Integer.Parse(iAbstractNum))
            If dtLockInfo.Rows.Count > 0 Then
                For Each dr As DataRow In dtLockInfo.Rows
                    sLockedBy = dr("USERID")
                Next
                If sLockedBy.Trim.Length > 0 AndAlso g_UserInfo.UserID <> sLockedBy Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Log.Write("Problem occurred  in AbstractLock.GetAbstractLockInfo", ex.Message, True)
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Returns the name of the user who holds the lock when that user is someone else. Otherwise it
    ''' returns the Name of a newly built UserInformation.
    ''' </summary>
    Public Function GetAbstractLockedBy() As String

        Dim dtLockInfo As DataTable = New DataTable
        Dim sLockedBy As String = String.Empty
        Dim iAbstractNum As Integer = g_iSelectedAbstract
        Dim sUserInfo As New UserInformation

        Try
            dtLockInfo = objDBManager.GetAbstractLockInfo(Integer.Parse(iAbstractNum))
            If dtLockInfo.Rows.Count > 0 Then
                For Each dr As DataRow In dtLockInfo.Rows
                    sLockedBy = dr("USERID")
                Next
                If sLockedBy.Trim.Length > 0 AndAlso g_UserInfo.UserID <> sLockedBy Then
                    sUserInfo = objDBManager.LogInUser(sLockedBy)

                End If
            End If
            Return sUserInfo.Name
        Catch ex As Exception
            Log.Write("Problem occurred  in AbstractLock.GetAbstractLockedBy", ex.Message, True)
            Throw ex
        End Try

    End Function
#End Region

End Class
#End Region
