Imports AbstractPlus.InterOp

Public Class StagingTests

    Private Shared Function BreastCard(cs As CStage, ext As String) As CStage.tDatacard
        cs.InitalizeDataCard()
        Dim card As CStage.tDatacard = cs.DataCard
        card.site = "C504 ".ToCharArray()
        card.hist = "8500".ToCharArray()
        card.diagnosis_year = "2012".ToCharArray()
        card.csver_original = "020550".ToCharArray()
        card.behav = "3"c
        card.tsize = "025".ToCharArray()
        card.ext = ext.PadRight(3).ToCharArray()
        card.exteval = "3"c
        card.nodes = "000".ToCharArray()
        card.nodeseval = "3"c
        card.mets = "00".ToCharArray()
        card.metseval = "0"c
        Return card
    End Function

    Private Shared Function Text(chars As Char()) As String
        Return New String(chars).Split(Chr(0))(0).Trim()
    End Function

    <Fact>
    Public Sub CalculateDerivesAjccAndSummaryStageFromACompleteCard()
        Dim cs As New CStage()
        cs.DataCard = BreastCard(cs, "100")
        cs.ComputeCollaborativeStaging()
        Dim card As CStage.tDatacard = cs.DataCard
        Assert.Equal(0, cs.GetError())
        Assert.Equal("T2", Text(card.ajcc7_t))
        Assert.Equal("p", Text(card.ajcc7_tdescr))
        Assert.Equal("N0", Text(card.ajcc7_n))
        Assert.Equal("IIA", Text(card.ajcc7_stage))
        Assert.Equal("IIA", Text(card.ajcc))
        Assert.Equal("20", Text(card.stor_t))
        Assert.Equal("L", Text(card.ss2000))
        Assert.Equal("1", Text(card.stor_ss2000))
        Assert.Equal("", cs.SummarizeErrorCode(cs.GetError(), 7, ""))
        ' A prostate case with unilateral extraprostatic extension: AJCC 6 T3a, stored as 31.
        card = BreastCard(cs, "410")
        card.site = "C619 ".ToCharArray()
        card.hist = "8140".ToCharArray()
        cs.DataCard = card
        cs.ComputeCollaborativeStaging()
        Assert.Equal("T3a", Text(cs.DataCard.t))
        Assert.Equal("31", Text(cs.DataCard.stor_t))
    End Sub

    <Fact>
    Public Sub CalculateWithoutExtensionSetsItsErrorBitsAndSummarizesThem()
        Dim cs As New CStage()
        cs.DataCard = BreastCard(cs, "")
        cs.ComputeCollaborativeStaging()
        Dim err As Long = cs.GetError()
        Assert.NotEqual(0L, err And 2L)          ' extension, AJCC 6
        Assert.NotEqual(0L, err And 1048576L)    ' extension, AJCC 7
        Assert.NotEqual(0L, err And 128L)        ' no AJCC 6 stage group
        Assert.Equal(0L, err And 4L)             ' the nodes were fine
        Assert.Equal("N0", Text(cs.DataCard.ajcc7_n))
        Dim summary As String = cs.SummarizeErrorCode(err, 7, cs.TrimNullChars(cs.GetMessage()))
        Assert.Contains("CS Extension", summary)
        Assert.Contains("Summary Stage 2000", summary)
    End Sub

    <Fact>
    Public Sub LookupReadsTheSchemaTableWithItsNotesAndSsfDefaults()
        Dim cs As New CStage()
        Dim schema As String = "", title As String = "", subTitle As String = ""
        Dim notes As DataView = Nothing, lookup As DataView = Nothing, footnotes As DataView = Nothing
        Assert.True(cs.GetCSLookupValues("C504", "8500", 2, schema, title, subTitle, notes, lookup, footnotes, "", ""))
        Assert.Equal("Breast", schema)
        Assert.Equal("CS Extension", cs.TrimNullChars(title))
        Assert.Equal({"Code", "Description", "TNM 7 Map", "TNM 6 Map", "SS77 Map", "SS2000 Map"},
                     lookup.Table.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal("400", lookup(4)("Code"))
        Assert.Equal("T4a", lookup(4)("TNM 7 Map"))
        Assert.Equal(1, notes.Count)
        Assert.Equal(1, footnotes.Count)

        Dim iSchema As Integer
        Assert.False(cs.GetSchemaNumber("C809", "8000", "", iSchema))
        Assert.True(cs.GetSchemaNumber("C504", "8500", "", iSchema))
        Assert.Equal("", cs.GetDefaultSSFValue(iSchema, 10))     ' SSF1 (ER) has choices
        Assert.Equal("988", cs.GetDefaultSSFValue(iSchema, 12))  ' SSF3 not used by the schema
        Assert.Equal("IIA", cs.GetCSDescription(3430, "210"))
    End Sub

End Class

Public Class RecodesTests

    Private Shared Function Recode(site As String, histICDO3 As String) As String()
        Dim r As New Recodes()
        r.Site = site
        r.HistologyICDO2 = ""
        r.HistologyICDO3 = histICDO3
        r.Compute()
        Return {r.Recode, r.SubAggregateRecode, r.AggregateRecode}
    End Function

    <Fact>
    Public Sub ComputeGivesTheSeerSiteRecodeAndItsGroups()
        Assert.Equal({"26000", "26000", "26000"}, Recode("C504", "8500"))
        Assert.Equal({"21048", "21040", "21000"}, Recode("C187", "8140"))
        ' The histology decides before the site.
        Assert.Equal("33042", Recode("C187", "9680")(0))    ' lymphoma of the colon
        Assert.Equal("36010", Recode("C384", "9050")(0))    ' mesothelioma of the pleura
        Assert.Equal("25010", Recode("C445", "8720")(0))    ' melanoma of the skin
    End Sub

End Class
