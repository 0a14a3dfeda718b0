' Lets the user choose which layout fields make up the M-Type record, and saves that choice
' through DataManager. On load, lstSelectedDF is filled from the stored M-Type fields.
' lstAvailableDF is then filled from objNAACCRLayout, leaving out any field whose text is found in
' the selected list. The move buttons shift items between the two lists through
' AddRemoveListItems, and a project field must have a project name before it can be added. Each
' item shows "name [number]" and carries a Value of %-tagged pairs such as "%n=400%p=P%i=False",
' which btnSave_Click parses back into one pipe-delimited string.
Imports AbstractPlus.DAL
Imports AbstractPlus.Logger

Public Class MTypeRecordManageField
    Private bSetup As Boolean
    Private dtDF As DataTable
    ''' <summary>
    ''' Set to True by each move between the lists; clearing and saving leave it as it is.
    ''' </summary>
    Private bchanges As Boolean
    Private iDisplayDefault As Integer
    Private iCurrentDisplay As Integer
    Private _datamanager As New DataManager()

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' The connections are set before the Load event, because both load methods and
        ' btnSave_Click go through _datamanager.
        _datamanager.conAbsPlus = dbConnection.AbsPlus
        _datamanager.conMaster = dbConnection.Master
        _datamanager.conCustom = dbConnection.Custom
        _datamanager.conLocal = dbConnection.Local

    End Sub

    Private Sub ManageMTypeRecordField_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The selected list must be filled first, because LoadAllFields consults lstSelectedDF
            ' to leave out fields already chosen.
            LoadSelectedMTypeFields()
            LoadAllFields()
        Catch ex As Exception
            Log.Write("Problem found in ManageMTypeRecordField.LoadSectionHeadings", ex.Message, True)

            ' Errors from LoadSelectedMTypeFields are logged and rethrown here, while
            ' LoadAllFields logs its own errors and does not raise them.
            Throw ex
        End Try
    End Sub

    Private Sub LoadSelectedMTypeFields()

        Dim dt As New DataTable
        Try

            lstSelectedDF.Items.Clear()
            dt = _datamanager.GetMTypeRecordField()

            If dt.Rows.Count > 0 Then
                Dim fieldname As String
                Dim itemno As Integer
                Dim item As ListItem
                Dim tmpValue As String
                For Each row As DataRow In dt.Rows
                    'temp collection to avoid  NULL values when saving
                    item = New ListItem
                    fieldname = row("FieldName")
                    ' A DBNull item number fails this Integer conversion and ends in the catch
                    ' below.
                    itemno = row("NAACCR_Item_No")
                    ' For a row with FieldName "Site" and item number 400, this gives the text
                    ' "Site [400]" and the Value "%n=400%p=P%i=False". The protected flag is
                    ' always written as P here, whereas LoadAllFields takes it from
                    ' FieldProtected.
                    item.Text = String.Format("{0} [{1}]", fieldname, itemno)
                    tmpValue = String.Format("%n={0}%p={1}%i=False", itemno, "P")
                    item.Value = tmpValue
                    lstSelectedDF.Items.Add(item)
                Next
                lstSelectedDF.Refresh()
            End If
        Catch ex As Exception
            Log.Write("Problem found in ManageMTypeRecordField.LoadSectionHeadings", ex.Message, True)

            Throw ex
        End Try
    End Sub
    Private Sub LoadAllFields()

        Try
            Dim fieldname As String = String.Empty
            Dim fieldnumber As String = String.Empty
            Dim tmpvalue As String = String.Empty
            lstAvailableDF.Items.Clear()

            Dim item As ListItem
            For Each row As DataRow In objNAACCRLayout.Rows

                item = New ListItem

                fieldname = row("FieldDescription")


                'cannot have 1000 project fields
                If fieldname.ToUpper().IndexOf("PROJECT") >= 0 Then
                    ' The project number is everything after the first seven characters, so
                    ' "Project12" gives 12. A project that objDisplayHandler gives no name for is
                    ' not offered, and a named one shows as "Project12 -- Name". A non-numeric
                    ' tail makes CInt throw, which stops the loop and leaves the list partly
                    ' filled.
                    Dim projectnumber As Integer = CInt(fieldname.Substring(7))
                    Dim projectname As String = objDisplayHandler.GetProjectName(projectnumber)
                    If projectname.Length > 0 Then
                        fieldname = String.Format("{0} -- {1}", fieldname, projectname)
                    Else
                        Continue For 'skip this project field
                    End If
                End If
                fieldnumber = row("FieldNumber")

                item.Text = String.Format("{0} [{1}]", fieldname, fieldnumber)
                tmpvalue = String.Format("%n={0}%p={1}%i=False", fieldnumber, row("FieldProtected"))
                item.Value = tmpvalue

                'add to lstAvailableDM
                If lstSelectedDF.FindString(item.Text) = -1 Then

                    ' FindString returns -1 when no item in lstSelectedDF starts with this text,
                    ' so only fields not already selected are added.
                    lstAvailableDF.Items.Add(item)
                End If
                item = Nothing
            Next


        Catch ex As Exception
            ' Errors here are only logged, so the form still opens with whatever was added so far.
            Log.Write("Problem found in ManageMTypeRecordField.LoadDisplayFields", ex.Message, True)
        End Try
    End Sub

    Private Sub btnRightDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRightDF.Click
        Try
            If lstAvailableDF.SelectedItems.Count = 0 Then
                Exit Sub
            End If

            If lstAvailableDF.SelectedItems.Count > 0 Then
                Dim item As ListItem
                For Each item In lstAvailableDF.SelectedItems
                    Dim tmp As New ListItem
                    tmp.Text = item.Text
                    tmp.Value = GetListItemsText(item.Value, "n")
                    Exit For
                Next

                ' Only the item at SelectedIndex, the first one selected, is checked for a project
                ' name, although AddRemoveListItems below moves every selected item.
                Dim substrInd As Integer = lstAvailableDF.Items(lstAvailableDF.SelectedIndex).text.ToString.IndexOf("[")
                Dim fieldname As String
                If substrInd >= 0 Then
                    ' Cutting one character before "[" drops the space in front of the bracket, so
                    ' "Project12 -- Name [1234]" gives "Project12 -- Name".
                    fieldname = lstAvailableDF.Items(lstAvailableDF.SelectedIndex).text.ToString.Trim.Substring(0, substrInd - 1)
                Else
                    fieldname = lstAvailableDF.Items(lstAvailableDF.SelectedIndex).text.ToString.Trim
                End If

                If fieldname.ToUpper().IndexOf("PROJECT") >= 0 Then
                    ' The number runs from index 7 up to the first space, so that name yields 12.
                    Dim projectnumber As Integer = CInt(fieldname.Substring(7, fieldname.IndexOf(" ") - 7))
                    Dim projectname As String = objDisplayHandler.GetProjectName(projectnumber)

                    ' Without a project name the move is refused and bchanges is not set.
                    If String.IsNullOrEmpty(projectname) Then
                        MessageBox.Show(String.Format("{0} - {1}", fieldname, My.Resources.AddProjectFieldError), "Add Project Field", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    ' The project name and the value 1 are passed to SetListItemValues under the
                    ' keys "l=" and "v=" before the items are moved.
                    SetListItemValues(lstAvailableDF, "l=", True, projectname)
                    SetListItemValues(lstAvailableDF, "v=", True, 1)
                End If

                ' Passing bShowProps as True makes AddRemoveListItems rewrite each moved item's
                ' text through SetListItemsText.
                AddRemoveListItems(lstAvailableDF, lstSelectedDF, True)

            End If
            bchanges = True
        Catch ex As Exception
            Log.Write("Problem found in ManageMTypeRecordField.btnRightDF_Click", ex.Message, True)

        End Try
    End Sub

    Private Sub btnLeftDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeftDF.Click
        Try

            ' Moves every selected item back, with the same text rewriting as the forward move; no
            ' project check is made in this direction.
            AddRemoveListItems(lstSelectedDF, lstAvailableDF, True)

            bchanges = True
        Catch ex As Exception
            Log.Write("Problem found in ManageMTypeRecordField.btnLeftDF_Click", ex.Message, True)
        End Try
    End Sub

    Public Sub AddRemoveListItems(ByRef lstFrom As ListBox, ByRef lstTo As ListBox, Optional ByVal bShowProps As Boolean = False, Optional ByVal bSection As Boolean = False, Optional ByVal bRetProps As Boolean = False)

        Dim item As ListItem
        Dim iSelected As Integer
        Dim tmpItem As ListItem
        Dim FilteredText As String
        Dim substrInd As Integer

        Try
            For Each item In lstFrom.SelectedItems
                tmpItem = item
                ' If the text holds the DisplayEditErrorsEditField2 marker and SetListItemsText
                ' returns something, that result is used as is, since the Substring covers its
                ' full length.
                substrInd = tmpItem.Text.IndexOf(My.Resources.DisplayEditErrorsEditField2)

                If substrInd >= 0 And SetListItemsText(item).Length > 0 Then
                    FilteredText = SetListItemsText(item).Substring(0, SetListItemsText(item).Length)
                Else
                    ' Otherwise the flags choose the text. bShowProps uses SetListItemsText, and
                    ' bSection wraps the text in a tab plus the marker on both sides. The default
                    ' keeps everything up to and including "]", so text without "]" becomes empty.
                    If bShowProps Then
                        substrInd = tmpItem.Text.IndexOf("]")
                        FilteredText = SetListItemsText(tmpItem)
                    ElseIf bSection Then
                        FilteredText = String.Format("{0}{1}{2}{1}", vbTab, My.Resources.DisplayEditErrorsEditField2, tmpItem.Text)
                    Else
                        substrInd = tmpItem.Text.IndexOf("]")
                        FilteredText = tmpItem.Text.Substring(0, substrInd + 1)
                    End If
                End If
                tmpItem.Text = FilteredText
                If bRetProps Then
                    tmpItem.Value = String.Empty
                End If
                ' When nothing is selected in lstTo, each item is inserted at the top, so several
                ' items moved at once land in reverse order; otherwise the item goes in front of
                ' the selected one.
                If lstTo.SelectedIndex < 0 Then
                    lstTo.Items.Insert(0, tmpItem)
                Else
                    lstTo.Items.Insert(lstTo.SelectedIndex, tmpItem)
                End If
            Next

            ' Removal happens in a separate loop because the For Each above enumerates
            ' SelectedItems, which must not change during enumeration.
            While lstFrom.SelectedItems.Count <> 0
                iSelected = lstFrom.SelectedIndex
                lstFrom.Items.Remove(lstFrom.SelectedItem)
            End While

            ' This reselects the item now at the last removed position, or the last item if that
            ' position is past the end; an emptied list gets -1, which clears the selection. For
            ' example, removing indexes 1 and 3 from five items in a multi-select list leaves
            ' three items and selects index 2.
            If iSelected < lstFrom.Items.Count Then
                lstFrom.SelectedIndex = iSelected
            Else
                lstFrom.SelectedIndex = lstFrom.Items.Count - 1
            End If

        Catch ex As Exception
            Log.Write("Problem occurred  in Abstract.AddRemoveListItems", ex.Message, True)
            Throw ex
        End Try

    End Sub

    Private Sub btnClearDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearDF.Click
        Try

            If MessageBox.Show("Are you sure you want to clear all fields?", "Clearing all selected M-Type Record Fields", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                ' The cursor is switched to wait and straight back to default. Cleared items are
                ' not returned to lstAvailableDF.
                AbstractPlusMDI.Cursor = Cursors.WaitCursor
                AbstractPlusMDI.Cursor = Cursors.Default

                lstSelectedDF.Items.Clear()
            End If
        Catch ex As Exception
            Log.Write("Problem occurred  in Abstract.AddRemoveListItems", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim tmpString As String = String.Empty
        Try
            Dim mycount As Integer
            For Each item As ListItem In lstSelectedDF.Items

                Dim fieldname As String
                Dim mycount1 As Integer
                Dim substrIndex As Integer
                Dim fieldnumbervalue As String

                'locate %n= value
                mycount = item.Value.IndexOf("%n=") + 3
                'locate next %
                substrIndex = item.Value.Substring(mycount).IndexOf("%", 2)
                ' For the Value "%n=400%p=P%i=False", mycount is 3 and the remainder is
                ' "400%p=P%i=False". The search for "%" starts at offset 2 of that remainder and
                ' finds it at 3, so the number read is "400".
                fieldnumbervalue = item.Value.Substring(mycount, substrIndex)

                'field name

                fieldname = item.Text.Trim
                'pos element 0 of substring 
                mycount1 = fieldname.IndexOf("[", 0)

                ' The name is the trimmed text before "[", so "Site [400]" is saved as "Site".
                fieldname = fieldname.Substring(0, mycount1).Trim

                fieldnumbervalue = item.Value.Substring(mycount, substrIndex)


                ' Each item adds "%f=name%n=number|", so two items give
                ' "%f=Site%n=400|%f=Age%n=230|".
                tmpString = String.Format("{0}{1}|", tmpString, "%f=" + fieldname + "%n=" + fieldnumbervalue)
            Next
            ' The length acts as a Boolean, true for any non-empty string. The second argument to
            ' AddMTypeRecordField is False for a normal save and True only when the user confirms
            ' saving an empty selection.
            If tmpString.Length Then
                _datamanager.AddMTypeRecordField(tmpString, False)
                MessageBox.Show("M-Type Record Fields saved successfully", "Saving M-Type Record Fields", MessageBoxButtons.OK)
            Else
                If MessageBox.Show("Would you like to Save empty selection?", "Saving M-Type Record Fields", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    _datamanager.AddMTypeRecordField(tmpString, True)
                Else
                    ' Declining returns without writing anything.
                    Exit Sub

                End If
            End If
        Catch ex As Exception
            Log.Write("Problem occurred  in Abstract.btnSave_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Closes the form without saving the lists.
        Me.Close()
    End Sub
End Class
