Imports AbstractPlus
Imports AbstractPlus.Common

''' <summary>
''' Part 001's reports on databases made from the shipped scripts, after the program's own start
''' (splash, globals), with three abstracts: each report's template is loaded from the shipped
''' Reports folder, pointed at the program's databases, filled by the SQL the program builds and
''' read off the page its window shows.
''' </summary>
Public Class ReportTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    Private ReadOnly captions As New List(Of String)
    Private ReadOnly viewed As New List(Of String)
    Private ReadOnly folder As String
    Private ReadOnly dismiss As New Timer With {.Interval = 100}

    ''' <summary>Starts the program on new databases holding three abstracts, dates reported as MM/DD/YYYY.</summary>
    Public Sub New()
        AddHandler dismiss.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                         If f.GetType().Name = "MessageBoxForm" Then
                                             captions.Add(f.Text)
                                             f.Close()
                                         ElseIf TypeOf f Is ReportViewer AndAlso f.Visible Then
                                             viewed.Add(f.Controls.OfType(Of TextBox)().First().Text)
                                             f.Close()
                                         End If
                                     Next
                                 End Sub
        dismiss.Start()
        folder = TestDatabases.Create()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        MyConfig.Initialize(Path.Combine(folder, "MyConfig.cfg"))
        MyConfig.SetOption("AccessDatabasePath", folder)
        AppConfiguration.LoadAppConfig()
        Run(TestDatabases.ConnectionString(folder, "Custom"), "UPDATE DBOption SET ReportDateFormat = 'MM/DD/YYYY'")
        Dim absplus As String = TestDatabases.ConnectionString(folder, "AbsPlus")
        For Each row As String In {
            "1,'2','19500312','20240105','C509','8500','0000012345','202400001','00','20240105','20250110','1','1','SMITH, MARY','SMITH','MARY','123456789'",
            "2,'1','19421120','20240214','C619','8140','0000012345','202400002','00','20240214','20250201','0','0','JONES, PETER','JONES','PETER','987654321'",
            "3,'1','19601201','20241002','C349','8070','0000012345','202400003','01','20241002','20241201','1','1','BROWN, ALAN','BROWN','ALAN','555443333'",
            "4,'2','19700101','20241015','C180','8140','0000012345','202400004','00',NULL,'20241201','1','0','WHITE, ANN','WHITE','ANN','111223333'"}
            Run(absplus, "INSERT INTO Abstracts (AbsRefID, Sex, BirthDate, DxDate, PSite, HistTypeICDO3, RepHosp, AccNumHosp, SeqNumHosp, Date1stCont, DateLastContact, VitalStatus, Completed, NameX, LastName, FirstName, SocSec) VALUES (" & row & ")")
            For Each t As String In {"Abstracts_2", "Abstracts_3", "Abstracts_4", "Abstracts_5", "Abstracts_6"}
                Run(absplus, "INSERT INTO " & t & " (AbsRefID) VALUES (" & row.Split(","c)(0) & ")")
            Next
        Next
        Run(absplus, "UPDATE Abstracts_2 SET NAACCRRecVer = '210', RecType = 'A'")
        Run(absplus, "UPDATE Abstracts SET DateOffLoaded = #2024-04-01# WHERE AbsRefID = 1")
        GlobalVariables.dbConnection = Nothing
        Dim splash As New Splash()
        splash.Show()
        GetType(Splash).Assembly.GetType("AbstractPlus.Main").GetMethod("InitProgramGlobals", Flags).Invoke(Nothing, Nothing)
        splash.Close()
        GlobalVariables.g_UserInfo = New Entities.UserInformation With {.UserID = "TESTER", .Initials = "TRG"}
        captions.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        dismiss.Stop()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "StiPreviewForm" Then f.Close()
        Next
    End Sub

    Private Shared Sub Run(ByVal connection As String, ByVal sql As String)
        Using cn As New OleDbConnection(connection)
            cn.Open()
            Using cmd As New OleDbCommand(sql, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Shared Function Resource(ByVal name As String) As String
        Return CStr(GetType(Splash).Assembly.GetType("AbstractPlus.My.Resources.Resources").GetProperty(name, Flags).GetValue(Nothing))
    End Function

    Private Shared Sub Invoke(ByVal target As Object, ByVal method As String)
        target.GetType().GetMethod(method, Flags).Invoke(target, {target, EventArgs.Empty})
    End Sub

    Private Shared Function Ctl(ByVal form As Form, ByVal name As String) As Control
        Return CType(form.GetType().GetProperty(name, Flags).GetValue(form), Control)
    End Function

    ''' <summary>The program's General.ConnectCurrentDBforCustomReport (General is a Friend module).</summary>
    Private Shared Sub Connect(ByVal report As Stimulsoft.Report.StiReport)
        GetType(Splash).Assembly.GetType("AbstractPlus.General").GetMethod("ConnectCurrentDBforCustomReport", Flags).Invoke(Nothing, {report})
    End Sub

    ''' <summary>The page the last report window shows (the window is closed).</summary>
    Private Shared Function Shown() As String()
        Dim f As Form = Application.OpenForms.Cast(Of Form)().Last(Function(x) x.GetType().Name = "StiPreviewForm")
        Dim text As String = f.Controls.OfType(Of TextBox)().First().Text
        f.Close()
        Return text.Split({vbCrLf}, StringSplitOptions.None)
    End Function

    ''' <summary>The rows of the page that start with one of the names, in page order.</summary>
    Private Shared Function Rows(ByVal page As String(), ParamArray ByVal starts As String()) As String()
        Return page.Where(Function(l) starts.Any(Function(s) l.Contains(s))).ToArray()
    End Function

    <Fact>
    Public Sub AccessionRegisterAndPatientIndexListTheAbstracts()
        Dim mdi As New AbstractPlusMDI()
        Invoke(mdi, "MnuAccessionRegister_Click")
        Dim page As String() = Shown()
        Assert.Equal("Accession Register", page(0))
        Dim listed As String() = Rows(page, "SMITH, MARY", "JONES, PETER", "BROWN, ALAN", "WHITE, ANN")
        Assert.Equal({"202400001", "202400002", "202400003", "202400004"}, listed.Select(Function(l) l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(1)).ToArray())
        ' Codes are spelt out, the SSN cut 3-2-4, and dates come in the database's report format.
        Assert.Contains("Female", listed(0))
        Assert.Contains("123-45-6789", listed(0))
        Assert.Contains("03/12/1950", listed(0))

        Invoke(mdi, "MnuPatientIndex_Click")
        page = Shown()
        Dim byName As String() = {"BROWN, ALAN", "JONES, PETER", "SMITH, MARY", "WHITE, ANN"}
        Dim at As Integer() = byName.Select(Function(n) Array.FindIndex(page, Function(l) l.Contains(n))).ToArray()
        Assert.True(at(0) > 0 AndAlso at(0) < at(1) AndAlso at(1) < at(2) AndAlso at(2) < at(3))
        Assert.Empty(captions)
    End Sub

    <Fact>
    Public Sub SelectedCasesReportPrintsTheCheckedCasesOrAll()
        Dim screen As New SelectedCasesReport()
        screen.Show()
        Invoke(screen, "btnQuery_Click")
        Dim grid As DataGridView = CType(Ctl(screen, "tblResults"), DataGridView)
        Assert.Equal(4, grid.RowCount)
        Invoke(screen, "btnPrint_Click")
        Assert.Equal(4, Rows(Shown(), "SMITH, MARY", "JONES, PETER", "BROWN, ALAN", "WHITE, ANN").Length)
        ' A name typed after the query changes nothing printed: the report lists the cases shown.
        Ctl(screen, "txtLastName").Text = "SMITH"
        Invoke(screen, "btnPrint_Click")
        Assert.Equal(4, Rows(Shown(), "SMITH, MARY", "JONES, PETER", "BROWN, ALAN", "WHITE, ANN").Length)
        Ctl(screen, "txtLastName").Text = ""

        ' Unchecked rows are left out of the report (an IN list of the checked ones).
        For Each row As DataGridViewRow In grid.Rows
            If Not {"JONES, PETER", "WHITE, ANN"}.Contains(CStr(row.Cells("fldName").Value)) Then row.Cells("fldReportCase").Value = 0
        Next
        Invoke(screen, "btnPrint_Click")
        Dim listed As String() = Rows(Shown(), "SMITH, MARY", "JONES, PETER", "BROWN, ALAN", "WHITE, ANN")
        Assert.Equal(2, listed.Length)
        Assert.StartsWith("JONES, PETER", listed(0))
        Assert.StartsWith("WHITE, ANN", listed(1))

        ' None checked: a message, and no report.
        For Each row As DataGridViewRow In grid.Rows
            row.Cells("fldReportCase").Value = 0
        Next
        Invoke(screen, "btnPrint_Click")
        Assert.Equal({Resource("SelectCasesReportTitle")}, captions.ToArray())
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(x) x.GetType().Name = "StiPreviewForm")

        ' A last name with a * lists the names it starts.
        Ctl(screen, "txtLastName").Text = "SMI*"
        Invoke(screen, "btnQuery_Click")
        Assert.Equal({"SMITH, MARY"}, grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("fldName").Value)).ToArray())
        screen.Close()
    End Sub

    <Fact>
    Public Sub CompletionStatusCountsEachMonthAndStatusCountSplitsExported()
        Run(TestDatabases.ConnectionString(folder, "AbsPlus"), "INSERT INTO Abstracts (AbsRefID, Date1stCont, Completed) VALUES (5, '20231120', '0')")
        Dim screen As New CompletionReport With {.Tag = Resource("MonthlyStatusReportLabel")}
        Ctl(screen, "dtpStart").Text = "2023/06/01"
        ' A date of seven digits is refused with a message.
        Ctl(screen, "dtpEnd").Text = "2024/03/3"
        Invoke(screen, "btnOk_Click")
        Assert.Single(captions)
        captions.Clear()
        Ctl(screen, "dtpEnd").Text = "2024/03/31"
        CType(Ctl(screen, "chkSelectAll"), CheckBox).Checked = False
        Invoke(screen, "btnOk_Click")
        ' The months of the range in both years: November 2023 (incomplete), January 2024
        ' (complete), February 2024 (incomplete); October 2024 is past the range, and the abstract
        ' without a first contact date is counted nowhere.
        Dim months As String() = Shown().Where(Function(l) l.StartsWith("202")).Select(Function(l) String.Join(" ", l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))).ToArray()
        Assert.Equal({"2024 01 January 1 0 1", "2024 02 February 0 1 1", "2023 11 November 0 1 1"}, months)

        Dim status As New CompletionReport With {.Tag = Resource("SummaryStatusReportLabel")}
        Ctl(status, "dtpStart").Text = "2024/01/01"
        Ctl(status, "dtpEnd").Text = "2024/12/31"
        CType(Ctl(status, "chkSelectAll"), CheckBox).Checked = True
        Invoke(status, "btnOk_Click")
        Dim counts As String() = Rows(Shown(), "Number Complete", "Number Incomplete").Select(Function(l) String.Join(" ", l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))).ToArray()
        Assert.Equal({"Number Complete 1 1 2", "Number Incomplete 0 3 3"}, counts)
        Assert.Empty(captions)
    End Sub

    <Fact>
    Public Sub PrintCurrentAbstractListsItsFieldsUnderItsEditSet()
        GlobalVariables.g_iSelectedAbstract = 3
        Dim print As New PrintAbstracts()
        print.PrintCurrent()
        Dim page As String() = Shown()
        ' The footer names the edit set the display runs (the seed display's).
        Assert.Equal(Resource("ReportPrintAbstractReportFooter1") & "Hospital Reporting" & Resource("ReportPrintAbstractReportFooter2"), page(1))
        Dim fields As String() = page.Where(Function(l) l.StartsWith("3 ")).ToArray()
        Assert.NotEmpty(fields)
        Assert.All(fields, Sub(l) Assert.Contains("BROWN, ALAN", l))
        Assert.Contains(fields, Function(l) l.Contains("202400003"))
        Assert.Empty(captions)
    End Sub

    <Fact>
    Public Sub PrintAbstractsAllAndTheLimitsExcludeEachOther()
        Dim print As New PrintAbstracts()
        print.Show()
        Dim Box = Function(name As String) CType(Ctl(print, name), CheckBox)
        Box("chkAllAbstracts").Checked = True
        Assert.False(Box("chkExportonlyunexported").Checked)
        ' An abstract ID typed limits the print to it, so All is cleared.
        Ctl(print, "txtAbstractID").Text = "3"
        Assert.True(Box("chkbyAbstractID").Checked)
        Assert.False(Box("chkAllAbstracts").Checked)
        Box("chkExportonlyunexported").Checked = True
        Box("chkPrevious").Checked = True
        Assert.False(Box("chkExportonlyunexported").Checked)
        print.Close()
    End Sub

    <Fact>
    Public Sub CustomReportsAreConnectedToTheProgramsDatabases()
        Dim custom As String = Path.Combine(TestDatabases.ScriptFolder, "..", "Reports", "Custom")
        Dim report As New Stimulsoft.Report.StiReport()
        report.Load(Path.Combine(custom, "AbstractsBySite.mrt"))
        Connect(report)
        Dim db As Stimulsoft.Report.Dictionary.StiOleDbDatabase = CType(report.Dictionary.Databases(0), Stimulsoft.Report.Dictionary.StiOleDbDatabase)
        Assert.Equal(GlobalVariables.dbConnection.AbsPlus.ConnectionString, db.ConnectionString)
        Dim viewer As New ReportViewer With {.ReportFile = report}
        viewer.Show()
        Dim page As String = Ctl(viewer, "txtPage").Text
        viewer.Close()
        Assert.Equal({"C180 1", "C349 1", "C509 1", "C619 1"}, page.Split({vbCrLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("C")).Select(Function(l) String.Join(" ", l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))).ToArray())

        ' A template naming none of the program's databases gets Master added, one naming Master
        ' is pointed at this installation's.
        Dim blank As New Stimulsoft.Report.StiReport()
        Connect(blank)
        Assert.Equal(GlobalVariables.dbConnection.Master.ConnectionString, CType(blank.Dictionary.Databases.Single(), Stimulsoft.Report.Dictionary.StiOleDbDatabase).ConnectionString)
        Dim master As New Stimulsoft.Report.StiReport()
        master.Dictionary.Databases.Add(New Stimulsoft.Report.Dictionary.StiOleDbDatabase("M", "Data Source=C:\Old\Master.mdb"))
        Connect(master)
        Assert.Equal(GlobalVariables.dbConnection.Master.ConnectionString, CType(master.Dictionary.Databases.Single(), Stimulsoft.Report.Dictionary.StiOleDbDatabase).ConnectionString)
    End Sub

    <Fact>
    Public Sub CustomAuditReportReadsTheAuditDatabasePicked()
        Dim audits As String = Path.Combine(folder, "Audit")
        Directory.CreateDirectory(audits)
        IO.File.Copy(Path.Combine(folder, "Audit.mdb"), Path.Combine(audits, "TEST_REABSTRACT.mdb"))
        Run(TestDatabases.ConnectionString(audits, "TEST_REABSTRACT"), "UPDATE DisplayFields SET AuditField = 0 WHERE NAACCR_Item_No <> 400")
        GlobalVariables.objAppConfig.AuditDatabasePath = audits
        Dim screen As New RunCustomAuditReport()
        GetType(RunCustomAuditReport).GetField("sFilename", Flags).SetValue(screen, Path.Combine(TestDatabases.ScriptFolder, "..", "Reports", "Custom", "AuditedAbstracts_Audit.mrt"))
        GetType(RunCustomAuditReport).GetField("sFilename2", Flags).SetValue(screen, "AuditedAbstracts_Audit.mrt")
        screen.Show()
        Dim names As ComboBox = CType(Ctl(screen, "cboDBName"), ComboBox)
        Assert.Equal({"TEST_REABSTRACT"}, names.Items.Cast(Of String).ToArray())
        names.SelectedIndex = 0
        Invoke(screen, "btnSelect_Click")
        ' The template lists the audited items of the audit display the database holds.
        Dim items As String() = viewed.Single().Split({vbCrLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("Standard Audit")).Select(Function(l) String.Join(" ", l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))).ToArray()
        Assert.Equal({"Standard Audit Cancer Identification 400 True True"}, items)
        screen.Close()
    End Sub

End Class
