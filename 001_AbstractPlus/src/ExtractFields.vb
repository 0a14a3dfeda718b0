' Lets the user choose a named extract, build and order its list of dictionary fields, and save
' that list through objDisplayHandler. Choosing an extract in lstExtracts reloads lstTo with the
' extract's saved fields and lstFrom with the remaining dictionary fields. The editing buttons set
' bchanges, which btnClose_Click checks to offer a save. A save sets g_bUpdateDBMwAbs, and
' FormClosing then copies the extract fields from the Custom connection to the Master connection.
' g_ExportExtractID follows the selected extract.
Imports System.Text
Imports AbstractPlus.Logger

Public Class ExtractFields
    ''' <summary>
    ''' Set by each list-editing button and read by btnClose_Click to decide whether to ask about
    ''' saving.
    ''' </summary>
    Friend bchanges As Boolean

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, g_ContextSensitive_HelpProvider.HelpNamespace, HelpNavigator.TableOfContents)
    End Sub
    Private Sub btnSaveAs_Click(sender As Object, e As EventArgs) Handles btnSaveAs.Click
        Dim sRecords As New StringBuilder
        Dim extractItem As ListItem
        ' Captured before any selection change, because selecting a newly added extract reloads
        ' lstTo and would replace these fields.
        Dim fields As List(Of ListItem) = Me.lstTo.Items.Cast(Of ListItem).ToList()
        Try
            With Me.lstExtracts
                ' The current extract name is the default; a cancelled box returns an empty
                ' string.
                Dim extChangedName As String = InputBox(My.Resources.ExtractFieldsInputBoxMsg, _
                    My.Resources.ExtractFieldsInputBoxMsgTitle, .SelectedItem.Text)
                'check for no entry nor the entry
                If Not String.IsNullOrEmpty(extChangedName) And extChangedName <> .SelectedItem.Text Then
                    'check name length
                    If extChangedName.Length > 25 Then extChangedName = extChangedName.Substring(0, 25)
                    ' A new name becomes a new extract whose Value is the count plus one, so with
                    ' three extracts listed it gets 4; names over 25 characters are cut to 25.
                    extractItem = New ListItem
                    extractItem.Text = extChangedName
                    extractItem.Value = .Items.Count + 1
                    .Items.Insert(.Items.Count, extractItem)
                    .Refresh()
                    ' Setting SelectedIndex raises SelectedIndexChanged, which reloads lstTo and
                    ' lstFrom for the new item; the fields saved are those taken before.
                    .SelectedIndex = .Items.Count - 1
                ElseIf String.IsNullOrEmpty(extChangedName) Then
                    ' An empty name, including a cancelled box, stops here with nothing saved.
                    MessageBox.Show(My.Resources.ExtractFieldsName, My.Resources.ExtractFieldsNameTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                'changed to a string then call dataHandler event to write values to the database
                With sRecords
                    For Each extractItem In fields
                        ' Field numbers 10 and 20 give "10|20|", with a trailing separator.
                        .Append(extractItem.Value).Append("|")
                    Next
                End With
                ' If the name was left unchanged, the selection did not move, so the fields are
                ' saved to the current extract; otherwise SelectedItem is the new extract.
                objDisplayHandler.AddExtractFields(.SelectedItem.Value, sRecords.ToString, .SelectedItem.Text)
                ' Reloads both lists from the database so they show what was just saved.
                Loadlists()
            End With
            ' to insert a new record into the cache database so that a reload when exporting is removed
            g_bUpdateDBMwAbs = True
        Catch ex As Exception
            ' Logs, then passes the exception on to the caller.
            Log.Write("Problem occurred in ExtractFields.btnSaveAs_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            'moved final saves and updates to the ExtractFields_FormClosing()
            If bchanges Then
                ' Answering Yes runs the full save, including the name prompt.
                If MessageBox.Show(My.Resources.SaveChanges, My.Resources.SaveChangesTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    btnSaveAs_Click(sender, e)
                End If
            End If
            ' The export form is left with Export and Preview disabled after this form closes.
            With ExportNAACCRFile
                .btnExport.Enabled = False
                .btnPreview.Enabled = False
            End With
            ' Passes the extract that is selected at closing to the export code.
            g_ExportExtractID = Me.lstExtracts.SelectedItem.Value
            Me.Close()
        Catch ex As Exception
            Log.Write("Problem occurred in ExtractFields.btnClose_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        bchanges = True
        Me.lstTo.Items.Clear()
    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        bchanges = True
        Abstract.MoveListItemsUp(Me.lstTo)
    End Sub

    Private Sub btnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        bchanges = True
        Abstract.MoveListItemsDown(Me.lstTo)
    End Sub

    Private Sub btnRight_Click(sender As Object, e As EventArgs) Handles btnRight.Click
        Abstract.AddRemoveListItems(Me.lstFrom, Me.lstTo, False, False, False)
        bchanges = True
    End Sub

    Private Sub btnLeft_Click(sender As Object, e As EventArgs) Handles btnLeft.Click
        Abstract.AddRemoveListItems(Me.lstTo, Me.lstFrom, False, False, False)
        bchanges = True
    End Sub

    Private Sub ExtractFields_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        MyBase.Dispose()
        ' Returns focus to the export form once this form has gone.
        ExportNAACCRFile.Focus()
    End Sub
    '******************************************************************************************************
    '*  this is because the datahandler is holding the database connection open interfering with
    '*  when the use decides to change the DDF directory and import new data.
    '*****************************************************************************************************
    Private Sub ExtractFields_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Copies only after a save, and clears the flag so later closings skip the copy.
            If g_bUpdateDBMwAbs Then objDBManager.CopyExtractFields(dbConnection.Custom, dbConnection.Master)
            g_bUpdateDBMwAbs = False
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Log.Write("Problem occurred in ExtractFields.ExtractFields_FormClosing", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub ExtractFields_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dt As DataTable
        Try
            With Me.lstExtracts
                dt = objDisplayHandler.GetExtractDefinitions()
                .Items.Clear()
                Dim idx As Integer
                ' Rows are inserted in table order, so list positions match the row order.
                For Each dr As DataRow In dt.Rows
                    Dim li As New ListItem
                    li.Value = dr.Item("ExtractID")
                    li.Text = dr.Item("ExtractName")
                    .Items.Insert(idx, li)
                    idx += 1
                Next
                ' Setting this raises SelectedIndexChanged, which also runs Loadlists before the
                ' call below.
                .SelectedIndex = 0
                g_ExportExtractID = .SelectedItem.Value
            End With
            Loadlists()

        Catch ex As Exception
            Log.Write("Problem occurred in ExtractFields.Load", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub Loadlists()
        ' Gets the saved fields of the selected extract, with "field" and "FieldName" columns.
        Dim dt As DataTable = objDisplayHandler.LoadExtractFields(Me.lstExtracts.SelectedItem.Value, objApp.DictionaryTable)
        Dim fromdt As DataTable

        Try
            ' Gets the full dictionary for the current display, used to build the list of
            ' available fields.
            fromdt = objNAACCRDict.GetDictionary(objApp.DictionaryTable, g_lDisplayID, dbConnection.Custom, CStr(False), True)

            'NEED to refresh the mapping list
            With Me.lstTo
                .Items.Clear()
                For Each dr As DataRow In dt.Rows
                    Dim li As New ListItem
                    li.Value = dr.Item("field")
                    ' The text pairs the name with the number, for example "Sex [220]", and
                    ' lstFrom matches on this text.
                    li.Text = String.Format("{0} [{1}]", dr.Item("FieldName"), dr.Item("field"))
                    .Items.Add(li)
                Next
            End With
            'NEED to rebuild the from list minus the to selected
            With Me.lstFrom
                .Items.Clear()
                For Each dr As DataRow In fromdt.Rows
                    Dim li As New ListItem
                    li.Text = String.Format("{0} [{1}]", dr.Item("FieldName"), dr.Item("FieldNumber"))
                    li.Value = dr.Item("FieldNumber")
                    ' A dictionary field is left out of lstFrom when lstTo holds an item whose
                    ' text starts with the same name and bracketed number, so a chosen field is
                    ' not listed twice.
                    If Me.lstTo.FindString(li.Text) = -1 Then .Items.Add(li)
                Next
            End With

        Catch ex As Exception
            Log.Write("Problem occurred in ExtractFields.Loadlists", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Private Sub lstExtracts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstExtracts.SelectedIndexChanged
        Try
            ' Keeps g_ExportExtractID in step with the selection before the lists reload.
            g_ExportExtractID = Me.lstExtracts.SelectedItem.Value
            Loadlists()
        Catch ex As Exception
            Log.Write("Problem occurred in ExtractFields.Loadlists", ex.Message, True)
            Throw ex
        End Try
    End Sub
End Class
