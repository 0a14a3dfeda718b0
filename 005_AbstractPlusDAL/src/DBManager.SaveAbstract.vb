' Saves one edited abstract back to its five Abstracts tables inside a single ReadCommitted
' transaction. SaveAbstract reads the current row of each table for the given AbsRefID and walks
' the layout DataTable one field at a time. For each field it pads and reformats FieldValue, then
' compares it case-insensitively with the stored column in the table picked by FieldAbstractTable.
' Only differing columns are added to that table's SET clause, with their values kept in a
' matching list for positional ? parameters; a few fields are always written as literals. After
' the loop, site recodes and a combined name are added, each non-empty SET clause is run through
' SetUpdateParameters, and the transaction is committed, or rolled back and logged on any
' exception.
Imports System.Data
Imports System.Collections.Generic
Imports AbstractPlus.Entities
Imports AbstractPlus.Utility
Imports System.Data.OleDb
Imports AbstractPlus.Logger
Imports System.Windows.Forms

Partial Public Class DBManager

#Region "Select"
    ''' <summary>
    ''' Every path that returns gives back the AbsRefID it was passed; no new key is produced.
    ''' Changes are written only when all five tables have a row for AbsRefID. If Abstracts has no
    ''' row, the user is warned and the transaction is dropped without a commit. If a row is missing
    ''' only in Abstracts_2 to Abstracts_5, no update runs but the commit is still reached. bOffLoad
    ''' only decides whether DateOffloaded is stamped. Any exception is logged, shown to the user
    ''' and rethrown.
    ''' </summary>
    Public Function SaveAbstract(AbsRefID As Long, objNAACCRLayout As DataTable, iStatus As Integer, Optional bOffLoad As Boolean = False) As Long
        Dim I As Integer
        Dim sFieldValue As String = String.Empty
        Dim sDBValue As String = String.Empty
        Dim sCSSSFlag As String = String.Empty
        Dim sFieldName As String = String.Empty
        ' Bit code of the target table, read from FieldAbstractTable: 1, 2, 4, 8 and 16 select
        ' Abstracts and Abstracts_2 to Abstracts_5, and 31 (1+2+4+8+16) means all five. Any other
        ' code leaves the field unsaved.
        Dim iAbstractTable As Integer
        ' Histology and site are picked up from the layout during the loop and fed to the recode
        ' step after it. They stay empty when the layout has no such field.
        Dim sHistICDO3 As String = String.Empty
        Dim sHistICDO2 As String = String.Empty
        Dim sSite As String = String.Empty
        ' Raw first and last name, taken before any padding, joined into NameX as "Last, First" at
        ' the end.
        Dim sFirstName As String = String.Empty
        Dim sLastName As String = String.Empty

        ' All reads and updates share this transaction so the five tables change together. It is
        ' committed at the end, rolled back in the Catch, or disposed without a commit when
        ' Abstracts has no row.
        Dim sTransaction As OleDbTransaction = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)
        ' One reader per table on the same connection and transaction. AbsRefID is a Long, so
        ' formatting it into the text yields a plain number. Only the first row of each reader is
        ' used.
        Dim oCmd1 As New OleDbCommand(String.Format("SELECT * FROM Abstracts WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, sTransaction)
        Dim oCmd2 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_2 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, sTransaction)
        Dim oCmd3 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_3 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, sTransaction)
        Dim oCmd4 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_4 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, sTransaction)
        Dim oCmd5 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_5 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, sTransaction)
        ' Reused for every UPDATE; its CommandText and parameters are replaced before each
        ' execution.
        Dim oCmdExe As New OleDbCommand With {.Connection = _conAbsPlus, .Transaction = sTransaction}
        Dim rst1 As OleDbDataReader
        Dim rst2 As OleDbDataReader
        Dim rst3 As OleDbDataReader
        Dim rst4 As OleDbDataReader
        Dim rst5 As OleDbDataReader
        Dim sSQL1 As String = String.Empty
        Dim sSQL2 As String = String.Empty
        Dim sSQL3 As String = String.Empty
        Dim sSQL4 As String = String.Empty
        Dim sSQL5 As String = String.Empty
        ' Values for the ? placeholders of each table's SET clause. Each value is added in the
        ' same step as its placeholder, so list order matches placeholder order; OLE DB binds
        ' parameters by position, not by name.
        Dim lParams1 As New List(Of String)
        Dim lParams2 As New List(Of String)
        Dim lParams3 As New List(Of String)
        Dim lParams4 As New List(Of String)
        Dim lParams5 As New List(Of String)

        ' Progress marker written to the log by the Catch to show which step failed. It is a
        ' String that mostly holds numbers, with 10-A marking the zero-padding step.
        Dim sTrace As String

        sTrace = 1
        Try
            ' All five readers are opened before any Read, so they stay open together while the
            ' updates later run on the same connection and transaction.
            rst1 = oCmd1.ExecuteReader
            rst2 = oCmd2.ExecuteReader
            rst3 = oCmd3.ExecuteReader
            rst4 = oCmd4.ExecuteReader
            rst5 = oCmd5.ExecuteReader
            ' The nested Reads require a row in every table before anything is built. If Abstracts
            ' has a row but a later table has none, control falls through to the commit with no
            ' update run.
            If rst1.Read Then
                sTrace = 2
                If rst2.Read Then
                    sTrace = 3
                    If rst3.Read Then
                        sTrace = 4
                        If rst4.Read = True Then
                            sTrace = 5
                            If rst5.Read = True Then
                                sTrace = 6

                                Dim [oR] As InterOp.Recodes
                                ' Each layout row is one field. FieldName is the Select key, the
                                ' column name read from the table's reader, and the column written
                                ' into the SET clause. It must therefore name a real column of the
                                ' table its code points to, or the reader lookup throws and the
                                ' whole save rolls back.
                                For I = 0 To objNAACCRLayout.Rows.Count - 1
                                    sTrace = 7

                                    ' Upper-cased once so the Select cases match whatever letter
                                    ' case the layout uses.
                                    sFieldName = objNAACCRLayout.Rows(I).Item("FieldName").ToString.ToUpper

                                    ' Converted implicitly to Integer, so a null table code throws
                                    ' and ends in the Catch.
                                    iAbstractTable = objNAACCRLayout.Rows(I).Item("FieldAbstractTable")
                                    sFieldValue = IIf(IsDBNull(objNAACCRLayout.Rows(I).Item("FieldValue")), String.Empty, objNAACCRLayout.Rows(I).Item("FieldValue"))

                                    sTrace = 8
                                    ' Justification applies only when FieldJustify is set; a null
                                    ' leaves the value as given.
                                    If Not IsDBNull(objNAACCRLayout.Rows(I).Item("FieldJustify")) Then
                                        sTrace = 9
                                        If objNAACCRLayout.Rows(I).Item("FieldJustify") = "R" Then
                                            ' R trims the value and pads it on the left with
                                            ' spaces up to FieldLength: with length 5, "42 "
                                            ' becomes "   42", and an empty value becomes five
                                            ' spaces. A trimmed value longer than FieldLength
                                            ' gives Space a negative count, which throws and ends
                                            ' in the Catch.
                                            sFieldValue = Space(objNAACCRLayout.Rows(I).Item("FieldLength") - sFieldValue.Trim.Length) & sFieldValue.Trim
                                        ElseIf objNAACCRLayout.Rows(I).Item("FieldJustify") = "Y" Then
                                            sTrace = "10-A"
                                            If sFieldValue.Trim.Length > 0 Then
                                                ' Y pads on the left with zeros, but only when the
                                                ' value is not blank, so an empty field stays empty:
                                                ' with length 3, "7" becomes "007". As with R, a
                                                ' value longer than FieldLength makes StrDup throw.
                                                sFieldValue = StrDup(CInt(objNAACCRLayout.Rows(I).Item("FieldLength") - sFieldValue.Trim.Length), "0") & sFieldValue.Trim
                                            End If
                                        ElseIf objNAACCRLayout.Rows(I).Item("FieldJustify") = "Y" Then
                                            sTrace = "10-B"
                                            If sFieldValue.Trim.Length > 0 Then
                                                sFieldValue = StrDup(CInt(objNAACCRLayout.Rows(I).Item("FieldLength") - sFieldValue.Trim.Length), "0") & sFieldValue.Trim
                                            End If
                                        End If
                                    End If

                                    ' Name and date fields get extra handling before the table
                                    ' step. The date rewrites replace sFieldValue, so both the
                                    ' comparison and the saved value use the rewritten form.
                                    Select Case sFieldName.ToUpper
                                        Case "FIRSTNAME" : sFirstName = objNAACCRLayout.Rows(I).Item("FieldValue").ToString
                                        Case "LASTNAME" : sLastName = objNAACCRLayout.Rows(I).Item("FieldValue").ToString
                                        Case "DTCASECOMP"
                                            ' Turns a slashed yyyy/MM/dd value into yyyyMMdd by
                                            ' taking characters 0-3, 5-6 and 8-9. A value with no
                                            ' slash, or with a slash at position 0, is kept as is;
                                            ' a slashed value shorter than ten characters makes
                                            ' Substring throw.
                                            If sFieldValue <> String.Empty And sFieldValue.IndexOf("/") > 0 Then
                                                sFieldValue = String.Format("{0}{1}{2}", sFieldValue.Substring(0, 4), sFieldValue.Substring(5, 2), sFieldValue.Substring(8, 2))
                                            End If
                                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"
                                            ' Rewrites a yyyyMMdd value into MM/dd/yyyy from fixed
                                            ' positions. Any non-empty value shorter than eight
                                            ' characters makes Substring throw and the save roll
                                            ' back.
                                            If sFieldValue <> String.Empty Then
                                                sFieldValue = String.Format("{0}/{1}/{2}", sFieldValue.Substring(4, 2), sFieldValue.Substring(6, 2), sFieldValue.Substring(0, 4))
                                            End If
                                    End Select

                                    sTrace = 11
                                    Select Case iAbstractTable
                                        Case 1
                                            sTrace = 12
                                            ' The stored value is read as text, with null as
                                            ' empty, and compared ignoring case, so a change in
                                            ' letter case alone is never saved. The same pattern
                                            ' is used for every table below.
                                            sDBValue = IIf(IsDBNull(rst1.Item(sFieldName)), String.Empty, rst1.Item(sFieldName))

                                            Select Case sFieldName
                                                Case "HISTTYPEICDO3"
                                                    ' Kept for the recode step in its padded form, while
                                                    ' the value saved to the column has its trailing
                                                    ' spaces trimmed.
                                                    sHistICDO3 = sFieldValue
                                                    If String.Compare(sDBValue, sFieldValue, True) <> 0 Then
                                                        sSQL1 = String.Format("{0} {1} = ?, ", sSQL1, sFieldName)
                                                        ' The comparison uses the padded value, but only
                                                        ' trailing spaces are removed before saving, so left
                                                        ' padding from R or Y justification is stored in the
                                                        ' column.
                                                        lParams1.Add(sFieldValue.TrimEnd(" "))
                                                    End If

                                                Case "HISTTYPEICDO2"
                                                    sHistICDO2 = sFieldValue
                                                    If String.Compare(sDBValue, sFieldValue, True) <> 0 Then
                                                        sSQL1 = String.Format("{0} {1} = ?, ", sSQL1, sFieldName)
                                                        lParams1.Add(sFieldValue.TrimEnd(" "))
                                                    End If

                                                ' Primary site is captured for the recode step as
                                                ' well as saved when changed.
                                                Case "PSITE" 'Primary Site
                                                    sSite = sFieldValue
                                                    If String.Compare(sDBValue, sFieldValue, True) <> 0 Then
                                                        sSQL1 = String.Format("{0} {1} = ?, ", sSQL1, sFieldName)
                                                        lParams1.Add(sFieldValue.TrimEnd(" "))
                                                    End If

                                                ' Behaves exactly like a Case Else field whose name
                                                ' does not contain PROJECT.
                                                Case "SOCSEC"
                                                    If String.Compare(sDBValue, sFieldValue, True) <> 0 Then
                                                        sSQL1 = String.Format("{0} {1} = ?, ", sSQL1, sFieldName)
                                                        lParams1.Add(sFieldValue.TrimEnd(" "))
                                                    End If
                                                ' Stamped only when bOffLoad is True, and then on
                                                ' every save, with today's date from DateString
                                                ' written as a literal. Access needs # delimiters
                                                ' and other databases a quoted string. The layout's
                                                ' value for this field is not used here.
                                                Case "DATEOFFLOADED"
                                                    If bOffLoad = True Then
                                                        If App.DBType = My.Resources.DBTypeAccess Then
                                                            sSQL1 = String.Format("{0} DateOffloaded = #{1}#,", sSQL1, DateString)
                                                        Else
                                                            sSQL1 = String.Format("{0} DateOffloaded = '{1}', ", sSQL1, DateString)
                                                        End If
                                                    End If

                                                Case Else
                                                    ' Any column whose name contains PROJECT is written
                                                    ' on every save without comparing. A blank value is
                                                    ' saved as 0; anything else goes through CLng into
                                                    ' the SQL as a number, so a non-numeric value
                                                    ' throws.
                                                    If sFieldName.IndexOf("PROJECT") >= 0 Then
                                                        If sFieldValue.Trim = String.Empty Then
                                                            sSQL1 = String.Format("{0} {1} = 0,", sSQL1, sFieldName)
                                                        Else
                                                            sSQL1 = String.Format("{0} {1} = {2},", sSQL1, sFieldName, CLng(sFieldValue.TrimEnd(" ")))
                                                        End If
                                                    ElseIf String.Compare(sDBValue, sFieldValue, True) <> 0 Then
                                                        sSQL1 = String.Format("{0} {1} = ?, ", sSQL1, sFieldName)
                                                        lParams1.Add(sFieldValue.TrimEnd(" "))
                                                    End If
                                            End Select

                                        ' Table 2 first gets the usual changed-value check for the
                                        ' field itself. The flag handling below can add a second
                                        ' column for CSSSF fields.
                                        Case 2
                                            sTrace = 13
                                            sDBValue = IIf(IsDBNull(rst2.Item(sFieldName)), String.Empty, rst2.Item(sFieldName))

                                            If String.Compare(sDBValue, sFieldValue, True) <> 0 Then
                                                sSQL2 = String.Format("{0} {1} = ?, ", sSQL2, sFieldName)
                                                lParams2.Add(sFieldValue.TrimEnd(" "))
                                            End If

                                            ' Holds "True" or "False" from FieldProtected, and is
                                            ' compared with the CSSSFnFlag column for CSSSF
                                            ' fields. A null FieldProtected reads as False.
                                            sCSSSFlag = CStr(CBool(IIf(IsDBNull(objNAACCRLayout.Rows(I).Item("FieldProtected")), False, objNAACCRLayout.Rows(I).Item("FieldProtected"))))

                                            ' Only CSSSF1 through CSSSF25 have a flag column here.
                                            ' Each compares its Flag column with the row's
                                            ' protected state and writes the new state as a
                                            ' literal, so these writes add nothing to lParams2.
                                            Select Case sFieldName.ToUpper
                                                Case "CSSSF1"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF1Flag")), False, rst2.Item("CSSSF1Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        ' CInt(True) is -1 in Visual Basic, so a set flag is
                                                        ' written as '-1' and a cleared one as '0'. The
                                                        ' stored flag is turned into "True" or "False"
                                                        ' before comparing; a null flag column reads as False.
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF1Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF2"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF2Flag")), False, rst2.Item("CSSSF2Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF2Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF3"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF3Flag")), False, rst2.Item("CSSSF3Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF3Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF4"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF4Flag")), False, rst2.Item("CSSSF4Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF4Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF5"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF5Flag")), False, rst2.Item("CSSSF5Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF5Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF6"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF6Flag")), False, rst2.Item("CSSSF6Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF6Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF7"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF7Flag")), False, rst2.Item("CSSSF7Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF7Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF8"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF8Flag")), False, rst2.Item("CSSSF8Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF8Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF9"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF9Flag")), False, rst2.Item("CSSSF9Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF9Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF10"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF10Flag")), False, rst2.Item("CSSSF10Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF10Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF11"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF11Flag")), False, rst2.Item("CSSSF11Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF11Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF12"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF12Flag")), False, rst2.Item("CSSSF12Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF12Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF13"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF13Flag")), False, rst2.Item("CSSSF13Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF13Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF14"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF14Flag")), False, rst2.Item("CSSSF14Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF14Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF15"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF15Flag")), False, rst2.Item("CSSSF15Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF15Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF16"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF16Flag")), False, rst2.Item("CSSSF16Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF16Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF17"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF17Flag")), False, rst2.Item("CSSSF17Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF17Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF18"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF18Flag")), False, rst2.Item("CSSSF18Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF18Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF19"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF19Flag")), False, rst2.Item("CSSSF19Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF19Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF20"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF20Flag")), False, rst2.Item("CSSSF20Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF20Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF21"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF21Flag")), False, rst2.Item("CSSSF21Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF21Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF22"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF22Flag")), False, rst2.Item("CSSSF22Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF22Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF23"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF23Flag")), False, rst2.Item("CSSSF23Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF23Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF24"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF24Flag")), False, rst2.Item("CSSSF24Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF24Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                                Case "CSSSF25"
                                                    sDBValue = CStr(CBool(IIf(IsDBNull(rst2.Item("CSSSF25Flag")), False, rst2.Item("CSSSF25Flag"))))
                                                    If String.Compare(sDBValue, sCSSSFlag, True) <> 0 Then
                                                        sSQL2 = String.Format("{0} {1} = '{2}', ", sSQL2, "CSSSF25Flag", CInt(CBool(sCSSSFlag)))
                                                    End If
                                            End Select

                                        ' Code 4 maps to Abstracts_3 and its reader rst3.
                                        Case 4
                                            sTrace = 14
                                            sDBValue = IIf(IsDBNull(rst3.Item(sFieldName)), String.Empty, rst3.Item(sFieldName))

                                            ' DATELASTCHGD is never compared: whenever the layout
                                            ' includes it, today's date as yyyyMMdd is written.
                                            ' This means Abstracts_3 is updated on every save that
                                            ' carries the field.
                                            If sFieldName = "DATELASTCHGD" Then
                                                sSQL3 = String.Format("{0} {1} = '{2}', ", sSQL3, sFieldName, Format(Today, "yyyyMMdd"))
                                            Else
                                                If String.Compare(sDBValue, sFieldValue, True) <> 0 Then
                                                    sSQL3 = String.Format("{0} {1} = ?, ", sSQL3, sFieldName)
                                                    lParams3.Add(sFieldValue.TrimEnd(" "))
                                                End If
                                            End If

                                        ' Codes 8 and 16 map to Abstracts_4 and Abstracts_5 and
                                        ' use only the plain changed-value check.
                                        Case 8
                                            sTrace = 15
                                            sDBValue = IIf(IsDBNull(rst4.Item(sFieldName)), String.Empty, rst4.Item(sFieldName))

                                            If String.Compare(sDBValue, sFieldValue, True) <> 0 Then
                                                sSQL4 = String.Format("{0} {1} = ?, ", sSQL4, sFieldName)
                                                lParams4.Add(sFieldValue.TrimEnd(" "))
                                            End If
                                        Case 16
                                            sTrace = 16
                                            sDBValue = IIf(IsDBNull(rst5.Item(sFieldName)), String.Empty, rst5.Item(sFieldName))

                                            If String.Compare(sDBValue, sFieldValue, True) <> 0 Then
                                                sSQL5 = String.Format("{0} {1} = ?, ", sSQL5, sFieldName)
                                                lParams5.Add(sFieldValue.TrimEnd(" "))
                                            End If

                                        ' Code 31 writes the field to all five tables as an
                                        ' unquoted integer, but compares only with the value
                                        ' stored in Abstracts. When that differs, every table gets
                                        ' the same SET fragment. CInt on a blank or non-numeric
                                        ' value throws and rolls the save back.
                                        Case 31
                                            sTrace = 17
                                            sDBValue = IIf(IsDBNull(rst1.Item(sFieldName)), String.Empty, rst1.Item(sFieldName))

                                            If String.Compare(sDBValue, sFieldValue, True) <> 0 Then sSQL1 = String.Format("{0} {1} = {2}, ", sSQL1, sFieldName, CInt(sFieldValue))
                                            If String.Compare(sDBValue, sFieldValue, True) <> 0 Then sSQL2 = String.Format("{0} {1} = {2}, ", sSQL2, sFieldName, CInt(sFieldValue))
                                            If String.Compare(sDBValue, sFieldValue, True) <> 0 Then sSQL3 = String.Format("{0} {1} = {2}, ", sSQL3, sFieldName, CInt(sFieldValue))
                                            If String.Compare(sDBValue, sFieldValue, True) <> 0 Then sSQL4 = String.Format("{0} {1} = {2}, ", sSQL4, sFieldName, CInt(sFieldValue))
                                            If String.Compare(sDBValue, sFieldValue, True) <> 0 Then sSQL5 = String.Format("{0} {1} = {2}, ", sSQL5, sFieldName, CInt(sFieldValue))
                                    End Select
                                Next
                                sTrace = 18
                                ' The recode inputs hold whatever the last matching layout rows
                                ' set, or empty strings when those fields are absent. Compute is
                                ' called before the three recode values are read.
                                [oR] = New InterOp.Recodes With {.HistologyICDO3 = sHistICDO3, .HistologyICDO2 = sHistICDO2, .Site = sSite}
                                [oR].Compute()

                                ' These four columns are added on every save and recomputed rather
                                ' than compared, so the Abstracts update always runs once all five
                                ' rows exist. Because they come last, they also guarantee that
                                ' sSQL1 ends with ", ".
                                sSQL1 = String.Format("{0} grpSite3 = ?, ", sSQL1)
                                lParams1.Add(String.Format("{0}", [oR].Recode))
                                sSQL1 = String.Format("{0} grpSite2 = ?, ", sSQL1)
                                lParams1.Add(String.Format("{0}", [oR].SubAggregateRecode))
                                sSQL1 = String.Format("{0} grpSite1 = ?, ", sSQL1)
                                lParams1.Add(String.Format("{0}", [oR].AggregateRecode))
                                sSQL1 = String.Format("{0} NameX = ?, ", sSQL1)
                                ' Built from the trimmed raw names; with both names empty, the
                                ' stored text is ", ".
                                lParams1.Add(String.Format("{0}, {1}", sLastName.Trim, sFirstName.Trim)) 'LastName, FirstName
                                sTrace = 19
                                oCmdExe.Connection = _conAbsPlus
                                If sSQL1.Length > 0 Then
                                    ' Cutting the last two characters removes the trailing ", " of
                                    ' the final fragment. Some fragments, such as PROJECT and the
                                    ' Access DateOffloaded stamp, end in "," only, but that is
                                    ' harmless here because the NameX fragment always comes last.
                                    sSQL1 = String.Format("UPDATE ABSTRACTS SET {0} WHERE AbsRefID = {1}", sSQL1.Substring(0, sSQL1.Length - 2), AbsRefID)
                                    oCmdExe.CommandText = sSQL1
                                    ' Parameters are rebuilt from this table's list. Placeholders
                                    ' and values line up because each ? was added together with
                                    ' its value.
                                    SetUpdateParameters(oCmdExe, lParams1)
                                    sTrace = 20
                                    oCmdExe.ExecuteNonQuery()
                                End If

                                ' Tables 2 to 5 are updated only when at least one fragment was
                                ' added. Every fragment for them ends in ", ", so the same
                                ' two-character cut applies.
                                If sSQL2.Length > 0 Then
                                    sSQL2 = String.Format("UPDATE ABSTRACTS_2 SET {0} WHERE AbsRefID = {1}", sSQL2.Substring(0, sSQL2.Length - 2), AbsRefID)
                                    oCmdExe.CommandText = sSQL2
                                    SetUpdateParameters(oCmdExe, lParams2)
                                    sTrace = 21
                                    oCmdExe.ExecuteNonQuery()
                                End If

                                If sSQL3.Length > 0 Then
                                    sSQL3 = String.Format("UPDATE ABSTRACTS_3 SET {0} WHERE AbsRefID = {1}", sSQL3.Substring(0, sSQL3.Length - 2), AbsRefID)
                                    oCmdExe.CommandText = sSQL3
                                    SetUpdateParameters(oCmdExe, lParams3)
                                    sTrace = 22
                                    oCmdExe.ExecuteNonQuery()
                                End If

                                If sSQL4.Length > 0 Then
                                    sSQL4 = String.Format("UPDATE ABSTRACTS_4 SET {0} WHERE AbsRefID = {1}", sSQL4.Substring(0, sSQL4.Length - 2), AbsRefID)
                                    oCmdExe.CommandText = sSQL4
                                    SetUpdateParameters(oCmdExe, lParams4)
                                    sTrace = 23
                                    oCmdExe.ExecuteNonQuery()
                                End If

                                If sSQL5.Length > 0 Then
                                    sSQL5 = String.Format("UPDATE ABSTRACTS_5 SET {0} WHERE AbsRefID = {1}", sSQL5.Substring(0, sSQL5.Length - 2), AbsRefID)
                                    oCmdExe.CommandText = sSQL5
                                    SetUpdateParameters(oCmdExe, lParams5)
                                    sTrace = 24
                                    oCmdExe.ExecuteNonQuery()
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' Reached only when Abstracts has no row for AbsRefID. Nothing has been written,
                ' so the transaction is disposed without a commit and the caller still gets
                ' AbsRefID back; the Finally block still closes the readers.
                sTransaction.Dispose()
                MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Return AbsRefID
            End If

            ' Also reached when one of Abstracts_2 to Abstracts_5 has no row; in that case no
            ' UPDATE was executed.
            sTransaction.Commit()

            Return AbsRefID
        Catch ex As Exception
            ' Undoes any UPDATE already run, so a failure in a later table also discards changes
            ' already made to earlier tables.
            sTransaction.Rollback()
            Log.Write("AbstractPlus.DAL\DBManager.SaveAbstract", ex.Message, True)
            ' The trace marker, field, stored value and partial SET clauses show where the save
            ' stopped. For CSSSF fields, sDBValue may hold the flag text rather than the column
            ' value.
            Log.Write("AbstractPlus.DAL\DBManager.SaveAbstract Trace: ", sTrace, True)
            Log.Write("AbstractPlus.DAL\DBManager.SaveAbstract FieldName: ", sFieldName, True)
            Log.Write("AbstractPlus.DAL\DBManager.SaveAbstract: FieldValue: ", sFieldValue, True)
            Log.Write("AbstractPlus.DAL\DBManager.SaveAbstract: DBValue: ", sDBValue, True)
            Log.Write("AbstractPlus.DAL\DBManager.SaveAbstract: SQL1: ", sSQL1, True)
            Log.Write("AbstractPlus.DAL\DBManager.SaveAbstract: SQL2: ", sSQL2, True)
            Log.Write("AbstractPlus.DAL\DBManager.SaveAbstract: SQL3: ", sSQL3, True)
            Log.Write("AbstractPlus.DAL\DBManager.SaveAbstract: SQL4: ", sSQL4, True)
            Log.Write("AbstractPlus.DAL\DBManager.SaveAbstract: SQL5: ", sSQL5, True)

            MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            ' Rethrown after the warning so the caller also sees the failure.
            Throw ex
        Finally
            ' Readers are checked for Nothing because an exception in an earlier ExecuteReader
            ' leaves the later ones unassigned.
            If rst1 IsNot Nothing Then rst1.Close()
            If rst2 IsNot Nothing Then rst2.Close()
            If rst3 IsNot Nothing Then rst3.Close()
            If rst4 IsNot Nothing Then rst4.Close()
            If rst5 IsNot Nothing Then rst5.Close()
            ' Commands are disposed on every path, including the early return and the rethrow.
            oCmd1.Dispose()
            oCmd2.Dispose()
            oCmd3.Dispose()
            oCmd4.Dispose()
            oCmd5.Dispose()
            oCmdExe.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Replaces the command's parameters with one string parameter per value, in list order; the
    ''' name "?" is only a label, since OLE DB matches parameters by position. Clearing first
    ''' matters because oCmdExe is reused for each table's UPDATE, and leftover parameters would
    ''' shift the values.
    ''' </summary>
    Private Shared Sub SetUpdateParameters(oCmd As OleDbCommand, lValues As List(Of String))
        oCmd.Parameters.Clear()
        For Each sValue As String In lValues
            oCmd.Parameters.AddWithValue("?", sValue)
        Next
    End Sub

#End Region
End Class
