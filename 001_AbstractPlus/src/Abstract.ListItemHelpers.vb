' Supports pairs of list boxes whose entries have display text and a %-separated property string
' in Value. It also maps field names to NAACCR item numbers and item numbers to prompt text read
' through objDBManager. AddRemoveListItems moves selected entries between lists and rebuilds each
' moved entry's text, mostly through SetListItemsText. SetListItemsText turns the Value flags into
' a suffix after the text up to the first ']'. GetListItemsText reads one keyed value back out of
' such a string, and MoveListItemsUp and MoveListItemsDown reorder a selection within one list.
' Errors inside the Try blocks are logged with a routine tag and rethrown.
Imports AbstractPlus.Entities
Imports AbstractPlus.DAL
Imports AbstractPlus.Utility
Imports Stimulsoft.Report
Imports System.Data.SqlClient
Imports AbstractPlus.BLL
Imports AbstractPlus.Logger
Imports AbstractPlus.Common
Imports AbstractPlus.Edits50
Imports System.Reflection
Imports AbstractPlus.EditsOld

Partial Module Abstract
    ''' <summary>
    ''' Recognises SSF1 to SSF25, SEX, AGE, GRADE and HistTypeICDO3, and returns -1 for any other
    ''' name, so a caller can detect an unknown field by that value.
    ''' </summary>
    Private Function GetNAACCRNumber(ByVal fieldName As String) As Integer
        Try
            Select Case fieldName
                Case "SSF1"
                    Return naaccrItem_SSFactor1
                Case "SSF2"
                    Return naaccrItem_SSFactor2
                Case "SSF3"
                    Return naaccrItem_SSFactor3
                Case "SSF4"
                    Return naaccrItem_SSFactor4
                Case "SSF5"
                    Return naaccrItem_SSFactor5
                Case "SSF6"
                    Return naaccrItem_SSFactor6
                Case "SSF7"
                    Return naaccrItem_SSFactor7
                Case "SSF8"
                    Return naaccrItem_SSFactor8
                Case "SSF9"
                    Return naaccrItem_SSFactor9
                Case "SSF10"
                    Return naaccrItem_SSFactor10
                Case "SSF11"
                    Return naaccrItem_SSFactor11
                Case "SSF12"
                    Return naaccrItem_SSFactor12
                Case "SSF13"
                    Return naaccrItem_SSFactor13
                Case "SSF14"
                    Return naaccrItem_SSFactor14
                Case "SSF15"
                    Return naaccrItem_SSFactor15
                Case "SSF16"
                    Return naaccrItem_SSFactor16
                Case "SSF17"
                    Return naaccrItem_SSFactor17
                Case "SSF18"
                    Return naaccrItem_SSFactor18
                Case "SSF19"
                    Return naaccrItem_SSFactor19
                Case "SSF20"
                    Return naaccrItem_SSFactor20
                Case "SSF21"
                    Return naaccrItem_SSFactor21
                Case "SSF22"
                    Return naaccrItem_SSFactor22
                Case "SSF23"
                    Return naaccrItem_SSFactor23
                Case "SSF24"
                    Return naaccrItem_SSFactor24
                Case "SSF25"
                    Return naaccrItem_SSFactor25
                Case "SEX"
                    Return naaccrItem_Sex
                Case "AGE"
                    Return naaccrItem_Age
                Case "GRADE"
                    Return naaccrItem_GradeAnaplasia
                Case "HistTypeICDO3"
                    Return naaccrItem_Histo
                Case Else
                    Return -1
            End Select
        Catch ex As Exception
            Log.Write("AbstractPlus\Abstract.GetNAACCRNumberForSSF", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Moves each selected entry of lstFrom into lstTo, rewriting its text first, then removes the
    ''' moved entries from lstFrom and picks a new selection there.
    ''' </summary>
    Public Sub AddRemoveListItems(ByRef lstFrom As ListBox, ByRef lstTo As ListBox, _
                                        Optional ByVal bShowProps As Boolean = False, Optional ByVal bSection As Boolean = False, Optional ByVal bRetProps As Boolean = False)
        Try
            Dim iIndex As Integer
            For Each item As ListItem In lstFrom.SelectedItems
                Dim li As ListItem = item
                Dim sItem As String
                Dim iProp As Integer

                ' An entry whose text already contains the section marker is rebuilt from its
                ' Value, provided SetListItemsText yields some text; otherwise the later branches
                ' apply.
                iProp = li.Text.IndexOf(My.Resources.DisplayEditErrorsEditField2)
                If iProp >= 0 And SetListItemsText(item).Length > 0 Then
                    ' A substring from 0 over the full length is the whole string, so this equals
                    ' SetListItemsText(item).
                    sItem = SetListItemsText(item).Substring(0, SetListItemsText(item).Length)
                ElseIf bShowProps Then
                    iProp = li.Text.IndexOf("]")
                    sItem = SetListItemsText(li)
                ElseIf bSection Then
                    ' Produces tab, marker, text, marker, the same shape SetListItemsText gives an
                    ' entry with a non-blank s= property.
                    sItem = String.Format("{0}{1}{2}{1}", vbTab, My.Resources.DisplayEditErrorsEditField2, li.Text)
                Else
                    iProp = li.Text.IndexOf("]")
                    ' Keeps the text through the first "]"; with no "]", iProp is -1 and the text
                    ' becomes empty.
                    sItem = li.Text.Substring(0, iProp + 1)
                End If
                li.Text = sItem
                If bRetProps Then li.Value = String.Empty
                ' With nothing selected in lstTo, every entry is inserted at index 0, so later
                ' entries end up above earlier ones.
                If lstTo.SelectedIndex < 0 Then
                    lstTo.Items.Insert(0, li)
                Else
                    lstTo.Items.Insert(lstTo.SelectedIndex, li)
                End If
            Next

            ' Each pass removes the first selected entry and records its index at that moment.
            ' With entries 2 and 5 selected, 2 is removed, the other shifts to 4, and iIndex ends
            ' as 4. With no selection, iIndex stays 0.
            Do While lstFrom.SelectedItems.Count <> 0
                iIndex = lstFrom.SelectedIndex
                lstFrom.Items.Remove(lstFrom.SelectedItem)
            Loop
            ' Reselects the entry that now fills the last removed slot, or the last entry; an
            ' emptied list gets -1, which clears the selection.
            If iIndex < lstFrom.Items.Count Then
                lstFrom.SelectedIndex = iIndex
            Else
                lstFrom.SelectedIndex = lstFrom.Items.Count - 1
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus\Abstract.AddRemoveListItems", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Moves every selected entry up by one place, or with Shift held by 20 or the first selected
    ''' index, whichever is smaller.
    ''' </summary>
    Public Sub MoveListItemsUp(ByRef lst As ListBox)
        Try
            Dim iTemp As Integer = 1
            If lst.SelectedItems.Count = 0 Then Exit Sub
            ' The cap uses the first, lowest selected index, so every target index stays at or
            ' above 0. For example, first selected at 25 gives a step of 20 and a target of 5.
            ' First selected at 7 gives a step of 7 and sends that entry to the top. First
            ' selected at 0 gives a step of 0 and nothing moves.
            If My.Computer.Keyboard.ShiftKeyDown Then       '  -- Key is pressed (20)
                If lst.SelectedIndex > 20 Then
                    iTemp = 20
                Else
                    iTemp = lst.SelectedIndex
                End If
            End If
            Dim o As Object
            Dim i As Integer
            ' The indices are copied first because removing and inserting changes SelectedIndices.
            ' They are handled in ascending order: moving entry i up shifts only entries between
            ' its target and i, so the larger indices still to come remain correct.
            For Each item As Object In lst.SelectedIndices.Cast(Of Object)().ToArray()
                i = CInt(item)
                ' The top entry has nowhere to go and is skipped.
                If i > 0 Then
                    o = lst.Items.Item(i)
                    lst.Items.RemoveAt(i)
                    lst.Items.Insert(i - iTemp, o)
                    lst.SelectedIndex = i - iTemp
                End If
            Next
        Catch ex As Exception
            Log.Write("AbstractPlus\Abstract.MoveListItemsUp", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of MoveListItemsUp: selected entries move down by one, or with Shift held by up to 20
    ''' places, limited by the room below the last selected entry.
    ''' </summary>
    Public Sub MoveListItemsDown(ByRef lst As ListBox)
        Try
            Dim iTemp As Integer = 1
            If lst.SelectedItems.Count = 0 Then Exit Sub
            If My.Computer.Keyboard.ShiftKeyDown Then       '  -- Key is pressed (20)
                ' The step is 20 or the room below the selection, whichever is smaller. For
                ' example, 30 items with the last selected item at 12 leaves 30 - 1 -
                ' 12 = 17.
                If 20 < lst.Items.Count - 1 - lst.SelectedIndices(lst.SelectedIndices.Count - 1) Then
                    iTemp = 20
                Else
                    iTemp = lst.Items.Count - 1 - lst.SelectedIndices(lst.SelectedIndices.Count - 1)
                End If
            End If
            Dim o As Object
            Dim arrIndices As New ArrayList
            Dim i As Integer
            For Each itm As Object In lst.SelectedIndices
                i = CInt(itm)
                arrIndices.Add(i)
            Next
            ' Reversing gives bottom-first processing. Moving entry i down shifts only entries
            ' between i+1 and its target, so the smaller indices still to come stay valid.
            arrIndices.Reverse()
            For Each item As Object In arrIndices
                i = CInt(item)
                ' The bottom entry is skipped. With Shift held and the bottom entry selected the
                ' step is 0, so the other entries are reinserted where they were.
                If i < lst.Items.Count - 1 And i >= 0 Then
                    o = lst.Items.Item(i)
                    lst.Items.RemoveAt(i)
                    lst.Items.Insert(i + iTemp, o)
                    lst.SelectedIndex = i + iTemp
                End If
            Next
        Catch ex As Exception
            Log.Write("AbstractPlus\Abstract.MoveListItemsDown", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text after the two-character "key=" prefix of the first segment starting with
    ''' sItemKey, or an empty string if none matches. For example, "x%p=True%v=12" with key "v"
    ''' gives "12". A key longer than one character never matches.
    ''' </summary>
    Public Function GetListItemsText(ByRef itm As String, ByVal sItemKey As String) As String
        Try
            GetListItemsText = String.Empty
            Dim sArray As Object = itm.Split("%")
            Dim ii As Integer
            ' Segment 0, before the first "%", is never examined; an empty later segment makes
            ' Substring throw.
            For ii = 1 To UBound(sArray)
                If sArray(ii).ToString.Substring(0, 1) = sItemKey Then
                    GetListItemsText = sArray(ii).ToString.Substring(2)
                    Exit For
                End If
            Next
        Catch ex As Exception
            Log.Write("AbstractPlus\Abstract.GetListItemsText", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds display text from the entry's Value flags and appends it after the part of Text
    ''' through the first "]".
    ''' </summary>
    Public Function SetListItemsText(ByRef itm As ListItem) As String
        Dim sArray As Object = itm.Value.Split("%")
        Dim ii As Integer
        Dim sResult As String = String.Empty
        Try
            Dim sText As String
            Dim bHasReadOnly As Boolean
            For ii = 1 To UBound(sArray)
                sText = sArray(ii).ToString.Substring(2)
                ' Each segment must be at least two characters long, or Substring throws; unknown
                ' prefixes are ignored.
                Select Case sArray(ii).ToString.Substring(0, 2)
                    Case "p="
                        ' The boolean flags add " p,", " i,", " r,", " c," and " d," only when
                        ' their value is exactly "True".
                        If sText = "True" Then sResult = String.Format("{0} p,", sResult)
                    Case "i="
                        If sText = "True" Then sResult = String.Format("{0} i,", sResult)
                    Case "r="
                        If sText = "True" Then sResult = String.Format("{0} r,", sResult)
                    Case "c="
                        If sText = "True" Then sResult = String.Format("{0} c,", sResult)
                    Case "d="
                        If sText = "True" Then sResult = String.Format("{0} d,", sResult)
                    Case "v="
                        If String.IsNullOrEmpty(sText.Trim) Then Continue For
                        sResult = String.Format("{0} ={1},", sResult, sText)
                    Case "l="
                        If String.IsNullOrEmpty(sText.Trim) Then Continue For
                        sResult = String.Format("{0} {1}", sResult, sText)
                    Case "b="
                        ' The b= flag is displayed as " v,", not " b,".
                        If sText = "True" Then sResult = String.Format("{0} v,", sResult)
                    Case "s="
                        If Not String.IsNullOrEmpty(sText.Trim) Then _
                            sResult = String.Format("{0}{1}{2}{3}{2}", sResult, vbTab, My.Resources.DisplayEditErrorsEditField2, sText)
                        ' bHasReadOnly is set even when the s= value is blank, which suppresses
                        ' the bracketed form below.
                        bHasReadOnly = True
                End Select
            Next ii
            Dim iProp As Integer = itm.Text.IndexOf("]")
            ' With an s= segment, only the collected flags and marker text are returned.
            ' Otherwise, Text "[AGE] x" with Value "k%p=True%v=5" gives "[AGE]", a tab, then "{ p,
            ' =5,}"; the doubled braces write literal braces. With no flags set, just "[AGE]" is
            ' returned.
            If bHasReadOnly Then
                SetListItemsText = sResult
            ElseIf Not String.IsNullOrEmpty(sResult.Trim) Then
                SetListItemsText = String.Format("{0}{1}{{{2}}}", itm.Text.Substring(0, iProp + 1), vbTab, sResult)
            Else
                SetListItemsText = itm.Text.Substring(0, iProp + 1)
            End If
        Catch ex As Exception
            Log.Write("AbstractPlus\Abstract.SetListItemsText", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Joins one column from every message row for the item, each followed by CRLF. bGetDefault
    ''' picks the default column over the normal one, null values are skipped, and no rows gives an
    ''' empty string.
    ''' </summary>
    Public Function GetPrompt(ByVal NAACCRItem As Integer, Optional ByVal bGetDefault As Boolean = False) As String
        Dim objReader As OleDbDataReader = objDBManager.GetFieldMessage(NAACCRItem)
        Dim sMessage As String = String.Empty
        Try
            If bGetDefault Then
                Do While objReader.Read
                    If Not IsDBNull(objReader(My.Resources.MessageDefaultField)) Then _
                        sMessage = String.Format("{0}{1}{2}", sMessage, objReader(My.Resources.MessageDefaultField), vbCrLf)
                Loop
                objReader.Close()
            Else
                Do While objReader.Read
                    If Not IsDBNull(objReader(My.Resources.MessageField)) Then _
                        sMessage = String.Format("{0}{1}{2}", sMessage, objReader(My.Resources.MessageField), vbCrLf)
                Loop
                objReader.Close()
            End If
            Return sMessage
        Catch ex As Exception
            Log.Write("AbstractPlus\Abstract.GetPrompt", ex.Message, True)
            Throw ex
        End Try
    End Function

End Module
