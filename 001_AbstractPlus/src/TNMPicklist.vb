' A picklist dialog shows notes and a grid of codes from a DataSet the caller supplies, then
' returns the code the user double-clicks. The caller must set title, TNMDataset (table 0 with a
' "note" column, table 1 with the code rows) and TNMTable before the form loads. A double-click
' sets SelectedCode and closes the form with DialogResult.OK. Errors in either handler are logged,
' not raised.
Imports AbstractPlus.Logger
Imports TNM_Staging
Imports System.Windows.Forms

Public Class TNMPicklist

    Public TNMTable As TNMTable
    Public title As String
    Public SelectedCode As String   'code selected in grid
    Public TNMDataset As System.Data.DataSet

    Private Sub TNMPicklist_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            Me.Text = title
            Dim s As String
            s = ""

            'populate the notes text block at the top with all the column[0] data
            For Each r As DataRow In TNMDataset.Tables(0).Rows
                ' Each note ends with a newline, so two notes give two lines plus a trailing line
                ' break.
                s = s + r.Item("note") + System.Environment.NewLine
            Next
            textBoxNotes.Text = s

            ' we need to capture the sort column (code in this case) and then use the cell double click functionality.
            Dim m As Integer = 0
            For Each c As DataColumn In TNMDataset.Tables(1).Columns
                dgTable.Columns.Add("col" + m.ToString, c.ColumnName)
                ' "Description" fills the spare width, "Code" keeps the default width, and any
                ' other column is 200 pixels wide. Grid column m matches DataSet column m, and the
                ' row copy below relies on this.
                If c.ColumnName = "Description" Then
                    dgTable.Columns("col" + m.ToString).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                Else
                    If c.ColumnName = "Code" Then
                    Else
                        Me.dgTable.Columns(m).Width = 200
                    End If
                End If
                m = m + 1
            Next

            'populate the rest of the grid with all data

            For Each CodeRow As DataRow In TNMDataset.Tables(1).Rows
                Dim i1 As Integer = dgTable.Rows.Add()
                Dim i2 As Integer = 0

                For Each c As DataColumn In TNMDataset.Tables(1).Columns
                    Dim s2 As String = CodeRow.Item(i2)
                    dgTable.Rows(i1).Cells(i2).Value = s2
                    i2 = i2 + 1
                Next

            Next


        Catch ex As Exception
            Global.AbstractPlus.Logger.Log.Write(ex.Message, "AbstractPlus\TNMPicklist.TNMPicklist_Load", True)
        End Try


    End Sub
  
    Private Sub dgTable_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgTable.CellContentClick

    End Sub

    Private Sub dgTable_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgTable.CellDoubleClick
        Try
            ' The code column comes from TNMTable's column titles, not the grid: index 1 when the
            ' second title is "Code", otherwise index 0.
            If TNMTable.Columns.Count >= 2 AndAlso TNMTable.Columns(1).Title = "Code" Then
                SelectedCode = dgTable(1, e.RowIndex).Value
            Else
                SelectedCode = dgTable(0, e.RowIndex).Value
            End If


            Dim SelectedCodeArray() = SelectedCode.Split("-")
            ' A value such as "10-20" counts as a range, not a code, so SelectedCode is cleared,
            ' but the dialog still closes with OK.
            If SelectedCodeArray.Length = 2 Then
                If IsNumeric(SelectedCodeArray(0)) And IsNumeric(SelectedCodeArray(1)) Then
                    MessageBox.Show("Please enter a value in the range " + SelectedCode)
                    SelectedCode = ""
                End If
            End If

            'Click 'OK' button when form closes
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            Global.AbstractPlus.Logger.Log.Write(ex.Message, "AbstractPlus\TNMPicklist.TNMPicklist_Load", True)
        End Try

    End Sub

End Class
