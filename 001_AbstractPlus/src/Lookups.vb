' Builds the histology lookup forms for the ICD-O-3 and ICD-O-2 code sets. Each function creates a
' new HistoLookup, stores it in a shared global form variable, fills its grid with the rows
' objDBManager returns for the search text, and returns True. Callers then read the form from that
' global, so each call replaces any earlier instance. Errors are logged with the function's path
' and rethrown, so neither function ever returns False.
Imports AbstractPlus.Logger
Friend Module Lookups
    Public Function LoadHistologyICDO3Lookup(sSearchString As String, LookupForm As HistoLookup) As Boolean
        Try
            g_HistologyICDO3LookupForm = New HistoLookup

            Dim dt As DataTable

            dt = objDBManager.GetHistTypeICDO3Keys(sSearchString, False)

            g_HistologyICDO3LookupForm.dgLookup.DataSource = dt
            g_HistologyICDO3LookupForm.dgLookup.AutoResizeRows()
            g_HistologyICDO3LookupForm.dgLookup.VirtualMode = True
            ' Index 1 needs at least two columns in the returned table; with fewer, the exception
            ' is logged and rethrown.
            g_HistologyICDO3LookupForm.dgLookup.Columns(1).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            Return True
        Catch ex As Exception
            Log.Write("AbstractPlus\Lookups\LoadHistologyICDO3Lookup", ex.Message, True)
            Throw ex
        End Try
    End Function
    Public Function LoadHistologyICDO2Lookup(sSearchString As String, LookupForm As HistoLookup) As Boolean
        Try
            g_HistologyICDO2LookupForm = New HistoLookup()

            Dim dt As DataTable

            dt = objDBManager.GetHistTypeICDO2Keys(sSearchString)

            g_HistologyICDO2LookupForm.dgLookup.DataSource = dt
            g_HistologyICDO2LookupForm.dgLookup.AutoResizeRows()
            g_HistologyICDO2LookupForm.dgLookup.VirtualMode = True
            g_HistologyICDO2LookupForm.dgLookup.Columns(1).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            ' Unlike the ICD-O-3 form, this one hides the heme database and help controls and
            ' moves the search row and grid up into the freed space. For example, a 500-pixel-high
            ' form gets a 400-pixel grid starting at 60.
            g_HistologyICDO2LookupForm.lblHemeDB.Visible = False
            g_HistologyICDO2LookupForm.btnHemeDB.Visible = False
            g_HistologyICDO2LookupForm.lblHemebtn.Visible = False
            g_HistologyICDO2LookupForm.btnHelp.Visible = False
            g_HistologyICDO2LookupForm.dgLookup.Top = 60
            g_HistologyICDO2LookupForm.btnSearch.Top = 25
            g_HistologyICDO2LookupForm.txtSearch.Top = 30
            g_HistologyICDO2LookupForm.dgLookup.Height = g_HistologyICDO2LookupForm.Height - 100
            g_HistologyICDO2LookupForm.lblHemeDB2.Visible = True
            g_HistologyICDO2LookupForm.lblHemeDB2.Text = "Enter a value to search for Histologic Type ICDO-2"
            g_HistologyICDO2LookupForm.lblHemeDB2.Font = New Font("Microsoft Sans Serif", 9.0!, FontStyle.Bold, GraphicsUnit.Point)
            g_HistologyICDO2LookupForm.lblHemeDB2.Top = 5
            g_HistologyICDO2LookupForm.Text = "Histologic Type ICDO-2"
            Return True
        Catch ex As Exception
            Log.Write("AbstractPlus\Lookups\LoadHistologyICDO2Lookup", ex.Message, True)
            Throw ex
        End Try
    End Function

End Module
