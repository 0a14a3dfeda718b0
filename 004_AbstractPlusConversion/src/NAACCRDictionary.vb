' Builds a field dictionary for one display ID as a DataTable. Each row describes one record
' field: its name, item number, position and length, prompting data, default and current value,
' and whether it is critical. The four-argument GetDictionary runs three queries on an OleDb
' connection and copies the layout rows. It then fills defaults for fields listed in DisplayFields
' and flags fields listed in CriticalFields. The other overload wraps it and, through
' SetDictionary, keeps the result in rpDictionary, which the lookups without a table argument
' search by position. App must be set before a build whose DisplayFields list item 50 or 570.
Imports AbstractPlus.Utility
Imports AbstractPlus.InterOp
Imports System.Runtime.InteropServices
Imports AbstractPlus.Common
Imports AbstractPlus.Entities
Imports AbstractPlus.EditHelper
Imports AbstractPlus.NAACCRLayout

Imports System.Data.Common
Imports System.Data.OleDb
Imports Microsoft.VisualBasic


Public Class NAACCRDictionary
    Dim objDBManager As DataAccessLayer
    ''' <summary>
    ''' Dictionary searched by the lookups that take no table. It stays Nothing until SetDictionary
    ''' or the five-argument GetDictionary runs, and those lookups throw until then.
    ''' </summary>
    Dim rpDictionary As DataTable
    Dim pApp As ApplicationSetting
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Opens the connection if it is closed, builds the dictionary and, by default, stores it.
    ''' Unlike the other overload, it logs any error and returns Nothing instead of throwing, so
    ''' callers must test the result. Neither overload closes the connection.
    ''' </summary>
    Public Function GetDictionary(ByVal strDictionaryTable As String, ByVal iDisplayID As Integer, ByVal cn As OleDbConnection, ByVal User As String, Optional ByVal bSetDictionary As Boolean = True) As DataTable
        Try
            log.Write("AbstractPlus.Conversion\NAACCRDictionary.", "Opening database connection from NAACCRDictionary", True)
            If cn.State = ConnectionState.Closed Then cn.Open()
            Dim dt As DataTable = GetDictionary(strDictionaryTable, iDisplayID, User, cn)
            If bSetDictionary Then SetDictionary(dt)
            Return dt
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\NAACCRDictionary.GetDictionary", ex.Message, True)
            Return Nothing
        End Try
    End Function
    Public Property App As ApplicationSetting
        Get
            Return pApp
        End Get
        Set(ByVal value As ApplicationSetting)
            pApp = value
        End Set
    End Property
    Public Function GetDictionary(ByVal strDictionaryTable As String, ByVal iDisplayID As Integer, ByVal User As String, ByVal cn As OleDbConnection) As DataTable
        Dim iC As Integer
        ' The table is named after the display ID; display 3 gives a table named "3". Its columns
        ' are added without a type, so they hold strings, and the -1, False, 0 and 1 written below
        ' are stored as text.
        Dim dtDictionary As New DataTable(CStr(iDisplayID))
        Dim fieldname As New DataColumn("FieldName")
        Dim fieldnumber As New DataColumn("FieldNumber")
        Dim fielddescription As New DataColumn("FieldDescription")
        Dim FieldStart As New DataColumn("FieldStart")
        Dim FieldLength As New DataColumn("FieldLength")
        Dim FieldStop As New DataColumn("FieldStop")
        Dim FieldGridrow As New DataColumn("FieldGridRow")
        Dim FieldJustify As New DataColumn("FieldJustify")
        Dim FieldPromptType As New DataColumn("FieldPromptType")
        Dim FieldPromptIndex As New DataColumn("FieldPromptIndex")
        Dim AuditPromptValue As New DataColumn("AuditPromptValue")
        Dim FieldAbstractTable As New DataColumn("FieldAbstractTable")
        Dim FieldInvisible As New DataColumn("FieldInvisible")
        Dim FieldProtected As New DataColumn("FieldProtected")
        Dim FieldValue As New DataColumn("FieldValue")
        Dim FieldAlias As New DataColumn("FieldAlias")
        Dim FieldEdithandle As New DataColumn("FieldEditHandle")
        Dim FieldCritical As New DataColumn("FieldCritical")
        Dim FieldDefault As New DataColumn("FieldDefault")
        Dim dr_NewDictionary As DataRow
        Dim odbCmd As OleDbCommand
        Dim odbAdapter As OleDbDataAdapter
        Dim dbDictionary As New DataSet("NAACCRDataset")
        Dim dtDictionary_Layout As New DataTable("DictionaryTable")
        Dim dtNddb As New DataTable("DisplayFields")
        Dim dtCriticalFields As New DataTable("CriticalFields")
        Try
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If

            ' Only layout rows with a nonzero ctl_array_ap become dictionary fields, and their
            ' order sets the row order of the result.
            odbCmd = New OleDbCommand("SELECT * FROM " & strDictionaryTable.Trim & " WHERE  ctl_array_ap <> 0", cn)
            odbAdapter = New OleDbDataAdapter(odbCmd)
            dtDictionary_Layout.TableName = strDictionaryTable
            odbAdapter.Fill(dtDictionary_Layout)

            If cn.State = ConnectionState.Closed Then cn.Open()

            odbCmd.Connection = cn
            ' DisplayFields and CriticalFields are filtered by display ID here, then matched by
            ' item number in the loops below.
            odbCmd = New OleDbCommand("SELECT * FROM DisplayFields WHERE displayfields.displayID = " & iDisplayID, cn)
            odbAdapter = New OleDbDataAdapter(odbCmd)
            odbAdapter.Fill(dtNddb)

            If cn.State = ConnectionState.Closed Then cn.Open()

            odbCmd.Connection = cn
            odbCmd = New OleDbCommand("SELECT * FROM CriticalFields WHERE displayid = " & iDisplayID, cn)
            odbAdapter = New OleDbDataAdapter(odbCmd)
            odbAdapter.Fill(dtCriticalFields)

            dtDictionary.Columns.Add(fieldname)
            dtDictionary.Columns.Add(fieldnumber)
            dtDictionary.Columns.Add(fielddescription)
            dtDictionary.Columns.Add(FieldStart)
            dtDictionary.Columns.Add(FieldLength)
            dtDictionary.Columns.Add(FieldStop)
            dtDictionary.Columns.Add(FieldGridrow)
            dtDictionary.Columns.Add(FieldJustify)
            dtDictionary.Columns.Add(FieldPromptType)
            dtDictionary.Columns.Add(FieldPromptIndex)
            dtDictionary.Columns.Add(AuditPromptValue)
            dtDictionary.Columns.Add(FieldAbstractTable)
            dtDictionary.Columns.Add(FieldInvisible)
            dtDictionary.Columns.Add(FieldProtected)
            dtDictionary.Columns.Add(FieldValue)
            dtDictionary.Columns.Add(FieldAlias)
            dtDictionary.Columns.Add(FieldEdithandle)
            dtDictionary.Columns.Add(FieldCritical)
            dtDictionary.Columns.Add(FieldDefault)

            dbDictionary.Tables.Add(dtDictionary)

            ' First pass: one dictionary row per layout row. Each row gets an empty value, and
            ' FieldGridRow and FieldEditHandle are set to -1. A DBNull abstract table or alias
            ' becomes an empty string. FieldDefault and FieldCritical are left unset.
            For Each DictionartRows As DataRow In dtDictionary_Layout.Rows
                dr_NewDictionary = dtDictionary.NewRow()

                dr_NewDictionary("FieldName") = DictionartRows("FieldName")
                dr_NewDictionary("FieldNumber") = DictionartRows("NAACCR_Item_No")
                dr_NewDictionary("FieldDescription") = DictionartRows("Description")
                dr_NewDictionary("FieldValue") = String.Empty
                dr_NewDictionary("FieldLength") = DictionartRows("FieldLength")
                dr_NewDictionary("FieldStart") = DictionartRows("ColumnStart")
                dr_NewDictionary("FieldStop") = DictionartRows("ColumnStop")
                dr_NewDictionary("FieldJustify") = DictionartRows("Justification")
                dr_NewDictionary("FieldPromptType") = DictionartRows("Prompting")
                dr_NewDictionary("FieldPromptIndex") = DictionartRows("PromptingValue")
                dr_NewDictionary("AuditPromptValue") = DictionartRows("AuditPromptValue")
                dr_NewDictionary("FieldAbstractTable") = IIf(IsDBNull(DictionartRows("APAbsTable")) = True, _
                                                                 String.Empty, DictionartRows("APAbsTable"))
                dr_NewDictionary("FieldInvisible") = False
                dr_NewDictionary("FieldProtected") = DictionartRows("Protected")
                dr_NewDictionary("FieldGridRow") = -1
                dr_NewDictionary("FieldAlias") = IIf(IsDBNull(DictionartRows("Alias")) = True, _
                                                    String.Empty, DictionartRows("Alias"))

                dr_NewDictionary("FieldEditHandle") = -1

                dtDictionary.Rows.Add(dr_NewDictionary)
            Next


            ' iC is a row index kept in step with the For Each by the increment at the end of the
            ' body, so Rows(iC) and DictionartRows are the same row. A skipped increment would
            ' misalign every later row.
            For Each DictionartRows As DataRow In dtDictionary.Rows
                Dim row_NDDB() As DataRow = dtNddb.Select("DisplayID = " _
                                    & iDisplayID & " AND Naaccr_Item_No= " _
                                    & dtDictionary.Rows(iC)("fieldnumber").ToString.Trim)
                ' Only fields listed in DisplayFields for this display get a default and a value.
                ' Other fields keep FieldDefault as DBNull and FieldValue as empty.
                If row_NDDB.Length > 0 Then

                    ' The first pass never set FieldDefault, so it becomes an empty string here
                    ' and the test below is true for every listed field.
                    dtDictionary.Rows(iC)("FieldDefault") = IIf(IsDBNull(DictionartRows("FieldDefault")) = True, String.Empty, DictionartRows("FieldDefault").ToString)

                    If (String.IsNullOrEmpty(DictionartRows("FieldDefault").ToString)) Then

                        ' Sets program defaults by item number: 10 gets "A", 50 gets the App
                        ' record version, and 570 gets the user when App allows auto-fill. Item
                        ' 2100 gets today's date as yyyyMMdd, 10011 the current time, and 10012
                        ' zero. All other items keep an empty default.
                        Select Case CStr(DictionartRows("fieldnumber"))
                            Case "10" ' naaccr Record type field

                                dtDictionary.Rows(iC)("FieldDefault") = "A"

                            Case "50"


                                dtDictionary.Rows(iC)("FieldDefault") = App.RecordVersion

                            Case "570" ' naaccr record abstractor field
                                If App.AutoFillAbstractor Then

                                    dtDictionary.Rows(iC)("FieldDefault") = User
                                End If

                            Case "2100" ' naaccr record abstracted date field
                                dtDictionary.Rows(iC)("FieldDefault") = Format(Today, "yyyyMMdd")

                            Case "2170"

                                If String.Format("{0}", (dtDictionary.Rows(iC)("FieldDefault"))) = String.Empty Then
                                    dtDictionary.Rows(iC)("FieldDefault") = "AP " + _
                                        String.Format("{0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, _
                                                      My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)
                                End If
                            Case "10011"


                                dtDictionary.Rows(iC)("FieldDefault") = DateTime.Now
                            Case "10012" ' submission flag
                                dtDictionary.Rows(iC)("FieldDefault") = 0
                        End Select


                        ' Copies the chosen default, or empty text when none was chosen, into the
                        ' field's starting value.
                        dtDictionary.Rows(iC)("FieldValue") = String.Format("{0}", DictionartRows("FieldDefault"))
                    End If 'fieldname
                End If
                iC += 1
            Next

            ' now we get the display fields set for critical rules.

            For iC = 0 To dtDictionary.Rows.Count - 1

                ' A field is critical when CriticalFields has a row for this display and item
                ' number. FieldCritical then becomes 1; otherwise it is 0.
                Dim row_CDDB() As DataRow = dtCriticalFields.Select("displayID = " _
                                    & iDisplayID & " AND naaccr_item_no= " _
                                    & dtDictionary.Rows(iC)("fieldnumber"))
                If row_CDDB.Length > 0 Then
                    dtDictionary.Rows(iC)("FieldCritical") = 1
                Else
                    dtDictionary.Rows(iC)("FieldCritical") = 0
                End If
            Next

            ' The dictionary is the only table in its DataSet, so Tables(0) is dtDictionary.
            Return dbDictionary.Tables(0)
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\NAACCRDictionary.GetDictionary", ex.Message, True)
            Throw ex
        End Try


    End Function

    Public Sub SetDictionary(myTable As DataTable)
        rpDictionary = myTable
    End Sub

    ''' <summary>
    ''' Matches the name case-insensitively against either the description or the field name.
    ''' Returns the first hit's item number converted to Integer, or -1 when no row matches.
    ''' </summary>
    Public Function GetNAACCRNumberByFieldName(ByVal strName As String) As Integer
        Dim iC As Integer

        For iC = 0 To rpDictionary.Rows.Count - 1
            If String.Compare(CStr(rpDictionary.Rows(iC)("FieldDescription")), strName, True) = 0 Or _
                String.Compare(CStr(rpDictionary.Rows(iC)("FieldName")), strName, True) = 0 Then
                Return rpDictionary.Rows(iC)("FieldNumber")
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Returns the position of the first row holding this grid row, or -1. GetDictionary starts
    ''' every row at -1, so a search for -1 returns the first row not yet assigned a grid row.
    ''' </summary>
    Public Function GetIndexByGridRow(ByVal iFieldGridRow As Integer) As Integer
        Dim iC As Integer

        For iC = 0 To rpDictionary.Rows.Count - 1
            If rpDictionary.Rows(iC)("FieldGridRow") = iFieldGridRow Then
                Return iC
            End If
        Next

        Return -1


    End Function
    ''' <summary>
    ''' Same search over a table passed in, so it works without SetDictionary having been called.
    ''' </summary>
    Public Function GetIndexByGridRow(ByVal iFieldGridRow As Integer, ByVal objDictionary As DataTable) As Integer
        Dim iC As Integer

        For iC = 0 To objDictionary.Rows.Count - 1
            If objDictionary.Rows(iC)("FieldGridRow") = iFieldGridRow Then
                Return iC
            End If
        Next

        Return -1

    End Function

    ''' <summary>
    ''' Returns the position of the first row whose item number equals the given text, or -1. The
    ''' overload below searches a table passed in instead.
    ''' </summary>
    Public Function GetIndexByNAACCRNumber(ByVal strNAACCRNumber As String) As Integer
        Dim iC As Integer

        For iC = 0 To rpDictionary.Rows.Count - 1
            If rpDictionary.Rows(iC)("FieldNumber") = strNAACCRNumber Then
                Return iC
            End If
        Next

        Return -1

    End Function
    Public Function GetIndexByNAACCRNumber(ByVal strNAACCRNumber As String, ByVal objDictionary As DataTable) As Integer
        Dim iC As Integer

        For iC = 0 To objDictionary.Rows.Count - 1
            If objDictionary.Rows(iC)("FieldNumber") = strNAACCRNumber Then
                Return iC
            End If
        Next

        Return -1

    End Function

    ''' <summary>
    ''' Compares item numbers numerically and returns the first matching description. A miss returns
    ''' a single space, not an empty string.
    ''' </summary>
    Public Function GetFieldDescriptionByNAACCR_Item_no(ByVal iNAACCRItem As Integer, ByVal dtDictionary As DataTable) As String
        Dim iC As Integer

        For iC = 0 To dtDictionary.Rows.Count - 1
            If dtDictionary.Rows(iC)("FieldNumber") = iNAACCRItem Then
                Return dtDictionary.Rows(iC)("FieldDescription")
            End If
        Next
        Return " "
    End Function

End Class
