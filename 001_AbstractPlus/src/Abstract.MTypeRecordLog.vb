' Detects and logs value changes in M-Type fields of an abstract that has already been exported.
' IsMTypeRecord checks each incoming field against the shared MTypeRecordFields table through
' IsFieldExistsInMTypeRecordFieldList. It collects the changed fields in a four-column table.
' LogMTypeRecordValue passes such a table to objDBManager with the current user, selected abstract
' and display type. Each method writes any exception to the log and rethrows it.
Imports AbstractPlus.CommonFunctions
Imports AbstractPlus.Logger
Imports AbstractPlus.My.Resources
Imports AbstractPlus.DAL
Imports AbstractPlus.BLL
Imports AbstractPlus.Utility
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports AbstractPlus.Entities
Imports AbstractPlus.EventNoResumeContinue

Partial Module Abstract

#Region "MType Record Changes Log ================================="

    Public Function LogMTypeRecordValue(ByVal MTypeRecordValuesDT As DataTable)

        Try
            ' Returns True only when the call completes, since a failure is logged and rethrown,
            ' so callers never see False.
            objDBManager.LogRecordChange(MTypeRecordValuesDT, g_UserInfo.Name, g_iSelectedAbstract, 1, g_lDisplayType)
            Return True
        Catch ex As Exception
            Log.Write("AbstractPlus\Abstract.LogMTypeRecordValue", ex.Message, True)
            Throw ex
        End Try

    End Function
    Private Function IsFieldExistsInMTypeRecordFieldList(ByVal NAACCRItemNo As Integer)

        Try
            ' With the shared list unset or empty, no field counts as M-Type.
            If MTypeRecordFields Is Nothing Then Return False
            If MTypeRecordFields.Rows.Count = 0 Then Return False

            For Each r As DataRow In MTypeRecordFields.Rows
                If r("NAACCR_Item_No") = NAACCRItemNo Then
                    Return True
                End If
            Next
            Return False

        Catch ex As Exception
            Log.Write("AbstractPlus\Abstract.IsExistsInMTypeRecordFieldList", ex.Message, True)
            Throw ex
        End Try

    End Function
    Public Function IsMTypeRecord(ByVal AbsRefID As Integer, ByVal PreviousValues As DataTable, ByVal NewValues As DataTable, ByRef MTypeFieldValues As DataTable) As Boolean

        ' Stays False unless some incoming field is in the M-Type list.
        Dim IsMTypeRecordVal As Boolean
        Dim PreviousValue As Object = Nothing
        Try

            'field name, field no, previous value and new value
            MTypeFieldValues = New DataTable()
            MTypeFieldValues.Columns.Add("FieldName")
            MTypeFieldValues.Columns.Add("FieldNumber")
            MTypeFieldValues.Columns.Add("PreviousValue")
            MTypeFieldValues.Columns.Add("NewValue")

            'if there is any record exported, then next step
            If objDBManager.HasExported(AbsRefID) = False Then Return False

            'for each field in new value table, and if the field is defined as M-Type record field 
            'check the field value compared with previous one, if not the same value
            For Each Newrow As DataRow In NewValues.Rows

                If IsFieldExistsInMTypeRecordFieldList(CInt(Newrow("FieldNumber").ToString)) Then
                    ' Set for any listed field, even one whose value is unchanged, while
                    ' MTypeFieldValues holds only the changed ones.
                    IsMTypeRecordVal = True
                    ' Reset for each field so that a field with no previous row compares as empty,
                    ' and a new value such as "C50" is then recorded as a change.
                    PreviousValue = DBNull.Value
                    ' If several previous rows share the name, the last one wins.
                    For Each pvrow As DataRow In PreviousValues.Select("FieldName ='" & Newrow("FieldName").ToString & "'")
                        PreviousValue = pvrow("FieldValue")
                    Next

                    ' Trimming makes " 1" and "1" equal, so whitespace-only edits are not
                    ' recorded.
                    If PreviousValue.ToString.Trim <> Newrow("FieldValue").ToString.Trim Then
                        MTypeFieldValues.Rows.Add(Newrow("FieldName"), Newrow("FieldNumber"), PreviousValue, Newrow("FieldValue"))
                    End If
                End If
            Next

            Return IsMTypeRecordVal

        Catch ex As Exception
            Log.Write("AbstractPlus\Abstract.IsMTypeRecord", ex.Message, True)
            Throw ex
        End Try

    End Function

#End Region


End Module
