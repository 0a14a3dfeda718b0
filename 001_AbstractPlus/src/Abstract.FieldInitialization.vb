' Loads a stored abstract into the main form's controls and supplies the helpers used around that
' load: audit column headers, SSDI values, TNM schema selection and capture of a few original
' values. InitAbstractFields passes objbuffer to objDBManager.LoadAbstract, then reads it as a
' table with one row per field. Each row is matched to a control whose Name equals its
' FieldNumber. LoadSSDIValues later reads the same objbuffer, so it relies on that table still
' holding the loaded abstract. Each method logs a failure under its own name through
' Logger.Log.Write and rethrows it to the caller.
Imports AbstractPlus.Common
Imports AbstractPlus.Entities
Imports AbstractPlus.BLL
Imports AbstractPlus.Utility
Imports AbstractPlus.Neoadjuvant
Imports AbstractPlus.EditHelper
Imports AbstractPlus.XMLAbstract
Imports AbstractPlus.NAACCRLayout
Imports AbstractPlus.Nconv2_1
Imports XMLExchangePlus
Imports System.Runtime.InteropServices

Imports System.Data.SqlClient
Imports Stimulsoft

Partial Module Abstract

#Region "Abstract Audit"
    ''' <summary>
    ''' Builds eight header labels for audit columns 2 through 9 and places them in a row at
    ''' vertical position r on g_pnlMain. Each label is 150 pixels wide, and the Left values step by
    ''' 155 from 215, which leaves a 5 pixel gap between columns.
    ''' </summary>
    Public Sub CreateAuditAbstractColumnLabels(f As Font, r As Integer)
        Try
            For iCol = 2 To 9
                Dim cLbl As New Label
                With cLbl
                    .Font = f
                    .AutoSize = False
                    .AutoEllipsis = False
                    .Width = 150
                    .Height = 20

                    .ForeColor = Color.White
                    .BackColor = Color.MidnightBlue
                    Select Case iCol
                        Case 2
                            .Text = My.Resources.ColumnHeaderCode
                            .Left = 215
                        Case 3
                            .Text = My.Resources.ColumnHeaderReCode
                            .Left = 370
                        Case 4
                            .Text = My.Resources.ColumnHeaderCountDiscrepancy
                            .Left = 525
                        Case 5
                            .Text = My.Resources.ColumnHeaderAuditorComment
                            .Left = 680
                        Case 6
                            .Text = My.Resources.ColumnHeaderReconcileComment
                            .Left = 835
                            ' The reconcile, classification, discrepancy and type headers are
                            ' shown only once the audit is complete. Visibility is fixed when the
                            ' label is created, so changing g_bAuditComplete afterwards does not
                            ' affect labels that already exist.
                            If g_bAuditComplete Then
                                .Visible = True
                            Else
                                .Visible = False
                            End If
                        Case 7
                            .Text = My.Resources.ColumnHeaderClassification
                            .Left = 990
                            If g_bAuditComplete Then
                                .Visible = True
                            Else
                                .Visible = False
                            End If
                        Case 8
                            .Text = My.Resources.ColumnHeaderDiscrepancy
                            .Left = 1145
                            If g_bAuditComplete Then
                                .Visible = True
                            Else
                                .Visible = False
                            End If
                        Case 9
                            .Text = My.Resources.ColumnHeaderType
                            .Left = 1300
                            If g_bAuditComplete Then
                                .Visible = True
                            Else
                                .Visible = False
                            End If
                    End Select
                    .TextAlign = ContentAlignment.MiddleCenter
                    .Top = r
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                    g_pnlMain.Controls.Add(cLbl)
                End With
            Next
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.CreateAuditAbstractColumnLabels", ex.Message, True)
            Throw ex
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Initializes all the Abstract Fields controls and their values
    ''' </summary>
    ''' <remarks>All Abstract controls are on the main form</remarks>
    Public Sub InitAbstractFields()
        ' Walks every row of the loaded field table and writes its value to the control named by
        ' its FieldNumber. Values are padded, defaulted or turned into AJCC version strings on the
        ' way, and the patient's display name is built from items 2230, 2240 and 2250. The method
        ' needs LoadAbstract to return True; otherwise no control is touched and only the cleared
        ' patient name remains.
        Dim pnlControls As Panel = g_pnlMain
        Dim ctl As Control
        Dim currentRow As DataRow
        Dim currentItemName As String = String.Empty
        Dim patientNameLast As String = String.Empty
        Dim patientNameFirst As String = String.Empty
        Dim patientNameMiddle As String = String.Empty
        Dim fieldDefault As String = String.Empty
        Dim retVal As Boolean
        Dim ajccVersionInfo As TNM9_Staging.AjccVersion

        Try
            ' Raised for the duration of the load; this method lowers it again only on the
            ' exception path.
            g_bLoadingAbstract = True
            g_strPaientName = String.Empty
            retVal = objDBManager.LoadAbstract(g_iSelectedAbstract, objbuffer)
            ajccVersionInfo = New TNM9.TNM9Helper().GetAJCCAPIVersion()

            If retVal Then
                Dim abs As DataTable = objbuffer
                Dim tabIndex As Integer = 0
                If abs.Rows.Count > 0 Then
                    currentRow = abs.Rows(0)
                    For Each currentRow In abs.Rows
                        currentItemName = currentRow("FieldNumber").ToString()
                        Debug.WriteLine("Item " & currentItemName)
                        ' Rows prompted with "X" go to the alternate panel, and they are written
                        ' only when exactly one control there has the field's number as its name.
                        If currentRow("FieldPrompting").ToString.ToUpper = "X" Then
                            If g_pnlAlternate.Controls.Find(CStr(currentRow.Item("FieldNumber")), True).Length = 1 Then
                                ctl = g_pnlAlternate.Controls.Find(CStr(currentRow.Item("FieldNumber")), True)(0)
                                ctl.Text = CStr(currentRow.Item("FieldValue"))
                            End If
                        Else
                            'adding code to handle conditional addition of controls based on registry
                            If pnlControls.Controls.Find(CStr(currentRow.Item("FieldNumber")), True).Length = 0 Then
                                fieldDefault = CStr(IIf(IsDBNull(currentRow.Item("FieldDefault")), String.Empty, currentRow.Item("FieldDefault")))
                                If fieldDefault <> "" AndAlso (g_iSelectedAbstract = 0 Or g_bAbstractCopy = True) Then
                                    currentRow("FieldValue") = fieldDefault
                                End If
                            Else
                                ctl = pnlControls.Controls.Find(CStr(currentRow.Item("FieldNumber")), True)(0)

                                tabIndex = tabIndex + 1
                                fieldDefault = CStr(IIf(IsDBNull(currentRow.Item("FieldDefault")), String.Empty, currentRow.Item("FieldDefault")))
                                ' Receives the stored FieldValue before any default or padding is
                                ' applied.
                                RecordInitialValue(CStr(currentRow.Item("FieldNumber")), currentRow.Item("FieldValue").ToString())
                                Dim value As String = ctl.Text
                                ' This value is used only when both the stored value and the
                                ' default are empty; in that case the control's current text is
                                ' written back, with AJCC version items replaced as GetVersionInfo
                                ' decides.
                                value = GetVersionInfo(ajccVersionInfo, currentItemName, value)
                                If Not String.IsNullOrEmpty(CStr(IIf(IsDBNull(currentRow.Item("FieldValue")), String.Empty, currentRow.Item("FieldValue")))) Or Not String.IsNullOrEmpty(fieldDefault) Then
                                    ' Defaults fill an empty value only for a new or copied
                                    ' abstract. An existing abstract with an empty stored value
                                    ' falls through to the padding branch instead.
                                    If String.IsNullOrEmpty(currentRow.Item("FieldValue").ToString()) And (g_iSelectedAbstract = 0 Or g_bAbstractCopy = True) Then
                                        If String.IsNullOrEmpty(fieldDefault) Then
                                            value = String.Empty
                                        Else
                                            value = fieldDefault
                                        End If
                                    Else
                                        value = currentRow.Item("FieldValue").ToString()
                                        ' A blank value is cleared unless the field is prompted
                                        ' with "T". For a "T" field with justify "R", a blank
                                        ' value becomes FieldLength spaces.
                                        If value.Trim = "" And currentRow.Item("FieldPrompting").ToString <> "T" Then
                                            value = String.Empty
                                        Else
                                            Dim zeroFilled As String = ""
                                            'pad ctl.Text based on JUSTIFY and LENGTH from MRHDR 
                                            If Not IsDBNull(currentRow.Item("FieldJustify")) Then
                                                If currentRow.Item("FieldJustify") = "R" Then
                                                    ' The pad count is FieldLength minus the trimmed
                                                    ' length. For example, length 5 and value "12" give
                                                    ' "   12" for R, "00012" for Y and "   12" for B. A
                                                    ' value longer than FieldLength gives a negative
                                                    ' count, which PadRight and StrDup reject with an
                                                    ' exception that is caught below.
                                                    value = $"{zeroFilled.PadRight(CType(currentRow.Item("FieldLength") - value.Trim.Length, Integer))}{value.Trim}"
                                                ElseIf currentRow.Item("FieldJustify") = "Y" Then
                                                    If value.Trim.Length > 0 Then
                                                        value = $"{StrDup(CType(currentRow.Item("FieldLength") - value.Trim.Length, Integer), "0")}{value.Trim}"
                                                    End If
                                                ElseIf currentRow.Item("FieldJustify") = "B" Then
                                                    If value.Trim.Length > 0 Then
                                                        value = StrDup(CType(currentRow.Item("FieldLength") - value.Trim.Length, Integer), " ") & value.Trim
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' Captures the finished text of the name items so the display
                                    ' name can be assembled after the loop.
                                    Select Case currentRow.Item("FieldNumber")
                                        Case "2230"
                                            patientNameLast = value
                                        Case "2240"
                                            patientNameFirst = value
                                        Case "2250"
                                            patientNameMiddle = value
                                    End Select

                                    ' Combo boxes are compared by full type name. When Findstring
                                    ' locates no entry, the raw value is still shown through
                                    ' ComboText.
                                    If ctl.GetType().FullName = GetType(RPCombobox.RPCombobox).FullName Then
                                        CType(ctl, RPCombobox.RPCombobox).SelectedIndex = CType(ctl, RPCombobox.RPCombobox).Findstring(value)
                                        If CType(ctl, RPCombobox.RPCombobox).SelectedIndex < 0 Then CType(ctl, RPCombobox.RPCombobox).ComboText = value
                                    Else
                                        ' Social numbers are zero-padded on the left to nine
                                        ' characters and then split 3-2-4. For example, "12345678"
                                        ' becomes "012-34-5678". Characters beyond the ninth are
                                        ' dropped by the Substring calls.
                                        If currentRow.Item("FieldName").ToString.ToUpper = My.Resources.SocialField And Not String.IsNullOrEmpty(value) Then
                                            value = value.PadLeft(9, "0"c)
                                            value = $"{ value.Substring(0, 3)}-{ value.Substring(3, 2)}-{ value.Substring(5, 4)}"
                                        End If
                                        ctl.Text = value
                                    End If

                                    Dim itemNumber As Integer = CInt(currentRow.Item("FieldNumber"))
                                    ' Only items 2861 through 2930 honour FieldProtected.
                                    ' Boolean.TryParse accepts only true or false text, so any
                                    ' other content leaves the field editable. A protected field
                                    ' also has its companion control, named "btn" plus the item
                                    ' number, disabled.
                                    If itemNumber >= 2861 AndAlso itemNumber <= 2930 Then
                                        Dim ctlProtected As Boolean
                                        Boolean.TryParse(currentRow.Item("FieldProtected").ToString, ctlProtected)
                                        If ctlProtected Then
                                            ctl.Enabled = False
                                            SetAbstractFieldsStatus("btn" & CInt(currentRow.Item("FieldNumber")), False)
                                        End If
                                    End If

                                ElseIf Not ctl Is Nothing Then
                                    ctl.Text = value
                                End If
                                ' Cleared so that a row which finds no control cannot reuse the
                                ' previous row's control.
                                ctl = Nothing

                            End If
                        End If
                    Next
                End If
            End If

            'Getting Patient Name
            If Not String.IsNullOrEmpty(patientNameLast) Then
                ' Produces, for example, "Smith, John A". When the last name is empty, the name
                ' stays blank even if the first and middle names are present.
                g_strPaientName = $"{patientNameLast}, {patientNameFirst} {patientNameMiddle}"
            End If

        Catch ex As Exception
            g_bLoadingAbstract = False
            Logger.Log.Write("AbstractPlus\Abstract.InitAbstractFields", ex.Message, True)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Supplies AJCC version text for three pairs of items: 2156/2157, 2158/2159 and 2117/2118. The
    ''' first item of each pair always takes the current version from ajccVersionInfo. The second
    ''' keeps a non-blank existing value and is filled only when blank. Every other item returns
    ''' currentValue unchanged.
    ''' </summary>
    Private Function GetVersionInfo(ajccVersionInfo As TNM9_Staging.AjccVersion, naaccrItemNumber As String, currentValue As String) As String
        Try
            Select Case naaccrItemNumber
                Case "2156"
                    Return ajccVersionInfo.AJCCApiVersionBase
                Case "2157"
                    If currentValue.Trim() = "" Then
                        Return ajccVersionInfo.AJCCApiVersionBase
                    Else
                        Return currentValue
                    End If
                Case "2158"
                    Return ajccVersionInfo.AJCCCancerSurvApiVersionCurrent
                Case "2159"
                    If currentValue.Trim() = "" Then
                        Return ajccVersionInfo.AJCCCancerSurvApiVersionCurrent
                    Else
                        Return currentValue
                    End If
                Case "2117"
                    Return ajccVersionInfo.SchemaIdVersionCurrent
                Case "2118"
                    If currentValue.Trim() = "" Then
                        Return ajccVersionInfo.SchemaIdVersionCurrent
                    Else
                        Return currentValue
                    End If
                Case Else
                    Return currentValue
            End Select
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.GetVersionInfo", ex.Message, True)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Copies stored values into SSDI controls on pnlSSDI. Each data item's string form is used
    ''' both as the FieldNumber to filter objbuffer and as the name of the control to fill. An item
    ''' with no row in the table sets its control to an empty string, and an item with no matching
    ''' control is skipped.
    ''' </summary>
    Public Sub LoadSSDIValues(pnlSSDI As Panel, ssdis As List(Of TNM9_Staging.DataItem))
        Dim dt As DataTable
        Dim strItem As String
        Try
            dt = objbuffer

            For Each SSDI In ssdis
                strItem = CStr(SSDI)
                Dim val As String = ""
                ' The item text is placed inside single quotes in a DataTable.Select filter. If
                ' several rows match, only the first row's value is used.
                Dim ssdiFields = dt.Select("FieldNumber='" & strItem & "'")
                If ssdiFields.Length > 0 Then
                    val = ssdiFields(0)("FieldValue").ToString()
                End If
                Debug.WriteLine("Loading SSDI Values For " & strItem & " Value: " & val)
                If pnlSSDI.Controls.Find(strItem, True).Length > 0 Then pnlSSDI.Controls.Find(strItem, True)(0).Text = val

            Next
        Catch ex As Exception
            ' The log entry includes the item being processed so the failing SSDI can be
            ' identified.
            Logger.Log.Write("AbstractPlus\Abstract.LoadSSDIValues", ex.Message & " NAACCR Item : " & strItem, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Chooses a staging schema from the first four characters of the diagnosis date, read as a
    ''' year. If the trimmed date is shorter than four characters, nothing happens. For a value
    ''' starting with 2017, the TNM7 basic schema is requested; for 2018 or later, the TNM9 schema
    ''' is selected. Non-numeric year text makes CDbl throw an exception, which is logged and
    ''' rethrown.
    ''' </summary>
    Private Sub LoadTNMSchema()
        Dim tnmSchemaInfo As New Object
        Dim dxYear As String = ""
        Try
            dxYear = TNM9_Method.GetFieldValue(naaccrItem_DxDate)
            ' TNMFieldSet receives the trimmed year, while the comparisons below read the first
            ' four characters of the untrimmed value.
            If dxYear.Trim.Length >= 4 Then
                TNMFieldSet(dxYear.Trim.Substring(0, 4))

                If CDbl(TNM9_Method.GetFieldValue(naaccrItem_DxDate).Substring(0, 4)) < 2016 Then

                ElseIf CDbl(TNM9_Method.GetFieldValue(naaccrItem_DxDate).Substring(0, 4)) >= 2016 And CDbl(TNM9_Method.GetFieldValue(naaccrItem_DxDate).Substring(0, 4)) < 2018 Then
                    errorCode_7 = TNM7_GetBasicSchema()
                    If TNM7_Schema Is Nothing Then
                        MessageBox.Show($"Schema for TNM field Lookup is not set yet.{vbCrLf}{vbCrLf}" +
                                            $"Please select appropriate value for the following fields{vbCrLf}Primary Site{vbCrLf}Histologic{vbCrLf}ICDO3",
                                            "Schema", MessageBoxButtons.OK)
                    End If
                ElseIf CDbl(TNM9_Method.GetFieldValue(naaccrItem_DxDate).Substring(0, 4)) >= 2018 Then
                    ' The TNM9 schema is selected only when IsReadyForBasicSchema agrees. The
                    ' prompt then appears whenever TNM9_SchemaNumber is still 0, whether or not a
                    ' selection was attempted.
                    If IsReadyForBasicSchema() Then
                        errorCode_9 = SelectBasicSchema_9()
                    End If

                    If TNM9_SchemaNumber = 0 Then
                        MessageBox.Show($"Schema for TNM field Lookup is not set yet.{vbCrLf}{vbCrLf}" +
                                            $"Please select appropriate value for the following fields{vbCrLf}Primary Site{vbCrLf}Histologic{vbCrLf}ICDO3",
                                            "Schema", MessageBoxButtons.OK)
                    End If
                End If
            End If
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.LoadTNMSchema", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the diagnosis year and the original primary site, histology and behavior in module
    ''' fields. Only the four listed item numbers are kept; any other number is ignored. The year is
    ''' stored only when the value has at least four non-space characters, and it takes the first
    ''' four characters of the untrimmed value.
    ''' </summary>
    Private Sub RecordInitialValue(fieldNumber As String, fieldValue As String)
        Try
            'used during audit to display notes information.
            Select Case fieldNumber
                Case naaccrItem_DxDate
                    If fieldValue.Trim.Length >= 4 Then oDxDate = fieldValue.Substring(0, 4)
                Case naaccrItem_PriSite
                    oPSite = fieldValue
                Case naaccrItem_Histo
                    oHisto = fieldValue
                Case naaccrItem_Behavior
                    oBehavior = fieldValue
            End Select
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.RecordInitialValue", ex.Message, True)
            Throw ex
        End Try
    End Sub


End Module
