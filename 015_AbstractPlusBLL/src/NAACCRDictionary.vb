' Holds a data dictionary table fetched through a DataManager and answers lookups on it by field
' name, description, grid row or field number. GetDictionary opens the given connection if it is
' closed, fetches the table and, by default, caches it through SetDictionary. The lookups that
' take no table argument read that cached table, so GetDictionary or SetDictionary must run first.
' The overloads that take a DataTable search that table instead. Each lookup scans rows in order
' and returns the first match.
Imports AbstractPlus.DAL
Imports System
Imports System.Data.OleDb
Imports System.Windows.Forms

<Serializable()> _
Public Class NAACCRDictionary
    ' Initialize Data Managers
    Dim objDBManager As DataManager
    Dim objLookupHandler As DisplayHandler
    Dim rpDictionary As DataTable

    ' Properties
    Public Property pDBManager As DataManager
        Get
            Return objDBManager
        End Get
        Set(value As DataManager)
            objDBManager = value
        End Set
    End Property
    Public Property pDBDisplayHandler As DisplayHandler
        Get
            Return objLookupHandler
        End Get
        Set(value As DisplayHandler)
            objLookupHandler = value
        End Set
    End Property

    Public Function GetDictionary(strDictionaryTable As String, iDisplayID As Integer, cn As OleDbConnection, User As String, Optional bSetDictionary As Boolean = True) As DataTable
        Dim objDT As DataTable
        Try
            Logger.Log.Write("Opening database connection from NAACCRDictionary", True, False)
            ' An already open connection is reused as is, and nothing here closes it.
            If cn.State = ConnectionState.Closed Then
                cn.Open()
            End If
            objDT = objDBManager.GetDictionary(strDictionaryTable, iDisplayID, User)
            ' Passing False returns the fetched table but leaves the cached dictionary unchanged.
            If bSetDictionary = True Then
                SetDictionary(objDT)
            End If
            Return objDT
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus.BLL\NAACCRDictionary.GetDictionary", ex.Message, True)
            MessageBox.Show(My.Resources.ContactSupportMsg, My.Resources.ContactSupportTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        End Try
    End Function

    Public Sub SetDictionary(myTable As DataTable)
        rpDictionary = myTable

    End Sub

    Public Function GetNAACCRNumberByFieldName(strName As String) As Integer
        Dim i As Integer

        For i = 0 To rpDictionary.Rows.Count - 1
            ' The name is matched without regard to case against either FieldDescription or
            ' FieldName, so "site" finds a row whose FieldName is "SITE".
            If String.Compare(rpDictionary.Rows(i)("FieldDescription"), strName, True) = 0 Or String.Compare(rpDictionary.Rows(i)("FieldName"), strName, True) = 0 Then
                Return rpDictionary.Rows(i)("FieldNumber")
            End If
        Next
        ' -1 means no row matched.
        Return -1
    End Function
    Public Function GetIndexByGridRow(iFieldGridRow As Integer) As Integer
        Dim i As Integer

        For i = 0 To rpDictionary.Rows.Count - 1
            If rpDictionary.Rows(i)("FieldGridRow") = iFieldGridRow Then
                Return i
            End If
        Next
        Return -1

    End Function

    Public Function GetIndexByGridRow(iFieldGridRow As Integer, objDictionary As DataTable) As Integer
        Dim i As Integer

        For i = 0 To objDictionary.Rows.Count - 1
            If objDictionary.Rows(i)("FieldGridRow") = iFieldGridRow Then
                Return i
            End If
        Next
        Return -1

    End Function
    ''' <summary>
    ''' Returns the row position in the cached table, not the field number itself.
    ''' </summary>
    Public Function GetIndexByNAACCRNumber(strNAACCRNumber As String) As Integer
        Dim i As Integer

        For i = 0 To rpDictionary.Rows.Count - 1
            If rpDictionary.Rows(i)("FieldNumber") = strNAACCRNumber Then
                Return i
            End If
        Next
        Return -1

    End Function
    Public Function GetIndexByNAACCRNumber(strNAACCRNumber As String, objDictionary As DataTable) As Integer
        Dim i As Integer

        For i = 0 To objDictionary.Rows.Count - 1
            If objDictionary.Rows(i)("FieldNumber") = strNAACCRNumber Then
                Return i
            End If
        Next
        Return -1

    End Function
    Public Function GetFieldDescriptionByNAACCR_Item_no(iNAACCRItem As Integer, dtDictionary As DataTable) As String
        Dim i As Integer

        For i = 0 To dtDictionary.Rows.Count - 1
            If dtDictionary.Rows(i)("FieldNumber") = iNAACCRItem Then
                Return dtDictionary.Rows(i)("FieldDescription")
            End If
        Next

        ' With no match, a single space is returned rather than an empty string.
        Return " "
    End Function

End Class
