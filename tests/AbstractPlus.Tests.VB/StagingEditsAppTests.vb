Imports AbstractPlus
Imports AbstractPlus.Common

''' <summary>
''' Part 001's staging and edits jobs on databases made from the shipped scripts, after the
''' program's own start (splash, globals): edits run on a saved abstract and shown by
''' DisplayEditErrors, CS calculation and lookup, TNM 7 and 2018+ staging through the program's
''' modules.
''' </summary>
Public Class StagingEditsAppTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    Private ReadOnly captions As New List(Of String)
    Private ReadOnly dismiss As Timer
    Private ReadOnly results As New Timer With {.Interval = 100}
    ''' <summary>The CS results window's AJCC, AJCC 7, SS1977 and SS2000 boxes, read as the user reads them before closing it.</summary>
    Private resultsShown As String

    ''' <summary>Starts the program on new databases, as its splash and Main do, with a user signed in.</summary>
    Public Sub New()
        dismiss = DismissMessageBoxes(captions)
        AddHandler results.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name = "CSResults" AndAlso o.Visible).ToList()
                                         resultsShown = String.Join("|", {"txtAJCC", "txtAJCC7", "txtSEER1997", "txtSEER2000"}.Select(Function(n) f.Controls.Find(n, True)(0).Text.Trim()))
                                         CType(f.Controls.Find("btnClose", True)(0), Button).PerformClick()
                                     Next
                                 End Sub
        results.Start()
        folder = TestDatabases.Create()
        Start()
    End Sub

    Private ReadOnly folder As String

    ''' <summary>The program's start on the test databases.</summary>
    Private Sub Start()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        MyConfig.Initialize(Path.Combine(folder, "MyConfig.cfg"))
        MyConfig.SetOption("AccessDatabasePath", folder)
        AppConfiguration.LoadAppConfig()
        GlobalVariables.dbConnection = Nothing
        ' The dictionary builder keeps the connections of the first start in the process.
        GetType(AbstractPlus.Common.NAACCRDictionary).GetField("dbConnection", Flags).SetValue(Nothing, New DBConnection())
        Dim splash As New Splash()
        splash.Show()
        GetType(Splash).Assembly.GetType("AbstractPlus.Main").GetMethod("InitProgramGlobals", Flags).Invoke(Nothing, Nothing)
        splash.Close()
        GlobalVariables.fieldCapitalizationInfo = GlobalVariables.objDatamanager.GetFieldCapitalization()
        GlobalVariables.g_UserInfo = New Entities.UserInformation With {.UserID = "TESTER", .Name = "Test Registrar", .Initials = "TRG"}
        captions.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        GlobalVariables.g_bAbstractChanged = False
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name = "AbstractPlusMain").ToList()
            f.Close()
        Next
        dismiss.Stop()
        results.Stop()
        GlobalVariables.dbConnection = Nothing
    End Sub

    ''' <summary>A new abstract as File > New opens it, its fields (item number, text) typed in.</summary>
    Private Shared Sub NewAbstract(ByVal ParamArray items As String())
        Run("General", "ResetFlags_Counters")
        GlobalVariables.g_iSelectedAbstract = 0
        GlobalVariables.g_bNew = True
        GlobalVariables.g_lDisplayType = 1
        Run("Abstract", "LoadAbstractPlusMain")
        For i As Integer = 0 To items.Length - 1 Step 2
            GlobalVariables.g_pnlMain.Controls.Find(items(i), True)(0).Text = items(i + 1)
        Next
    End Sub

    ''' <summary>Calls a member of one of the program's modules (Friend).</summary>
    Private Shared Function Run(ByVal moduleName As String, ByVal name As String, ByVal ParamArray args As Object()) As Object
        Return GetType(Splash).Assembly.GetType("AbstractPlus." & moduleName).GetMethods(Flags).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length).Invoke(Nothing, args)
    End Function

    ''' <summary>The texts of the labels DisplayEditErrors lists, top to bottom.</summary>
    Private Shared Function Shown(ByVal form As DisplayEditErrors) As String()
        Dim panel As Control = form.Controls.Find("pnlError", True)(0)
        Return panel.Controls.OfType(Of Label)().OrderBy(Function(l) l.Top).ThenBy(Function(l) l.Left).Select(Function(l) l.Text.Trim()).ToArray()
    End Function

    <Fact>
    Public Sub EditsOfASavedAbstractAreCountedAndShownByType()
        ' Saved, then checked as Save does: histology and behavior blank are errors, laterality
        ' blank a warning; date of diagnosis and site pass.
        NewAbstract("390", "20190315", "400", "C504")
        Assert.True(CBool(Run("Abstract", "SaveAbstracts", False)))
        Dim count As Integer = CInt(Run("Abstract", "RunEdit", False))
        Assert.Equal({"Histologic Type ICD-O-3 (NAACCR)|Error", "Behavior Code ICD-O-3 (NAACCR)|Error", "Laterality (NAACCR)|Warning"},
                     GlobalVariables.colErrors.Select(Function(e) e.EditName & "|" & e.MsgType).ToArray())
        Assert.Equal(UBound(GlobalVariables.g_sMissingCritical) + 3, count)

        Dim form As New DisplayEditErrors()
        GetType(DisplayEditErrors).GetField("sField", Flags).SetValue(form, "")
        form.Show()
        Dim texts As String() = Shown(form)
        form.Close()
        Assert.Contains("Histologic Type ICD-O-3 (NAACCR)", texts)
        Assert.Contains("Laterality (NAACCR)", texts)
        Assert.Contains("Behavior Code ICD-O-3 (NAACCR)", texts)
        Assert.Equal(2, texts.Count(Function(t) t = "Error"))
        Assert.Equal(1, texts.Count(Function(t) t = "Warning"))
    End Sub

    ''' <summary>Picks the item of the field's list whose code is value, as a user does.</summary>
    Private Shared Sub Pick(ByVal item As Integer, ByVal value As String)
        Dim box As RPCombobox.RPCombobox = CType(GlobalVariables.g_pnlMain.Controls.Find(CStr(item), True)(0), RPCombobox.RPCombobox)
        box.SelectedIndex = box.Items.Cast(Of Object)().ToList().FindIndex(Function(i) CStr(CType(i, ListItem).Value).Trim() = value)
    End Sub

    ''' <summary>Schema ID and AJCC ID as the program finds them for the case on the screen.</summary>
    Private Shared Function FoundSchema() As String
        Run("TNM9_Method", "FindSchema")
        Return GlobalVariables.g_pnlMain.Controls.Find("3800", True)(0).Text & "/" & GlobalVariables.g_pnlMain.Controls.Find("995", True)(0).Text
    End Function

    <Fact>
    Public Sub A2018CaseFindsItsSchemaAndAjccId()
        NewAbstract("390", "20190315", "400", "C504", "522", "8500")
        Pick(220, "2")
        Pick(523, "3")
        Assert.Equal("00480/48.1", FoundSchema())
        Assert.Empty(captions)
    End Sub

    <Fact>
    Public Sub SchemaDiscriminator1DecidesBetweenSchemasOfOneSite()
        ' Cardia (C160) adenocarcinoma: esophagus-GE junction or stomach by discriminator 1.
        NewAbstract("390", "20200105", "400", "C160", "522", "8140", "3926", "1")
        Pick(220, "1")
        Pick(523, "3")
        Assert.Equal("00169/16.2", FoundSchema())
        GlobalVariables.g_pnlMain.Controls.Find("3926", True)(0).Text = "2"
        Assert.Equal("00170/17.1", FoundSchema())
    End Sub

    <Fact>
    Public Sub AMissingSchemaDiscriminatorIsChosenFromItsLookup()
        NewAbstract("390", "20200105", "400", "C160", "522", "8140")
        Pick(220, "1")
        Pick(523, "3")
        ' The discriminator lookup the schema search opens; the user takes code 2 (stomach).
        Dim listed As String() = Nothing
        Dim lookup As New Timer With {.Interval = 100}
        AddHandler lookup.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name = "Discriminator").ToList()
                                        Dim grid As DataGridView = f.Controls.OfType(Of DataGridView)().First()
                                        listed = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToArray()
                                        grid.Rows(Array.IndexOf(listed, "2")).Selected = True
                                        f.GetType().GetMethod("btnOK_Click", Flags).Invoke(f, New Object() {f, EventArgs.Empty})
                                    Next
                                End Sub
        lookup.Start()
        ' The case as the Schema ID button hands it to the lookup.
        Dim schema As Object = Activator.CreateInstance(GetType(Splash).Assembly.GetType("AbstractPlus.TNM9_SchemaAJCC"))
        For Each p In {Tuple.Create("AlgorithmType", "eod"), Tuple.Create("DxYear", "2020"), Tuple.Create("Sex", "1"), Tuple.Create("Behavior", "3"),
                       Tuple.Create("PrimarySite", "C160"), Tuple.Create("Histology", "8140"), Tuple.Create("SchemaDiscriminator1", ""), Tuple.Create("SchemaDiscriminator2", "")}
            schema.GetType().GetProperty(p.Item1).SetValue(schema, p.Item2)
        Next
        Run("TNM9_Method", "ShowDistriminatorLookup", schema)
        lookup.Stop()
        Assert.Equal({"0", "1", "2", "9"}, listed)
        Assert.Equal("00170", GlobalVariables.g_pnlMain.Controls.Find("3800", True)(0).Text)
        Assert.Equal("17.1", GlobalVariables.g_pnlMain.Controls.Find("995", True)(0).Text)
        Assert.Equal("2", GlobalVariables.g_pnlMain.Controls.Find("3926", True)(0).Text)
    End Sub

    ''' <summary>The display is given the CS input fields and summary stage 2000, as Display Types adds them.</summary>
    Private Sub CsFieldsOnTheDisplay()
        FieldsOnTheDisplay(2800, 2810, 2820, 2830, 2840, 2850, 2860, 3020)
    End Sub

    ''' <summary>The display is given these fields in its Stage section, as Display Types adds them.</summary>
    Private Sub FieldsOnTheDisplay(ByVal ParamArray items As Integer())
        Using cn As OleDbConnection = GlobalVariables.dbConnection.Custom
            cn.Open()
            For Each item As Integer In items
                Dim cmd As New OleDbCommand("INSERT INTO DisplayFields (DisplayID, NAACCR_Item_No, FieldSequence, Protected, Invisible, SectionName, AuditField, AuditComments, AuditDiscrepancy) VALUES (1, ?, ?, 0, 0, 'Stage', -1, -1, -1)", cn)
                cmd.Parameters.AddWithValue("@item", item)
                cmd.Parameters.AddWithValue("@seq", item)
                cmd.ExecuteNonQuery()
            Next
        End Using
        ' The program started again on the changed display.
        Start()
    End Sub

    ''' <summary>
    ''' Clicks the button the entry screen built for the item. The tests start no MDI window, and
    ''' a hidden window's buttons ignore PerformClick, so the click is raised through the button's
    ''' own OnClick, as PerformClick raises it on a shown window.
    ''' </summary>
    Private Shared Sub Click(ByVal item As Integer)
        GetType(Button).GetMethod("OnClick", Flags).Invoke(GlobalVariables.g_pnlMain.Controls.Find("btn" & item, True)(0), {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Clicks the field's button and takes code from the dialog it opens (a CS lookup or a TNM 7
    ''' picklist); returns the codes the dialog listed.
    ''' </summary>
    Private Shared Function FromButton(ByVal item As Integer, ByVal code As String) As String()
        Dim listed As String() = Nothing
        Dim pick As New Timer With {.Interval = 100}
        AddHandler pick.Tick, Sub()
                                  For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) (o.GetType().Name = "CSLookup" OrElse o.GetType().Name = "PicklistForm") AndAlso o.Visible).ToList()
                                      Dim lookup As Boolean = f.GetType().Name = "CSLookup"
                                      Dim grid As DataGridView = If(lookup, CType(f.Controls.Find("tblCSLookup", True)(0), DataGridView), f.Controls.OfType(Of DataGridView)().First())
                                      listed = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToArray()
                                      grid.CurrentCell = grid.Rows(Array.IndexOf(listed, code)).Cells(0)
                                      If lookup Then
                                          f.GetType().GetMethod("ReturnSelection", Flags).Invoke(f, Nothing)
                                      Else
                                          f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                      End If
                                  Next
                              End Sub
        pick.Start()
        Click(item)
        pick.Stop()
        Return listed
    End Function

    ''' <summary>Columns of the saved abstract's staging table, read back through the program's connection.</summary>
    Private Shared Function Stored(ByVal columns As String) As String()
        Using cmd As New OleDbCommand("SELECT " & columns & " FROM Abstracts_4 WHERE AbsRefID = ?", GlobalVariables.objDBManager.conAbsPlus)
            cmd.Parameters.AddWithValue("@AbsRefID", GlobalVariables.g_iSelectedAbstract)
            Using r As OleDbDataReader = cmd.ExecuteReader()
                Assert.True(r.Read())
                Return Enumerable.Range(0, r.FieldCount).Select(Function(i) r(i).ToString.Trim()).ToArray()
            End Using
        End Using
    End Function

    ''' <summary>Clicks an item of the MDI window's menus (File > Save Abstract ...).</summary>
    Private Shared Sub ClickMenu(ByVal item As String)
        Dim mdi As Form = GlobalVariables.g_pnlMain.FindForm().MdiParent
        CType(mdi.GetType().GetProperty(item, Flags).GetValue(mdi), ToolStripMenuItem).PerformClick()
    End Sub

    <Fact>
    Public Sub CsCalculateDerivesTheStageOfA2010CaseFromItsCsFields()
        CsFieldsOnTheDisplay()
        NewAbstract("390", "20100315", "400", "C504", "522", "8500", "230", "055")
        Pick(220, "2")
        Pick(523, "3")
        ' The CS fields are taken from their lookups.
        For Each pair In {Tuple.Create(2800, "999"), Tuple.Create(2810, "100"), Tuple.Create(2820, "3"), Tuple.Create(2830, "000"),
                          Tuple.Create(2840, "3"), Tuple.Create(2850, "00"), Tuple.Create(2860, "0")}
            FromButton(pair.Item1, pair.Item2)
        Next

        ' The calculator button of Derived SS2000 shows the results window.
        Click(3020)
        ' The display's CS preference (2) takes summary stage 2000 only: shown as Localized and
        ' stored as its code with its flag; the AJCC parts stay blank.
        Assert.Equal(2, GlobalVariables.g_iCSCalculation)
        Assert.Equal("|||L", resultsShown)
        ClickMenu("MnuSaveAbstracts")
        Assert.Equal({"999", "100", "3", "000", "3", "00", "0", "1", "1", ""},
                     Stored("CSTumSize, CSExtension, CSTumSizeExtEval, CSLymphNodes, CSRegNodesEval, CSMetsDx, CSMetsEval, DerSS2000, DerSS2000Flag, DerAJCC6T"))
        Assert.Empty(captions)
    End Sub

    <Fact>
    Public Sub CsLookupListsTheSchemaTableOfTheFieldAndReturnsTheChosenCode()
        ' The CS inputs with SSF1, SSF2, SSF3 and SSF25 on the display; SSF4-SSF24 have no display row.
        FieldsOnTheDisplay(2800, 2810, 2820, 2830, 2840, 2850, 2860, 2879, 2880, 2890, 2900)
        NewAbstract("390", "20100315", "400", "C504", "522", "8500")
        Pick(523, "3")
        ' The lookup window the field's button opens: the breast extension table; the user takes code 400.
        Dim listed As String() = Nothing
        Dim lookup As New Timer With {.Interval = 100}
        AddHandler lookup.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name = "CSLookup").ToList()
                                        Dim grid As DataGridView = CType(f.Controls.Find("tblCSLookup", True)(0), DataGridView)
                                        listed = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToArray()
                                        grid.CurrentCell = grid.Rows(Array.IndexOf(listed, "400")).Cells(0)
                                        f.GetType().GetMethod("ReturnSelection", Flags).Invoke(f, Nothing)
                                    Next
                                End Sub
        lookup.Start()
        Run("Abstract", "btnClick", GlobalVariables.g_pnlMain.Controls.Find("btn2810", True)(0), EventArgs.Empty)
        lookup.Stop()
        Assert.Contains("100", listed)
        Assert.Equal("400", GlobalVariables.g_pnlMain.Controls.Find("2810", True)(0).Text.Trim())
        ' The first lookup filled the factors' defaults the schema gives: SSF3 on the display, SSF4 (not on it) in the buffer.
        Assert.Equal("988", GlobalVariables.g_pnlMain.Controls.Find("2900", True)(0).Text)
        Assert.Equal("988", CStr(GlobalVariables.objbuffer.Select("FieldNumber = 2910")(0)("FieldValue")))
    End Sub

    <Fact>
    Public Sub Tnm7ClinicalStagingDerivesTheStageGroupOfA2016Case()
        FieldsOnTheDisplay(940, 950, 960, 980, 3650)
        NewAbstract("390", "20160310", "400", "C504", "522", "8500", "440", "2", "230", "055", "980", "0")
        Pick(220, "2")
        Pick(523, "3")
        FromButton(950, "0")
        FromButton(960, "0")
        ' Without a T the calculator button names the missing item and derives nothing.
        Click(3650)
        Assert.Equal("TNM Fields", captions.FirstOrDefault())
        Assert.Empty(GlobalVariables.g_pnlMain.Controls.Find("3650", True)(0).Text.Trim())
        captions.Clear()

        ' cT2 cN0 cM0 of a breast case: stage group IIA, stored with the T, N and M picked.
        FromButton(940, "2")
        Click(3650)
        ClickMenu("MnuSaveAbstracts")
        Assert.Equal({"2", "0", "0", "2A"}, Stored("TNMClinT, TNMClinN, TNMClinM, NPCRDerClinStg"))
        Assert.Empty(captions)
        ' The button runs TNM 7 staging, not the CS calculation.
        Assert.Null(resultsShown)
    End Sub

    <Fact>
    Public Sub Tnm7PicklistOfAFieldListsItsSchemaTableAndReturnsTheChosenCode()
        FieldsOnTheDisplay(910, 940, 950, 960, 980, 3650)
        NewAbstract("390", "20170310", "400", "C504", "522", "8500")
        Pick(220, "2")
        Pick(523, "3")
        ' The picklist the Clinical T button opens: the breast clinical T table; the user takes T2.
        Dim listed As String() = FromButton(940, "2")
        Assert.Equal({"X", "0", "IS", "1MI", "1A", "1B", "1C", "2", "3", "4A", "4B", "4D", "88"}, listed)
        Assert.Equal("2", GlobalVariables.g_pnlMain.Controls.Find("940", True)(0).Text.Trim())
        ' The Pathologic Stage picklist lists the stage group rows by T; the row of T2 N0 gives 2A.
        FromButton(910, "2")
        Assert.Equal("2A", GlobalVariables.g_pnlMain.Controls.Find("910", True)(0).Text.Trim())
        Assert.Empty(captions)
    End Sub

    <Fact>
    Public Sub Tnm7PicklistOfAStomachCaseOpensOnceItsSsf25IsFilled()
        FieldsOnTheDisplay(940, 950, 960, 2879)
        NewAbstract("390", "20160310", "400", "C162", "522", "8140", "2879", "030")
        Pick(220, "1")
        Pick(523, "3")
        ' The stomach schema, told apart by SSF25: its Clinical T picklist, the user takes T2.
        Dim listed As String() = FromButton(940, "2")
        Assert.Equal({"X", "IS", "1A", "1B", "2", "3", "4A", "4B", "88"}, listed)
        Assert.Equal("2", GlobalVariables.g_pnlMain.Controls.Find("940", True)(0).Text.Trim())
        Assert.Empty(captions)
    End Sub

End Class
