Imports System.Data
Imports System.IO
Imports ObvoRia
Imports Xunit

Public Class DBUtilTests

    ''' <summary>
    ''' Wraps the given XML in a SolraRo root element, writes it to a new temp file and returns the
    ''' path for GetDataSetFromXML.
    ''' </summary>
    Private Shared Function Che(ByVal content As String) As String
        Dim file As String = Path.GetTempFileName()
        System.IO.File.WriteAllText(file, "<SolraRo>" & content & "</SolraRo>")
        Return file
    End Function

    ''' <summary>
    ''' Builds an INTRO section with one Intro row whose Name is always N, so tests vary only the ID
    ''' and the detail.
    ''' </summary>
    Private Shared Function Intro(ByVal id As String, ByVal detail As String) As String
        Return "<INTRO><Intro><IntroID>" & id & "</IntroID><Name>N</Name><Detail>" & detail & "</Detail></Intro></INTRO>"
    End Function

    <Fact>
    Public Sub LoadsEachSectionIntoItsDataset()
        Dim fullPaper As String = "<FULLPAPER>" &
            "<Objectives><Objective><KpiIndex>1.1</KpiIndex><KpiName>K</KpiName></Objective></Objectives>" &
            "<Criteria><Cds><KpiIndex>1.1</KpiIndex><IndexID>1</IndexID><CdsName>C1</CdsName></Cds><Cds><KpiIndex>1.1</KpiIndex><IndexID>2</IndexID><CdsName>C2</CdsName></Cds></Criteria>" &
            "<Results></Results>" &
            "<Notes><Note><Remark>R</Remark></Note></Notes></FULLPAPER>"
        ' One file carries INTRO, FULLPAPER and CAT2 sections. Objectives are expected in
        ' Objective, and Criteria, Results and Notes become tables 0, 1 and 2 of Index, in that
        ' order.
        Dim mappings As List(Of ObjectMapping) = DBUtil.GetDataSetFromXML(Che(Intro("1", "D") & fullPaper & "<CAT2><Rows><Row><V>c2</V></Row></Rows></CAT2>"))

        Dim mapping As ObjectMapping = Assert.Single(mappings)
        Assert.Equal("1.1", mapping.Objective.Tables(0).Rows(0)("KpiIndex"))
        Assert.Equal(3, mapping.Index.Tables.Count)
        Assert.Equal("C2", mapping.Index.Tables(0).Rows(1)("CdsName"))
        Assert.Equal(0, mapping.Index.Tables(1).Rows.Count)
        Assert.Equal("R", mapping.Index.Tables(2).Rows(0)("Remark"))
        ' The intro and CAT2 data are read from shared DBUtil members that the same load fills,
        ' not from the returned list.
        Assert.Equal("D", DBUtil.IntroDataSet.Item(0).Tables(0).Rows(0)("Detail"))
        Assert.Equal("c2", DBUtil.Cat2content.Cat2Data.Tables(0).Rows(0)("V"))

        ' A root with no content must fail with an outer message that wraps the inner one.
        Dim ex As Exception = Assert.Throws(Of Exception)(Function() DBUtil.GetDataSetFromXML(Che("")))
        Assert.Equal("Exception to DataSet From SolraRo Schema", ex.Message)
        Assert.Equal("SolraRo Schema must has value", ex.InnerException.Message)
    End Sub

    <Fact>
    Public Sub EachLoadKeepsOnlyItsOwnIntro()
        ' Both loads use the shared IntroDataSet, so the second load must replace the first one's
        ' intro row rather than add to it.
        DBUtil.GetDataSetFromXML(Che(Intro("1", "first file")))
        DBUtil.GetDataSetFromXML(Che(Intro("1", "second file")))

        Assert.Equal("second file", DBUtil.IntroDataSet.Item(0).Tables(0).Rows(0)("Detail"))
    End Sub

    <Fact>
    Public Sub AnIntroRowWithAnEmptyIdIsLogged()
        DBUtil.GetDataSetFromXML(Che(Intro("", "D")))
        Dim row As DataRow = DBUtil.IntroDataSet.Item(0).Tables(0).Rows(0)

        ' An empty IntroID still yields a log item, with an empty first sub-item.
        Dim item As Windows.Forms.ListViewItem = Logging.Log(row("IntroID"), row("Name"), "pass")
        Assert.Equal({"", "N", "pass"}, item.SubItems.Cast(Of Windows.Forms.ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
    End Sub

End Class
