Partial Public Class DBManager

    ''' <summary>
    ''' The date conversion and the record saver live in DataManager; DBManager hands on to them.
    ''' </summary>
    Private Function ConvertDateFormatToNAACCRFormat(ByVal DateIn As String) As String
        Return New DataManager().ConvertDateFormatToNAACCRFormat(DateIn)
    End Function

    Private Function SaveRecords(ByVal trans As OleDbTransaction, ByVal objBuffer As DataTable, ByVal UserID As String, ByVal sNAACCRVer As String, ByVal strTableName As String, ByVal AbsRefID As Long) As Boolean
        Return New DataManager(_conAbsPlus, _conCustom, _conMaster) With {.App = App}.SaveRecords(trans, objBuffer, UserID, sNAACCRVer, strTableName, AbsRefID)
    End Function

End Class
