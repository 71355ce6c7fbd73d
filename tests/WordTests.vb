Imports System.IO
Imports SOLVETRA.COM.Office
Imports Xunit

Public Class WordTests

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test writes into its own fresh temp
    ''' folder.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Private Function Rtf(ByVal name As String, ByVal body As String) As String
        Dim file As String = Path.Combine(folder, name)
        ' Document.Read drops the final brace but keeps the line break before it in the body,
        ' which is why later patterns allow \s* there.
        System.IO.File.WriteAllText(file, "{\rtf1\ansi\deff0{\fonttbl{\f0 Tahoma;}}" & vbCrLf & body & vbCrLf & "}")
        Return file
    End Function

    Private Shared Function Mark(ByVal name As String) As String
        Return "{\*\bkmkstart " & name & "}{\*\bkmkend " & name & "}"
    End Function

    <Fact>
    Public Sub WrittenBookmarksGoAndTheirTextIsSaved()
        Dim word As New Word(Rtf("in.doc", "A: " & Mark("One") & "\par B: " & Mark("Two") & "\par C: " & Mark("Three") & "\par"))
        word.WriteByBookmark("One", "Hello {x}")
        word.WriteByBookmark("Two", "สวัสดี" & vbCrLf & "end")

        ' Writing replaces the span from the start mark through the end mark, so only the
        ' unwritten bookmark is still listed.
        Assert.Equal({"Three"}, word.GetBookMarksName())
        word.SaveAs(Path.Combine(folder, "out.doc"))
        word.Close()
        Dim saved As String = File.ReadAllText(Path.Combine(folder, "out.doc"))
        ' The check uses Contains rather than equality because the saved file also holds the
        ' header and the closing brace.
        Assert.Contains("A: Hello \{x\}\par B: \u3626?\u3623?\u3633?\u3626?\u3604?\u3637?\par end\par C: " & Mark("Three"), saved)
        Assert.Null(Word.Exception())
    End Sub

    <Fact>
    Public Sub MergeFilesJoinsThemInOrderAndDeletesThem()
        Dim files() As String = {Rtf("a.doc", "\pard First\par"), Rtf("b.doc", "\pard Second\par")}
        Dim word As New Word()
        word.MergeFiles(files, Path.Combine(folder, "merged.doc"))

        Dim merged As String = File.ReadAllText(Path.Combine(folder, "merged.doc"))
        Assert.Matches("First\\par\s*Second\\par", merged)
        ' The merged output holds both bodies in input order, and the input files are gone.
        Assert.False(File.Exists(files(0)) OrElse File.Exists(files(1)))

        Dim kept As String = Rtf("c.doc", "\pard Third\par")
        ' With one input missing, the merge throws and the existing input must not be deleted.
        Assert.ThrowsAny(Of Exception)(Sub() word.MergeFiles({kept, Path.Combine(folder, "missing.doc")}, Path.Combine(folder, "merged2.doc")))
        Assert.True(File.Exists(kept))

        ' The output path may also be one of the inputs.
        word.MergeFiles({kept, Rtf("d.doc", "\pard Fourth\par")}, kept)
        Assert.Matches("Third\\par\s*Fourth\\par", File.ReadAllText(kept))
    End Sub

    <Fact>
    Public Sub MergeFilesIntoABookmarkPutsTheFileThere()
        Dim word As New Word(Rtf("host.doc", "Before " & Mark("Here") & " After\par"))
        word.MergeFiles("Here", {Rtf("part.doc", "Inserted")})
        word.SaveAs(Path.Combine(folder, "host-out.doc"))

        ' The inserted body replaces both bookmark marks, and \s* covers the line break carried
        ' over from the end of part.doc's body.
        Assert.Matches("Before Inserted\s* After\\par", File.ReadAllText(Path.Combine(folder, "host-out.doc")))

        ' With no bookmark of that name, the files are expected at the end of the document, just
        ' before the closing brace.
        word.MergeFiles("Nowhere", {Rtf("p1.doc", "One"), Rtf("p2.doc", "Two")})
        word.SaveAs(Path.Combine(folder, "host-out.doc"))
        Assert.Matches("Before Inserted\s* After\\par\s*One\s*Two\s*\}$", File.ReadAllText(Path.Combine(folder, "host-out.doc")))
    End Sub

    <Fact>
    Public Sub WriteLineGoesIntoANewDocument()
        Dim word As New Word()
        word.Write("Hello ")
        word.WriteLine("world")
        word.SaveAs(Path.Combine(folder, "new.doc"))

        ' The body must follow the header's closing brace directly and end in \par and a space,
        ' which is how the range escaping writes a line break.
        Assert.Matches("^\{\\rtf1.*\}Hello world\\par \}$", File.ReadAllText(Path.Combine(folder, "new.doc")))
    End Sub

    <Fact>
    Public Sub KillLeavesAWordItDidNotStartRunning()
        ' A sleep program copied under the name WINWORD stands for a Word this code did not start,
        ' and Close must leave it running.
        Dim other As String = Path.Combine(Directory.CreateDirectory(Path.Combine(folder, "other")).FullName, "WINWORD")
        File.Copy("/bin/sleep", other)
        Dim running As Process = Process.Start(other, "30")
        ' Until the child has run its file, it does not go by the name WINWORD yet.
        Do Until Process.GetProcessesByName("WINWORD").Any(Function(p) p.Id = running.Id)
            Threading.Thread.Sleep(10)
        Loop
        Try
            Dim word As New Word()
            word.Close()
            Assert.False(running.WaitForExit(500))
        Finally
            If Not running.HasExited Then running.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ShippedTemplatesHoldTheBookmarksThatGenerateFills()
        Dim intro As New Word(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "template", "intro.doc"))
        ' The templates must list exactly these bookmarks, in document order.
        Assert.Equal(Enumerable.Range(1, 8).Select(Function(i) "IntroID" & i), intro.GetBookMarksName())
        Dim index As New Word(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "template", "index.doc"))
        Assert.Equal({"KpiIndex", "KpiName", "Target", "CdsName", "Result", "Remark"}, index.GetBookMarksName())
    End Sub

End Class
