Option Explicit On

Imports System
Imports System.Data
Imports System.Data.OleDb
Imports AbstractPlus.Entities
Imports AbstractPlus.Utility
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports AbstractPlus.InterOp
Imports AbstractPlus.EDITS50Wrapper

''' -----------------------------------------------------------------------------
''' Project	 : AbstractPlus.DAL
''' Class	 : Data.DBManager
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' This class handles access to the databases
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Partial Public Class DBManager

    ''' <summary>
    ''' Fills the FieldValue column of each layout row from the five abstract tables, using each
    ''' row's FieldName and FieldAbstractTable. Returns True when the values are loaded or when
    ''' Abstracts has no row for the id.
    ''' </summary>
    Public Function LoadAbstract(lAbsRefID As Long, objNAACCRLayout As DataTable) As Boolean

        'objNAACCRLayout dataTable
        'A stores the FieldValue of field names in the Abstracts table

        Dim A As String = String.Empty ' FieldValue
        Dim B As String = String.Empty
        Dim DBField As String
        Dim i As Integer

        Dim cmdAbs As New OleDbCommand("SELECT * FROM Abstracts WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim cmdAbs2 As New OleDbCommand("SELECT * FROM Abstracts_2 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim cmdAbs3 As New OleDbCommand("SELECT * FROM Abstracts_3 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim cmdAbs4 As New OleDbCommand("SELECT * FROM Abstracts_4 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)
        Dim cmdAbs5 As New OleDbCommand("SELECT * FROM Abstracts_5 WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)

        ' All five readers stay open on the same connection at once, and that connection must
        ' already be open.
        Dim rdAbs As OleDbDataReader = cmdAbs.ExecuteReader
        Dim rdAbs2 As OleDbDataReader = cmdAbs2.ExecuteReader
        Dim rdAbs3 As OleDbDataReader = cmdAbs3.ExecuteReader
        Dim rdAbs4 As OleDbDataReader = cmdAbs4.ExecuteReader
        Dim rdAbs5 As OleDbDataReader = cmdAbs5.ExecuteReader
        Dim DBTableNumber As Integer

        Try

            ' Every table must return a row before any value is written. If Abstracts has a row
            ' but any of the other four does not, the function exits returning False and leaves
            ' the layout unchanged.
            If rdAbs.Read Then

                If rdAbs2.Read Then

                    If rdAbs3.Read Then

                        If rdAbs4.Read Then

                            If rdAbs5.Read Then

                                For i = 0 To objNAACCRLayout.Rows.Count - 1

                                    DBField = objNAACCRLayout.Rows(i).Item("FieldName")
                                    DBTableNumber = objNAACCRLayout.Rows(i).Item("FieldAbstractTable")

                                    'NOTE that the case statement below is trash, the values in the NAACCR table for "Primary reference table" should be redone if possible

                                    'get record data
                                    Select Case DBTableNumber

                                        ' Table codes 1, 2, 4, 8 and 16 pick Abstracts,
                                        ' Abstracts_2, _3, _4 and _5. Any other code leaves A
                                        ' empty.
                                        Case 1
                                            A = IIf(IsDBNull(rdAbs(DBField)), String.Empty, rdAbs(DBField))
                                        Case 2
                                            A = IIf(IsDBNull(rdAbs2(DBField)), String.Empty, rdAbs2(DBField))

                                        Case 4
                                            A = IIf(IsDBNull(rdAbs3(DBField)), String.Empty, rdAbs3(DBField))

                                        Case 8
                                            A = IIf(IsDBNull(rdAbs4(DBField)), String.Empty, rdAbs4(DBField))

                                        Case 16
                                            A = IIf(IsDBNull(rdAbs5(DBField)), String.Empty, rdAbs5(DBField))
                                        ' 31 is 1+2+4+8+16, so the field is read from all five
                                        ' tables in turn; each read replaces A, so the value kept
                                        ' is the one from Abstracts_5, and the field must exist in
                                        ' every table.
                                        Case 31
                                            A = IIf(IsDBNull(rdAbs(DBField)), String.Empty, rdAbs(DBField))
                                            A = IIf(IsDBNull(rdAbs2(DBField)), String.Empty, rdAbs2(DBField))
                                            A = IIf(IsDBNull(rdAbs3(DBField)), String.Empty, rdAbs3(DBField))
                                            A = IIf(IsDBNull(rdAbs4(DBField)), String.Empty, rdAbs4(DBField))
                                            A = IIf(IsDBNull(rdAbs5(DBField)), String.Empty, rdAbs5(DBField))
                                        Case Else
                                            A = String.Empty
                                    End Select

                                    ' if the data is a date and it is not BLANK then convert the value of stored date into the proper string format and display in the VALUE column
                                    Select Case DBField.ToUpper
                                        ' added 10/1/2012 for BUG 167
                                        Case "DATECREATED", "DATEOFFLOADED", "DATEFACUPDATED"

                                            ' Blank or null dates stay empty and are never passed
                                            ' to the conversion.
                                            If A <> String.Empty Then
                                                A = ConvertDateFormatToNAACCRFormat(A)
                                            End If
                                    End Select

                                    objNAACCRLayout.Rows(i).Item("FieldValue") = A
                                Next

                            Else
                                Exit Function
                            End If

                        Else
                            Exit Function
                        End If

                    Else
                        Exit Function
                    End If

                Else
                    Exit Function
                End If

            Else


                'clear all field values..i.e. this should not happen?? BUT, we should check if this is true for records created BEFORE August 23, 2017...i.e. when the field AbstractType was added 9/29/17

                For i = 0 To objNAACCRLayout.Rows.Count - 1

                    ' Every value is cleared so that nothing from a previously loaded abstract
                    ' stays in the layout.
                    objNAACCRLayout.Rows(i).Item("FieldValue") = String.Empty


                    'added 9/29/2017 to capture the CSSS fields for cancer staging system that are repeating data
                    '	otherwise, when we browse between records the older 1-25 CSSSF values will stick around
                    Select Case objNAACCRLayout.Rows(i).Item("FieldName").ToUpper

                        Case "CSSSF1", "CSSSF2", "CSSSF3", "CSSSF4", "CSSSF5", "CSSSF6", "CSSSF7", "CSSSF8", "CSSSF9", "CSSSF10", "CSSSF11", "CSSSF12", "CSSSF13"
                        Case "CSSSF14", "CSSSF15", "CSSSF16", "CSSSF17", "CSSSF18", "CSSSF19", "CSSSF20", "CSSSF21", "CSSSF22", "CSSSF23", "CSSSF24", "CSSSF25"

                    End Select

                Next

            End If

            ' This is also reached when Abstracts has no row, so True does not mean a record was
            ' found.
            LoadAbstract = True

        Catch ex As Exception

            Throw ex

        Finally
            ' This runs on every path, including the early Exit Function branches, so all readers
            ' and commands are released.
            rdAbs.Close()
            rdAbs2.Close()
            rdAbs3.Close()
            rdAbs4.Close()
            rdAbs5.Close()
            cmdAbs.Dispose()
            cmdAbs2.Dispose()
            cmdAbs3.Dispose()
            cmdAbs4.Dispose()
            cmdAbs5.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' check for record in audit table in the record.mdb file.  if no record we know this is a non-registry funded abstract.
    ''' </summary>
    ''' <param name="lAbsRefID">The abstract ref id</param>
    ''' <returns>boolean.  True if record is NOT found in the Audit table.  False if record is found</returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	8/24/2016	Created... added for BUG 650 to use the absPlus DB to determine if record is non-registry abstract. 
    '''                             this allows us to not open another database and hopefully improve performance.
    ''' </history>
    Public Function CheckForAuditRecord(ByRef lAbsRefID As Long) As Boolean

        Dim cmdAudit As New OleDbCommand("SELECT COUNT(*) FROM Audit " & _
                                            "WHERE AbsRefID = " & lAbsRefID, _conAbsPlus)

        Try

            ' Any count above zero means the abstract came from the registry, so the function
            ' returns False. A count of zero returns True.
            If cmdAudit.ExecuteScalar > 0 Then
                Return False  'audit record IS found, so this record is pulled from the registry and not permitted to be updated 
            Else
                Return True   'audit record is NOT found, so this record is NOT pull from the registry and can be edited...therefore it is non-registry
            End If

        Catch ex As Exception
            Throw ex
        Finally
            cmdAudit.Dispose()
        End Try

    End Function
End Class
