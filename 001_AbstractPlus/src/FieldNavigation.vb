''' <summary>
''' Moves keyboard focus to the previous or next field in grid-row order, wrapping at either end.
''' PreviousControl and NextControl look up the current field's grid row through objNAACCRDict and
''' objNAACCRLayout, step one row, and map that row back to a field number. They repeat until
''' ControlSetFocus succeeds. ControlSetFocus searches the main panel, then the alternate panel, by
''' control name and focuses a match only if it is enabled and is not a read-only TextBox.
''' </summary>
Module FieldNavigation

    Public Sub PreviousControl(iNewTag As Integer, sCtl As String)
        Do
            Dim iIdx = objNAACCRDict.GetIndexByNAACCRNumber(CStr(iNewTag))
            Dim iPrevGridRow As Integer = CInt(objNAACCRLayout.Rows(iIdx)("FieldGridRow"))

            ' Row 1 is the first grid row, so stepping below it wraps to g_iNAACCRLayoutMaxIndex:
            ' from row 1 the previous field is the last row.
            If iPrevGridRow - 1 < 1 Then
                iPrevGridRow = g_iNAACCRLayoutMaxIndex
            Else
                iPrevGridRow = iPrevGridRow - 1
            End If
            Dim iPrevIdx = objNAACCRDict.GetIndexByGridRow(iPrevGridRow, objNAACCRLayout)
            ' iNewTag is overwritten so that, if this field cannot take focus, the next pass steps
            ' on from it.
            iNewTag = CInt(objNAACCRLayout.Rows(iPrevIdx)("FieldNumber"))
        Loop Until ControlSetFocus(iNewTag, sCtl)

    End Sub

    Public Sub NextControl(iNewTag As Integer, sCtl As String)
        Do
            Dim iIdx = objNAACCRDict.GetIndexByNAACCRNumber(CStr(iNewTag))
            Dim iNextGridRow As Integer = CInt(objNAACCRLayout.Rows(iIdx)("FieldGridRow"))

            ' With a max index of 50, row 50 wraps to 1, and any other row n moves to n+1.
            If iNextGridRow + 1 > g_iNAACCRLayoutMaxIndex Then
                iNextGridRow = 1
            Else
                iNextGridRow = iNextGridRow + 1
            End If
            Dim iNextIdx = objNAACCRDict.GetIndexByGridRow(iNextGridRow, objNAACCRLayout)
            iNewTag = CInt(objNAACCRLayout.Rows(iNextIdx)("FieldNumber"))
        Loop Until ControlSetFocus(iNewTag, sCtl)

    End Sub

    Private Function ControlSetFocus(iNewTag As Integer, sCtl As String) As Boolean
        Dim objCtl As Control = Nothing
        ' In audit mode, names carry a prefix. Each panel is tried with sCtl first, then "txt" and
        ' "cbo" in the main panel, then "txt" in the alternate panel. Otherwise the bare field
        ' number is the name. Find with False searches only direct children.
        If g_bAudit Then
            If g_pnlMain.Controls.Find(sCtl & CStr(iNewTag), False).Length > 0 Then
                objCtl = g_pnlMain.Controls.Find(sCtl & CStr(iNewTag), False)(0)
            ElseIf g_pnlAlternate.Controls.Find(sCtl & CStr(iNewTag), False).Length > 0 Then
                objCtl = g_pnlAlternate.Controls.Find(sCtl & CStr(iNewTag), False)(0)
            ElseIf g_pnlMain.Controls.Find("txt" & CStr(iNewTag), False).Length > 0 Then
                objCtl = g_pnlMain.Controls.Find("txt" & CStr(iNewTag), False)(0)
            ElseIf g_pnlMain.Controls.Find("cbo" & CStr(iNewTag), False).Length > 0 Then
                objCtl = g_pnlMain.Controls.Find("cbo" & CStr(iNewTag), False)(0)
            ElseIf g_pnlAlternate.Controls.Find("txt" & CStr(iNewTag), False).Length > 0 Then
                objCtl = g_pnlAlternate.Controls.Find("txt" & CStr(iNewTag), False)(0)
            End If
        Else
            If g_pnlMain.Controls.Find(CStr(iNewTag), False).Length > 0 Then
                objCtl = g_pnlMain.Controls.Find(CStr(iNewTag), False)(0)
            ElseIf g_pnlAlternate.Controls.Find(CStr(iNewTag), False).Length > 0 Then
                objCtl = g_pnlAlternate.Controls.Find(CStr(iNewTag), False)(0)
            End If
        End If

        If Not objCtl Is Nothing AndAlso objCtl.Enabled Then
            ' Only a read-only TextBox is refused; any other enabled control is focused.
            If objCtl.GetType().Name = "TextBox" Then
                If Not CType(objCtl, Windows.Forms.TextBox).ReadOnly Then
                    objCtl.Focus()
                    Return True
                Else
                    Return False
                End If
            Else
                objCtl.Focus()
                Return True
            End If
        Else
            ' A missing or disabled control returns False, so the caller moves on to the following
            ' field.
            Return False
        End If

    End Function
End Module
