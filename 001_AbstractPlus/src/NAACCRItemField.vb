''' <summary>
''' One NAACCR item as a row of the abstract buffer: the SSDI fields of the 2018+ schemas are added
''' to the buffer from it (TNM9_Method.GetSSDIBuffer).
''' </summary>
Public Class NAACCRItemField
    Public Property FieldName As String
    Public Property FieldNum As String
    Public Property Description As String
    Public Property FieldValue As String
    Public Property FieldIndex As String
    Public Property FieldSection As String
    Public Property FieldInvisible As String
    Public Property FieldProtected As String
    Public Property FieldDefault As String
    Public Property FieldLabel As String
    Public Property FieldMessage As String
    Public Property FieldCritical As String
    Public Property FieldDataType As String
    Public Property FieldLength As String
    Public Property FieldStart As String
    Public Property FieldStop As String
    Public Property FieldDataValue As String
    Public Property FieldAuditDataValue As String
    Public Property FieldJustification As String
    Public Property FieldAbstractTable As String
    Public Property FieldProtectedSSF As String
End Class

''' <summary>
''' Look-ups of single NAACCR items in the control table and the abstract buffer.
''' </summary>
Public Module NAACCRItems

    ''' <summary>
    ''' The item's row of the control table (dtControlTable) as a NAACCRItemField, with its value
    ''' from the abstract buffer when the buffer holds the item.
    ''' </summary>
    Public Function GetNAACCRItemDetail(ByVal itemNumber As Integer) As NAACCRItemField
        Dim item As New NAACCRItemField
        Dim rows As DataRow() = dtControlTable.Select("FieldNumber='" & itemNumber.ToString() & "'")
        item.FieldNum = itemNumber.ToString()
        If rows.Length > 0 Then
            Dim row As DataRow = rows(0)
            item.FieldName = ColumnText(row, "FieldName")
            item.Description = ColumnText(row, "FieldDescription")
            item.FieldIndex = ColumnText(row, "FieldIndex")
            item.FieldSection = ColumnText(row, "FieldSection")
            item.FieldInvisible = ColumnText(row, "FieldInvisible")
            item.FieldProtected = ColumnText(row, "FieldProtected")
            item.FieldDefault = ColumnText(row, "FieldDefault")
            item.FieldLabel = ColumnText(row, "FieldLabel")
            item.FieldMessage = ColumnText(row, "FieldMessage")
            item.FieldCritical = ColumnText(row, "FieldCritical")
            item.FieldDataType = ColumnText(row, "FieldPrompting")
            item.FieldLength = ColumnText(row, "FieldLength")
            item.FieldStart = ColumnText(row, "FieldStart")
            item.FieldStop = ColumnText(row, "FieldStop")
            item.FieldDataValue = ColumnText(row, "PromptingValue")
            item.FieldAuditDataValue = ColumnText(row, "AuditPromptValue")
            item.FieldJustification = ColumnText(row, "FieldJustify")
            item.FieldAbstractTable = ColumnText(row, "FieldAbstractTable")
            item.FieldProtectedSSF = ColumnText(row, "FieldProtectedSSF")
        End If
        If objbuffer IsNot Nothing AndAlso objbuffer.Columns.Contains("FieldNumber") Then
            Dim values As DataRow() = objbuffer.Select("FieldNumber='" & itemNumber.ToString() & "'")
            If values.Length > 0 Then item.FieldValue = ColumnText(values(0), "FieldValue")
        End If
        Return item
    End Function

    Private Function ColumnText(ByVal row As DataRow, ByVal column As String) As String
        If Not row.Table.Columns.Contains(column) OrElse IsDBNull(row(column)) Then Return String.Empty
        Return row(column).ToString()
    End Function

    ''' <summary>
    ''' The data items a TNM 7 schema needs to tell it apart (column ItemName: SSF1..SSF25, the
    ''' names TNM7_Method.UpdateSchemaSelection reads); ctrlIndex gets the item number of the first
    ''' when the caller has none yet and the item has no value on the screen.
    ''' </summary>
    Public Function GetRequiredSchemaDiscriminator(ByVal schemaNumber As Object, ByVal discriminator As TNM_Staging.DataElement, ByRef ctrlIndex As Integer) As DataTable
        Dim dt As New DataTable("SchemaDiscriminator")
        Dim ssfItems() As Integer = {naaccrItem_SSFactor1, naaccrItem_SSFactor2, naaccrItem_SSFactor3, naaccrItem_SSFactor4, naaccrItem_SSFactor5,
            naaccrItem_SSFactor6, naaccrItem_SSFactor7, naaccrItem_SSFactor8, naaccrItem_SSFactor9, naaccrItem_SSFactor10, naaccrItem_SSFactor11,
            naaccrItem_SSFactor12, naaccrItem_SSFactor13, naaccrItem_SSFactor14, naaccrItem_SSFactor15, naaccrItem_SSFactor16, naaccrItem_SSFactor17,
            naaccrItem_SSFactor18, naaccrItem_SSFactor19, naaccrItem_SSFactor20, naaccrItem_SSFactor21, naaccrItem_SSFactor22, naaccrItem_SSFactor23,
            naaccrItem_SSFactor24, naaccrItem_SSFactor25}
        Dim n As Integer
        dt.Columns.Add("ItemName")
        dt.Columns.Add("NAACCRItemNumber", GetType(Integer))
        Dim name As String = discriminator.ToString()
        If name.StartsWith("SiteSpecificFactor") AndAlso Integer.TryParse(name.Substring("SiteSpecificFactor".Length), n) AndAlso n >= 1 AndAlso n <= 25 Then
            dt.Rows.Add("SSF" & n, ssfItems(n - 1))
            Dim field As Control() = g_pnlMain.Controls.Find(CStr(ssfItems(n - 1)), True)
            If ctrlIndex = 0 AndAlso (field.Length = 0 OrElse field(0).Text.Trim().Length = 0) Then ctrlIndex = ssfItems(n - 1)
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Edits left out of the count when the display type suppresses the initial edits: the
    ''' warnings and messages, which a new abstract's empty fields raise.
    ''' </summary>
    Public Function IsEditType(ByVal err As AbstractPlus.EDITS50Wrapper.EditError) As Boolean
        Return err.MsgType Is Nothing OrElse Not err.MsgType.Trim().ToUpper().StartsWith("E")
    End Function
End Module
