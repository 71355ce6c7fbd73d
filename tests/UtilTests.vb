Imports ObvoRia
Imports Xunit

Public Class UtilTests

    <Fact>
    Public Sub EachIntroBookmarkTakesTheDetailColumn()
        ' Looks up which column fills the IntroID3 bookmark; expected Detail.
        Assert.Equal("Detail", Util.Items("IntroID3"))
    End Sub

End Class
