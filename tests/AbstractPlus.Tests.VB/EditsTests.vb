Imports AbstractPlus.DAL
Imports AbstractPlus.EDITS50Wrapper

Public Class EditsTests

    ''' <summary>A v21 record with Date of Diagnosis, Primary Site, Laterality, Histology and Behavior at their columns.</summary>
    Private Shared Function Record(site As String, histology As String) As String
        Dim rec As Char() = New String(" "c, 24194).ToCharArray()
        Dim put = Sub(start As Integer, value As String) value.CopyTo(0, rec, start - 1, value.Length)
        put(544, "20210315")
        put(554, site)
        put(558, "1")
        put(564, histology)
        put(568, "3")
        Return New String(rec)
    End Function

    ''' <summary>The EditHelper as Splash sets it up: the shipped metafile, the DAL over the test databases.</summary>
    Private Shared Function NewEditHelper(folder As String) As EditHelper.EditHelper
        Dim metafile As String = String.Format("{0}\Edits\{1}", AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c), "NAACCR21.smf")
        Dim helper As New EditHelper.EditHelper(metafile, "NAACCR 21")
        helper.DBManager = New DataManager()
        helper.DBManager.conCustom = New OleDbConnection(TestDatabases.ConnectionString(folder, "Custom"))
        helper.DisplayManager = New DisplayHandler("Standard", New OleDbConnection(TestDatabases.ConnectionString(folder, "AbsPlus")),
                                                   New OleDbConnection(TestDatabases.ConnectionString(folder, "Custom")),
                                                   New OleDbConnection(TestDatabases.ConnectionString(folder, "Master")))
        Return helper
    End Function

    <Fact>
    Public Sub TheDisplaysEditsetPreferenceRunsItsEditsOnAnAbstract()
        Dim helper = NewEditHelper(TestDatabases.Create())
        Dim pref As EditsetPreference = helper.GetEditsetPreference(1)
        Assert.Equal("Hospital Reporting", pref.EditsetName)
        Assert.True(pref.RunOnOpen And pref.RunOnSave And pref.SkipFail)
        Assert.False(pref.SkipEmpty Or pref.SuppressWarning Or pref.SuppressInit)
        Assert.Empty(pref.Exceptions)

        Assert.True(helper.LoadConfiguration(New Editset, pref, False))
        helper.CurrentEditset.ExecuteOption = pref.ExeOption
        Dim errors As New List(Of EditError)
        Assert.Equal("", helper.RunEditsBatch(Record("C509", "8500"), errors, False))
        Assert.Empty(errors)
        helper.RunEditsBatch(Record("X50", "8500"), errors, False)
        Dim err As EditError = Assert.Single(errors)
        Assert.Equal("Primary Site (NAACCR)", err.EditName)
        Assert.Equal(400, Assert.Single(err.ErrorFields).FieldNumber)
    End Sub

    <Fact>
    Public Sub AnEditExceptionOfTheDisplaySuppressesItsEdit()
        Dim folder As String = TestDatabases.Create()
        Using cn As New OleDbConnection(TestDatabases.ConnectionString(folder, "Custom"))
            cn.Open()
            Dim cmd As New OleDbCommand("INSERT INTO EditConfigExceptions (DisplayID, EditName, Suppress) VALUES (?, ?, ?)", cn)
            cmd.Parameters.AddWithValue("@DisplayID", 1)
            cmd.Parameters.AddWithValue("@EditName", "Primary Site (NAACCR)")
            cmd.Parameters.AddWithValue("@Suppress", True)
            cmd.ExecuteNonQuery()
        End Using
        Dim helper = NewEditHelper(folder)
        Dim pref As EditsetPreference = helper.GetEditsetPreference(1)
        Dim exception As Edit = Assert.Single(pref.Exceptions)
        Assert.Equal(1, exception.Suppress)
        Assert.Equal(0, exception.SkipEmpty)

        Assert.True(helper.LoadConfiguration(New Editset, pref, False))
        Dim errors As New List(Of EditError)
        helper.RunEditsBatch(Record("X50", "8500"), errors, False)
        Assert.Empty(errors)
        helper.RunEditsBatch(Record("X50", "1234"), errors, False)
        Assert.Equal("Histologic Type ICD-O-3 (NAACCR)", Assert.Single(errors).EditName)
    End Sub

End Class
