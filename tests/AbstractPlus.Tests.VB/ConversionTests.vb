Imports AbstractPlus.Conversion

Public Class ConversionTests

    ''' <summary>
    ''' The shipped databases with the v18 abstracts and the registry item of Data/*180.sql, and the
    ''' registry's user dictionaries that Custom180.sql names: the shipped ones with item 9510,
    ''' which v21 narrows from 10 characters to 5.
    ''' </summary>
    Private Shared Function Make180Databases() As String
        Dim dictionaries As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data_Dictionary")
        For Each version As String In {"180", "210"}
            Dim dictionary As XDocument = XDocument.Load(Path.Combine(dictionaries, "user-defined-naaccr-dictionary-" & version & ".xml"))
            Dim ns As XNamespace = dictionary.Root.Name.Namespace
            dictionary.Root.Element(ns + "ItemDefs").Add(New XElement(ns + "ItemDef",
                New XAttribute("naaccrId", "stateItem1"), New XAttribute("naaccrNum", 9510), New XAttribute("naaccrName", "State Item 1"),
                New XAttribute("startColumn", 2400), New XAttribute("length", If(version = "180", 10, 5)),
                New XAttribute("recordTypes", "A,M,C,I"), New XAttribute("sourceOfStandard", "Registry"), New XAttribute("parentXmlElement", "Tumor")))
            dictionary.Save(Path.Combine(dictionaries, "conversion-user-dictionary-" & version & ".xml"))
        Next
        Dim folder As String = TestDatabases.Create()
        For Each name As String In {"AbsPlus", "Custom"}
            TestDatabases.Make(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", name & "180.sql"), Path.Combine(folder, name & ".mdb"))
        Next
        Return folder
    End Function

    ''' <summary>
    ''' Loads the converter on the databases in folder and runs the work its Convert Now button
    ''' starts. The dictionaries and the metafile are read from the working
    ''' directory, and the log folders are the ones AbstractPlus makes at its start.
    ''' </summary>
    Private Shared Sub Convert(folder As String)
        Dim workingDirectory As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Directory.CreateDirectory(Path.Combine(Environment.CurrentDirectory, "Logs", "System"))
        Directory.CreateDirectory(Path.Combine(Environment.CurrentDirectory, "Logs", "Reviewable"))
        ' MyConfig is read once a process: a second file's options go after those read before, and
        ' the first are the ones used. This run's folder is put first, and the options are left as
        ' they were found.
        Dim config As String = Path.Combine(folder, "MyConfig.cfg")
        Dim own As New DataSet
        own.ReadXml(config)
        Dim options As DataTable = AbstractPlus.Common.MyConfig.Initialize(config)
        Dim earlier As Integer = options.Rows.Count - own.Tables(0).Rows.Count
        Dim earlierPath As String = AbstractPlus.Common.MyConfig.GetOption("AccessDatabasePath")
        AbstractPlus.Common.MyConfig.SetOption("AccessDatabasePath", folder)
        Try
            Using form As New AutoConversion With {.ApplicationPath = folder}
                Assert.True(form.Initialize())
                ' A message box on the way would wait for a click for ever: the work runs on a
                ' thread of its own, and a run that does not end fails.
                Dim failure As Exception = Nothing
                Dim work As New Threading.Thread(Sub()
                                           Try
                                               GetType(AutoConversion).GetMethod("bWorker_DoWork", BindingFlags.Instance Or BindingFlags.NonPublic).
                                                   Invoke(form, New Object() {form, New DoWorkEventArgs(Nothing)})
                                           Catch ex As TargetInvocationException
                                               failure = ex.InnerException
                                           End Try
                                       End Sub) With {.IsBackground = True}
                work.Start()
                Assert.True(work.Join(TimeSpan.FromSeconds(60)), "the conversion waits on a message box")
                If failure IsNot Nothing Then Throw failure
            End Using
        Finally
            For i As Integer = options.Rows.Count - 1 To earlier Step -1
                options.Rows.RemoveAt(i)
            Next
            If earlier > 0 Then AbstractPlus.Common.MyConfig.SetOption("AccessDatabasePath", earlierPath)
            Environment.CurrentDirectory = workingDirectory
        End Try
    End Sub

    Private Shared Function Row(folder As String, sql As String) As DataRow
        Dim table As New DataTable
        Using cn As New OleDbConnection(TestDatabases.ConnectionString(folder, "AbsPlus"))
            Using da As New OleDbDataAdapter(sql, cn)
                da.Fill(table)
            End Using
        End Using
        Return table.Rows(0)
    End Function

    <Fact>
    Public Sub AbstractConvertedFrom180To210KeepsItsItems()
        Dim folder As String = Make180Databases()
        Convert(folder)

        Dim abs As DataRow = Row(folder, "SELECT * FROM Abstracts WHERE AbsRefID = 1")
        Dim abs2 As DataRow = Row(folder, "SELECT * FROM Abstracts_2 WHERE AbsRefID = 1")
        Dim abs6 As DataRow = Row(folder, "SELECT * FROM Abstracts_6 WHERE AbsRefID = 1")
        Assert.Equal("210", abs2("NAACCRRecVer"))
        Assert.Equal("00000101", abs2("PatIDNum"))
        Assert.Equal("SMITH", abs("LastName").ToString().Trim())
        Assert.Equal("MARY", abs("FirstName").ToString().Trim())
        Assert.Equal("20190415", abs("DxDate"))
        Assert.Equal("C504", abs("PSite"))
        Assert.Equal("201900001", abs("AccNumHosp"))
        Assert.Equal("00480", abs6("SchemaID").ToString().Trim())
        ' An abstract diagnosed before 2018 only gets the new record version.
        Assert.Equal("210", Row(folder, "SELECT NAACCRRecVer FROM Abstracts_2 WHERE AbsRefID = 3")(0))
        Assert.Equal("BROWN", Row(folder, "SELECT LastName FROM Abstracts WHERE AbsRefID = 3")(0).ToString().Trim())
    End Sub

    <Fact>
    Public Sub ReviewLogListsTheValuesTheConversionCut()
        Dim folder As String = Make180Databases()
        Convert(folder)

        ' The run's review log is the one written last (a name per second).
        Dim log As String = Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs", "Reviewable"), "DataUpgradeReview_Log_*.csv").
            OrderBy(Function(f) File.GetLastWriteTimeUtc(f)).Last()
        Dim lines As String() = File.ReadAllLines(log)
        Assert.StartsWith("Record #,", lines(0))
        ' Abstract 2's registry item (10 characters) is longer than its 5 in v21; abstract 1's fits.
        Assert.Equal(2, lines.Length)
        Dim cells As String() = lines(1).Split(","c).Select(Function(c) c.Trim()).ToArray()
        Assert.Equal({"2", "00000102", "01", "", "0000012345", "202000017", "01", "20200902", "00580", "9510"}, cells.Take(10))
        Assert.Contains("NY12345678", cells(10))
        Assert.Equal("NY123", Row(folder, "SELECT StateItem1 FROM Abstracts_6 WHERE AbsRefID = 2")(0).ToString().Trim())
        Assert.Equal("NY004", Row(folder, "SELECT StateItem1 FROM Abstracts_6 WHERE AbsRefID = 1")(0).ToString().Trim())
    End Sub

End Class
