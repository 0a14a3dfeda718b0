Imports AbstractPlus.Entities
Imports AbstractPlus.Utility.SharedFunctions
Imports System.Data.OleDb
Imports EDITS50WrapperCli
Imports AbstractPlus.EDITS50Wrapper
Imports XMLExchangePlus
Imports AbstractPlus.Logger
Imports System.Windows.Forms

Partial Public Class DataManager

    Public Function SaveAbstract(ByVal AbsRefID As Long, ByVal objNAACCRLayout As DataTable, ByVal iStatus As Integer, Optional ByVal bOffLoad As Boolean = False) As Long

        Dim iTrace As Integer
        Dim i As Integer = 0

        Dim vDBValue As String = String.Empty
        Dim vFieldValue As String = String.Empty
        Dim vFieldProtected As String = String.Empty
        Dim vFieldName As String = String.Empty
        Dim vFieldTable As Integer

        Dim vHistICDO3 As String = String.Empty
        Dim vHistICDO2 As String = String.Empty
        Dim vSite As String = String.Empty

        Dim vFirstName As String = String.Empty
        Dim vLastName As String = String.Empty

        'Start a Transaction
        Dim AbsTrans As OleDbTransaction
        AbsTrans = _conAbsPlus.BeginTransaction(IsolationLevel.ReadCommitted)

        Dim cmdCurrentAbs As New OleDbCommand(String.Format("SELECT * FROM Abstracts WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, AbsTrans)
        Dim cmdCurrentAbs_2 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_2 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, AbsTrans)
        Dim cmdCurrentAbs_3 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_3 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, AbsTrans)
        Dim cmdCurrentAbs_4 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_4 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, AbsTrans)
        Dim cmdCurrentAbs_5 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_5 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, AbsTrans)
        Dim cmdCurrentAbs_6 As New OleDbCommand(String.Format("SELECT * FROM Abstracts_6 WHERE AbsRefID = {0}", AbsRefID), _conAbsPlus, AbsTrans)

        Dim cmdInsert As New OleDbCommand With {.Connection = _conAbsPlus, .Transaction = AbsTrans}

        Dim rdrCurrentAbs As OleDbDataReader
        Dim rdrCurrentAbs_2 As OleDbDataReader
        Dim rdrCurrentAbs_3 As OleDbDataReader
        Dim rdrCurrentAbs_4 As OleDbDataReader
        Dim rdrCurrentAbs_5 As OleDbDataReader
        Dim rdrCurrentAbs_6 As OleDbDataReader

        Dim vSQL1 As String = String.Empty
        Dim vSQL2 As String = String.Empty
        Dim vSQL3 As String = String.Empty
        Dim vSQL4 As String = String.Empty
        Dim vSQL5 As String = String.Empty
        Dim vSQL6 As String = String.Empty

        Try
            rdrCurrentAbs = cmdCurrentAbs.ExecuteReader
            rdrCurrentAbs_2 = cmdCurrentAbs_2.ExecuteReader
            rdrCurrentAbs_3 = cmdCurrentAbs_3.ExecuteReader
            rdrCurrentAbs_4 = cmdCurrentAbs_4.ExecuteReader
            rdrCurrentAbs_5 = cmdCurrentAbs_5.ExecuteReader
            rdrCurrentAbs_6 = cmdCurrentAbs_6.ExecuteReader

            Log.Write(String.Format("Saving Abstracts AbsRefID = {0}", AbsRefID), True)

            iTrace = 1

            If rdrCurrentAbs.Read = True Then

                iTrace = 2

                If rdrCurrentAbs_2.Read = True Then

                    iTrace = 3

                    If rdrCurrentAbs_3.Read = True Then

                        iTrace = 4

                        If rdrCurrentAbs_4.Read = True Then

                            iTrace = 5

                            If rdrCurrentAbs_5.Read = True Then

                                iTrace = 6

                                If rdrCurrentAbs_6.Read = True Then

                                    iTrace = 7

                                    For i = 0 To objNAACCRLayout.Rows.Count - 1

                                        If objNAACCRLayout.Rows(i).Item("FieldNumber") = "1501" Then

                                        End If

                                        iTrace = 7

                                        vFieldName = objNAACCRLayout.Rows(i).Item("FieldName").ToString.ToUpper
                                        vFieldTable = objNAACCRLayout.Rows(i).Item("FieldAbstractTable")

                                        vFieldValue = IIf(IsDBNull(objNAACCRLayout.Rows(i).Item("FieldValue")), String.Empty, objNAACCRLayout.Rows(i).Item("FieldValue"))

                                        If vFieldValue.Trim = "" Then

                                            If objNAACCRLayout.Rows(i).Item("FieldNumber") = "2090" Then
                                                vFieldValue = vFieldValue.Trim
                                            Else
                                                vFieldValue = Space(objNAACCRLayout.Rows(i).Item("FieldLength"))
                                            End If

                                        End If

                                        vFieldValue = vFieldValue.Replace("'", "''") 'fix the apostrophe

                                        iTrace = 8

                                        If IsDBNull(objNAACCRLayout.Rows(i).Item("FieldJustify")) = False Then

                                            iTrace = 9

                                            If objNAACCRLayout.Rows(i).Item("FieldJustify") = "R" Then
                                                vFieldValue = Space(objNAACCRLayout.Rows(i).Item("FieldLength") - vFieldValue.Trim.Length) & vFieldValue.Trim
                                            End If

                                            If objNAACCRLayout.Rows(i).Item("FieldJustify") = "Y" Then

                                                iTrace = 10

                                                If vFieldValue.Trim.Length > 0 Then
                                                    vFieldValue = StrDup(CInt(objNAACCRLayout.Rows(i).Item("FieldLength") - vFieldValue.Trim.Length), "0") & vFieldValue.Trim
                                                End If
                                            End If

                                            If objNAACCRLayout.Rows(i).Item("FieldJustify") = "B" Then
                                                If vFieldValue.Trim.Length > 0 Then
                                                    vFieldValue = StrDup(CInt(objNAACCRLayout.Rows(i).Item("FieldLength") - vFieldValue.Trim.Length), " ") & vFieldValue.Trim
                                                End If

                                            End If
                                        End If

                                        Select Case vFieldName.ToUpper

                                            Case "FIRSTNAME"
                                                vFirstName = objNAACCRLayout.Rows(i).Item("FieldValue").ToString

                                            Case "LASTNAME"
                                                vLastName = objNAACCRLayout.Rows(i).Item("FieldValue").ToString

                                            Case "DTCASECOMP"
                                                If vFieldValue.Trim <> String.Empty And vFieldValue.IndexOf("/") > 0 Then
                                                    Dim aryDT As String() = vFieldValue.Split("/")

                                                    Dim yyyy As String = aryDT(0)
                                                    Dim mm As String = aryDT(1)
                                                    Dim dd As String = aryDT(2)

                                                    If mm.Length < 2 Then mm = "0" & mm
                                                    If dd.Length < 2 Then dd = "0" & dd

                                                    vFieldValue = String.Format("{0}{1}{2}", yyyy, mm, dd)
                                                End If

                                            Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"

                                                If vFieldValue.Trim <> String.Empty Then

                                                    vFieldValue = String.Format("{1}/{2}/{0}", vFieldValue.Substring(0, 4), vFieldValue.Substring(4, 2), vFieldValue.Substring(6, 2))

                                                End If

                                        End Select

                                        'Validate Column Name and the value is the same as SQL DB.

                                        iTrace = 11

                                        Select Case vFieldTable

                                            Case 1

                                                iTrace = 12

                                                vDBValue = IIf(IsDBNull(rdrCurrentAbs.Item(vFieldName)), String.Empty, rdrCurrentAbs.Item(vFieldName))

                                                If vDBValue.Trim = "" Then
                                                    vDBValue = Space(objNAACCRLayout.Rows(i).Item("FieldLength"))
                                                End If

                                                vDBValue = vDBValue.Replace("'", "''") 'fix the apostrophe

                                                Select Case vFieldName
                                                    Case "HISTTYPEICDO3"
                                                        vHistICDO3 = vFieldValue
                                                        If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL1 = String.Format("{0} {1} = '{2}', ", vSQL1, vFieldName, vFieldValue.TrimEnd(" "c))
                                                    Case "HISTTYPEICDO2"
                                                        vHistICDO2 = vFieldValue
                                                        If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL1 = String.Format("{0} {1} = '{2}', ", vSQL1, vFieldName, vFieldValue.TrimEnd(" "c))
                                                    Case "PSITE"
                                                        vSite = vFieldValue
                                                        If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL1 = String.Format("{0} {1} = '{2}', ", vSQL1, vFieldName, vFieldValue.TrimEnd(" "c))
                                                    Case "SOCSEC"
                                                        If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL1 = String.Format("{0} {1} = '{2}', ", vSQL1, vFieldName, vFieldValue.TrimEnd(" "c))
                                                    Case "DATEOFFLOADED"
                                                        If bOffLoad = True Then
                                                            If App.DBType = My.Resources.DBTypeAccess Then
                                                                vSQL1 = String.Format("{0} DateOffloaded = #{1}#,", vSQL1, DateString)
                                                            Else
                                                                vSQL1 = String.Format("{0} DateOffloaded = '{1}', ", vSQL1, DateString)
                                                            End If
                                                        End If
                                                    Case Else

                                                        If vFieldName.IndexOf("PROJECT") >= 0 Then
                                                            If vFieldValue.Trim = String.Empty Then
                                                                vSQL1 = String.Format("{0} {1} = 0,", vSQL1, vFieldName)
                                                            Else
                                                                vSQL1 = String.Format("{0} {1} = {2},", vSQL1, vFieldName, CInt(vFieldValue.Trim))
                                                            End If
                                                        Else
                                                            If vFieldValue.Trim <> "" Then
                                                                If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL1 = String.Format("{0} {1} = '{2}', ", vSQL1, vFieldName, vFieldValue.TrimEnd(" "c))
                                                            Else
                                                                If vFieldValue.Trim = "" Then
                                                                    vFieldValue = Space(objNAACCRLayout.Rows(i).Item("FieldLength"))
                                                                End If
                                                                If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL1 = String.Format("{0} {1} = '{2}', ", vSQL1, vFieldName, vFieldValue)
                                                            End If
                                                        End If
                                                End Select

                                            Case 2

                                                iTrace = 13

                                                vDBValue = IIf(IsDBNull(rdrCurrentAbs_2.Item(vFieldName)), String.Empty, rdrCurrentAbs_2.Item(vFieldName))

                                                If vDBValue.Trim = "" Then
                                                    vDBValue = Space(objNAACCRLayout.Rows(i).Item("FieldLength"))
                                                End If

                                                vDBValue = vDBValue.Replace("'", "''") 'fix the apostrophe

                                                If vFieldValue.Trim <> "" Then
                                                    If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, vFieldName, vFieldValue.TrimEnd(" "c))
                                                Else
                                                    If vFieldValue.Trim = "" Then
                                                        vFieldValue = Space(objNAACCRLayout.Rows(i).Item("FieldLength"))
                                                    End If
                                                    If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, vFieldName, vFieldValue)
                                                End If

                                                vFieldProtected = IIf(IsDBNull(objNAACCRLayout.Rows(i).Item("FieldProtected")), String.Empty, objNAACCRLayout.Rows(i).Item("FieldProtected"))

                                                If vFieldProtected.Trim = "" Then
                                                    vFieldProtected = Space(objNAACCRLayout.Rows(i).Item("FieldLength"))
                                                End If

                                                Select Case vFieldName.ToUpper
                                                    Case "CSSSF1"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF1Flag")), False, rdrCurrentAbs_2.Item("CSSSF1Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF1Flag", CInt(bFieldProtected))
                                                    Case "CSSSF2"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF2Flag")), False, rdrCurrentAbs_2.Item("CSSSF2Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF2Flag", CInt(bFieldProtected))
                                                    Case "CSSSF3"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF3Flag")), False, rdrCurrentAbs_2.Item("CSSSF3Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF3Flag", CInt(bFieldProtected))
                                                    Case "CSSSF4"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF4Flag")), False, rdrCurrentAbs_2.Item("CSSSF4Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF4Flag", CInt(bFieldProtected))
                                                    Case "CSSSF5"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF5Flag")), False, rdrCurrentAbs_2.Item("CSSSF5Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF5Flag", CInt(bFieldProtected))
                                                    Case "CSSSF6"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF6Flag")), False, rdrCurrentAbs_2.Item("CSSSF6Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF6Flag", CInt(bFieldProtected))
                                                    Case "CSSSF7"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF7Flag")), False, rdrCurrentAbs_2.Item("CSSSF7Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF7Flag", CInt(bFieldProtected))
                                                    Case "CSSSF8"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF8Flag")), False, rdrCurrentAbs_2.Item("CSSSF8Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF8Flag", CInt(bFieldProtected))
                                                    Case "CSSSF9"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF9Flag")), False, rdrCurrentAbs_2.Item("CSSSF9Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF9Flag", CInt(bFieldProtected))
                                                    Case "CSSSF10"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF10Flag")), False, rdrCurrentAbs_2.Item("CSSSF10Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF10Flag", CInt(bFieldProtected))
                                                    Case "CSSSF11"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF11Flag")), False, rdrCurrentAbs_2.Item("CSSSF11Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF11Flag", CInt(bFieldProtected))
                                                    Case "CSSSF12"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF12Flag")), False, rdrCurrentAbs_2.Item("CSSSF12Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF12Flag", CInt(bFieldProtected))
                                                    Case "CSSSF13"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF13Flag")), False, rdrCurrentAbs_2.Item("CSSSF13Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF13Flag", CInt(bFieldProtected))
                                                    Case "CSSSF14"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF14Flag")), False, rdrCurrentAbs_2.Item("CSSSF14Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF14Flag", CInt(bFieldProtected))
                                                    Case "CSSSF15"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF15Flag")), False, rdrCurrentAbs_2.Item("CSSSF15Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF15Flag", CInt(bFieldProtected))
                                                    Case "CSSSF16"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF16Flag")), False, rdrCurrentAbs_2.Item("CSSSF16Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF16Flag", CInt(bFieldProtected))
                                                    Case "CSSSF17"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF17Flag")), False, rdrCurrentAbs_2.Item("CSSSF17Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF17Flag", CInt(bFieldProtected))
                                                    Case "CSSSF18"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF18Flag")), False, rdrCurrentAbs_2.Item("CSSSF18Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF18Flag", CInt(bFieldProtected))
                                                    Case "CSSSF19"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF19Flag")), False, rdrCurrentAbs_2.Item("CSSSF19Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF19Flag", CInt(bFieldProtected))
                                                    Case "CSSSF20"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF20Flag")), False, rdrCurrentAbs_2.Item("CSSSF20Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF20Flag", CInt(bFieldProtected))
                                                    Case "CSSSF21"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF21Flag")), False, rdrCurrentAbs_2.Item("CSSSF21Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF21Flag", CInt(bFieldProtected))
                                                    Case "CSSSF22"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF22Flag")), False, rdrCurrentAbs_2.Item("CSSSF22Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF22Flag", CInt(bFieldProtected))
                                                    Case "CSSSF23"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF23Flag")), False, rdrCurrentAbs_2.Item("CSSSF23Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF23Flag", CInt(bFieldProtected))
                                                    Case "CSSSF24"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF24Flag")), False, rdrCurrentAbs_2.Item("CSSSF24Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF24Flag", CInt(bFieldProtected))
                                                    Case "CSSSF25"
                                                        vDBValue = CType(IIf(IsDBNull(rdrCurrentAbs_2.Item("CSSSF25Flag")), False, rdrCurrentAbs_2.Item("CSSSF25Flag")), Boolean)
                                                        Dim bFieldProtected As Boolean
                                                        Boolean.TryParse(vFieldProtected, bFieldProtected)
                                                        If vDBValue <> bFieldProtected Then vSQL2 = String.Format("{0} {1} = '{2}', ", vSQL2, "CSSSF25Flag", CInt(bFieldProtected))
                                                End Select

                                            Case 4

                                                iTrace = 14

                                                vDBValue = IIf(IsDBNull(rdrCurrentAbs_3.Item(vFieldName)), String.Empty, rdrCurrentAbs_3.Item(vFieldName))

                                                If vDBValue.Trim = "" Then
                                                    vDBValue = Space(objNAACCRLayout.Rows(i).Item("FieldLength"))
                                                End If

                                                vDBValue = vDBValue.Replace("'", "''") 'fix the apostrophe

                                                If objNAACCRLayout.Rows(i).Item("FieldNumber") = 1221 Then

                                                End If

                                                If vFieldName = "DATELASTCHGD" Then

                                                    vSQL3 = String.Format("{0} {1} = '{2}', ", vSQL3, vFieldName, Format(Today, "yyyyMMdd"))

                                                Else
                                                    If vFieldValue.Trim <> "" Then
                                                        If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL3 = String.Format("{0} {1} = '{2}', ", vSQL3, vFieldName, vFieldValue.TrimEnd(" "c))
                                                    Else
                                                        If vFieldValue.Trim = "" Then
                                                            vFieldValue = Space(objNAACCRLayout.Rows(i).Item("FieldLength"))
                                                        End If
                                                        If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL3 = String.Format("{0} {1} = '{2}', ", vSQL3, vFieldName, vFieldValue)
                                                    End If
                                                End If

                                            Case 8

                                                iTrace = 15

                                                vDBValue = IIf(IsDBNull(rdrCurrentAbs_4.Item(vFieldName)), String.Empty, rdrCurrentAbs_4.Item(vFieldName))

                                                If vDBValue.Trim = "" Then
                                                    vDBValue = Space(objNAACCRLayout.Rows(i).Item("FieldLength"))
                                                End If

                                                vDBValue = vDBValue.Replace("'", "''") 'fix the apostrophe

                                                If vFieldValue.Trim <> "" Then
                                                    If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL4 = String.Format("{0} {1} = '{2}', ", vSQL4, vFieldName, vFieldValue.TrimEnd(" "c))
                                                Else
                                                    If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL4 = String.Format("{0} {1} = '{2}', ", vSQL4, vFieldName, vFieldValue)
                                                End If

                                            Case 16

                                                iTrace = 16

                                                vDBValue = IIf(IsDBNull(rdrCurrentAbs_5.Item(vFieldName)), String.Empty, rdrCurrentAbs_5.Item(vFieldName))

                                                If vDBValue.Trim = "" Then
                                                    vDBValue = Space(objNAACCRLayout.Rows(i).Item("FieldLength"))
                                                End If

                                                vDBValue = vDBValue.Replace("'", "''") 'fix the apostrophe

                                                If vFieldValue.Trim <> "" Then
                                                    If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL5 = String.Format("{0} {1} = '{2}', ", vSQL5, vFieldName, vFieldValue.TrimEnd(" "c))
                                                Else
                                                    If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL5 = String.Format("{0} {1} = '{2}', ", vSQL5, vFieldName, vFieldValue)
                                                End If

                                            Case 32

                                                iTrace = 17

                                                vDBValue = IIf(IsDBNull(rdrCurrentAbs_6.Item(vFieldName)), String.Empty, rdrCurrentAbs_6.Item(vFieldName))

                                                If vDBValue.Trim = "" Then
                                                    vDBValue = Space(objNAACCRLayout.Rows(i).Item("FieldLength"))
                                                End If

                                                vDBValue = vDBValue.Replace("'", "''") 'fix the apostrophe

                                                If String.Compare(vDBValue, vFieldValue, True) <> 0 Then
                                                    If vFieldValue.Trim <> "" Then
                                                        If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL6 = String.Format("{0} {1} = '{2}', ", vSQL6, vFieldName, vFieldValue.TrimEnd(" "c))
                                                    Else
                                                        If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL6 = String.Format("{0} {1} = '{2}', ", vSQL6, vFieldName, vFieldValue)
                                                    End If
                                                End If

                                            Case 31

                                                iTrace = 18

                                                vDBValue = IIf(IsDBNull(rdrCurrentAbs.Item(vFieldName)), String.Empty, rdrCurrentAbs.Item(vFieldName))

                                                If vDBValue.Trim = "" Then
                                                    vDBValue = Space(objNAACCRLayout.Rows(i).Item("FieldLength"))
                                                End If

                                                If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL1 = String.Format("{0} {1} = {2}, ", vSQL1, vFieldName, CInt(vFieldValue))
                                                If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL2 = String.Format("{0} {1} = {2}, ", vSQL2, vFieldName, CInt(vFieldValue))
                                                If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL3 = String.Format("{0} {1} = {2}, ", vSQL3, vFieldName, CInt(vFieldValue))
                                                If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL4 = String.Format("{0} {1} = {2}, ", vSQL4, vFieldName, CInt(vFieldValue))
                                                If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL5 = String.Format("{0} {1} = {2}, ", vSQL5, vFieldName, CInt(vFieldValue))
                                                If String.Compare(vDBValue, vFieldValue, True) <> 0 Then vSQL6 = String.Format("{0} {1} = {2}, ", vSQL6, vFieldName, CInt(vFieldValue))

                                        End Select

                                    Next

                                    iTrace = 18

                                    'SPECIAL HANDLING FOR "RECODES"

                                    Dim aggSite As New AbstractPlus.InterOp.Recodes With {.HistologyICDO3 = vHistICDO3, .HistologyICDO2 = vHistICDO2, .Site = vSite}

                                    aggSite.Compute()

                                    vSQL1 = String.Format("{0} grpSite3 = '{1}', ", vSQL1, aggSite.Recode)
                                    vSQL1 = String.Format("{0} grpSite2 = '{1}', ", vSQL1, aggSite.SubAggregateRecode)
                                    vSQL1 = String.Format("{0} grpSite1 = '{1}', ", vSQL1, aggSite.AggregateRecode)

                                    vSQL1 = String.Format("{0} NameX = '{1}, {2}', ", vSQL1, vLastName.Trim.Replace("'", "''"), vFirstName.Trim.Replace("'", "''"))

                                    iTrace = 19

                                    cmdInsert.Connection = _conAbsPlus

                                    If vSQL1.Length > 0 Then
                                        vSQL1 = String.Format("UPDATE ABSTRACTS SET {0} WHERE AbsRefID = {1}", vSQL1.Substring(0, vSQL1.Length - 2), AbsRefID)
                                        cmdInsert.CommandText = vSQL1
                                        iTrace = 20
                                        cmdInsert.ExecuteNonQuery()
                                    End If

                                    If vSQL2.Length > 0 Then
                                        vSQL2 = String.Format("UPDATE ABSTRACTS_2 SET {0} WHERE AbsRefID = {1}", vSQL2.Substring(0, vSQL2.Length - 2), AbsRefID)
                                        cmdInsert.CommandText = vSQL2
                                        iTrace = 21
                                        cmdInsert.ExecuteNonQuery()
                                    End If

                                    If vSQL3.Length > 0 Then
                                        vSQL3 = String.Format("UPDATE ABSTRACTS_3 SET {0} WHERE AbsRefID = {1}", vSQL3.Substring(0, vSQL3.Length - 2), AbsRefID)
                                        cmdInsert.CommandText = vSQL3
                                        iTrace = 22
                                        cmdInsert.ExecuteNonQuery()
                                    End If

                                    If vSQL4.Length > 0 Then
                                        vSQL4 = String.Format("UPDATE ABSTRACTS_4 SET {0} WHERE AbsRefID = {1}", vSQL4.Substring(0, vSQL4.Length - 2), AbsRefID)
                                        cmdInsert.CommandText = vSQL4
                                        iTrace = 23
                                        cmdInsert.ExecuteNonQuery()
                                    End If

                                    If vSQL5.Length > 0 Then
                                        vSQL5 = String.Format("UPDATE ABSTRACTS_5 SET {0} WHERE AbsRefID = {1}", vSQL5.Substring(0, vSQL5.Length - 2), AbsRefID)
                                        cmdInsert.CommandText = vSQL5
                                        iTrace = 24
                                        cmdInsert.ExecuteNonQuery()
                                    End If

                                    If vSQL6.Length > 0 Then
                                        vSQL6 = String.Format("UPDATE ABSTRACTS_6 SET {0} WHERE AbsRefID = {1}", vSQL6.Substring(0, vSQL6.Length - 2), AbsRefID)
                                        cmdInsert.CommandText = vSQL6
                                        iTrace = 25
                                        cmdInsert.ExecuteNonQuery()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                AbsTrans.Dispose()
                MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return AbsRefID
            End If

            AbsTrans.Commit()

            Return AbsRefID

        Catch ex As Exception

            Log.Write("AbstractPlus.DAL\DataManager.GetChallengeQuestions" & Environment.NewLine & "Transaction Rolledback", ex.Message, True)
            Log.Write("AbstractPlus.DAL\DataManager.GetChallengeQuestions", String.Format("SaveAbstract: {0}", ex.Message), True)
            Log.Write("AbstractPlus.DAL\DataManager.GetChallengeQuestions", String.Format("SaveAbstract: Trace: {0}", iTrace), True)
            Log.Write("AbstractPlus.DAL\DataManager.GetChallengeQuestions", String.Format("SaveAbstract: FieldName: {0}", vFieldName), True)
            Log.Write("AbstractPlus.DAL\DataManager.GetChallengeQuestions", String.Format("SaveAbstract: FieldValue: {0}", vFieldValue), True)
            Log.Write("AbstractPlus.DAL\DataManager.GetChallengeQuestions", String.Format("SaveAbstract: DBValue: {0}", vDBValue), True)
            Log.Write("AbstractPlus.DAL\DataManager.GetChallengeQuestions", String.Format("SaveAbstract: SQL1: {0}", vSQL1), True)
            Log.Write("AbstractPlus.DAL\DataManager.GetChallengeQuestions", String.Format("SaveAbstract: SQL2: {0}", vSQL2), True)
            Log.Write("AbstractPlus.DAL\DataManager.GetChallengeQuestions", String.Format("SaveAbstract: SQL3: {0}", vSQL3), True)
            Log.Write("AbstractPlus.DAL\DataManager.GetChallengeQuestions", String.Format("SaveAbstract: SQL4: {0}", vSQL4), True)
            Log.Write("AbstractPlus.DAL\DataManager.GetChallengeQuestions", String.Format("SaveAbstract: SQL5: {0}", vSQL5), True)
            Log.Write("AbstractPlus.DAL\DataManager.GetChallengeQuestions", String.Format("SaveAbstract: SQL6: {0}", vSQL6), True)
            Log.Write("AbstractPlus.DAL\DataManager.GetChallengeQuestions", My.Resources.SaveRecordFailureMsg & vbCrLf & My.Resources.SaveRecordFailureTitle & vSQL5, True)

            MessageBox.Show(My.Resources.SaveRecordFailureMsg, My.Resources.SaveRecordFailureTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            AbsTrans.Rollback()

            Throw ex

        Finally

            If rdrCurrentAbs IsNot Nothing Then rdrCurrentAbs.Close()
            If rdrCurrentAbs_2 IsNot Nothing Then rdrCurrentAbs_2.Close()
            If rdrCurrentAbs_3 IsNot Nothing Then rdrCurrentAbs_3.Close()
            If rdrCurrentAbs_4 IsNot Nothing Then rdrCurrentAbs_4.Close()
            If rdrCurrentAbs_5 IsNot Nothing Then rdrCurrentAbs_5.Close()
            If rdrCurrentAbs_6 IsNot Nothing Then rdrCurrentAbs_6.Close()

            cmdCurrentAbs.Dispose()
            cmdCurrentAbs_2.Dispose()
            cmdCurrentAbs_3.Dispose()
            cmdCurrentAbs_4.Dispose()
            cmdCurrentAbs_5.Dispose()
            cmdCurrentAbs_6.Dispose()
            cmdInsert.Dispose()

        End Try

    End Function

End Class
