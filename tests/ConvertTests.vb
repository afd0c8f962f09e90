<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ConvertTests
    Inherits ModuleTestBase

    <Fact>
    Public Sub ConvertWrapsEachMarkdownFileInTheTemplates()
        Dim aMd As String = WriteFile("md/a.md", "# Alpha" & vbLf & vbLf & "Some *text*.")
        WriteFile("md/notes.txt", "not markdown")
        WriteFile("md/sub/b.md", "No heading here.")
        WriteFile("md/sub/deep/c.md", "## Gamma")

        ' BatchProcess ends with a single "Finished!" box; closing it lets the call return.
        Assert.Equal({"Finished!"}, ClosingMessages(AddressOf simpleWebModule.BatchProcess))

        ' A file without the .md extension gets no page.
        Assert.False(File.Exists(Path.Combine(htmlDir, "notes.html")))
        Dim page As String = ReadFile("html/a.html")
        ' Fragments are listed in the order they must appear in a.html. The footer carries the
        ' Markdown file's last write time between the date comments.
        Dim inOrder As String() = {"<title> Alpha</title>", "<meta name=""viewport""", "</head>", "<body>",
            "<header><a href=""index.html"">Home</a></header>", "<main>", simpleWebModule.startMarker,
            "<h1>Alpha</h1>", "<em>text</em>", simpleWebModule.endMarker, "</main>",
            "<footer><!-- dateStart -->" & File.GetLastWriteTime(aMd).ToString() & "<!-- dateEnd --></footer>", "</html>"}
        ' A -1 would mean a missing fragment. Ascending positions check the order without fixing
        ' the exact whitespace.
        Dim positions As List(Of Integer) = inOrder.Select(Function(part) page.IndexOf(part, StringComparison.Ordinal)).ToList()
        Assert.DoesNotContain(-1, positions)
        Assert.Equal(positions.OrderBy(Function(p) p), positions)

        Dim subPage As String = ReadFile("html/sub/b.html")
        ' b.md has no heading, so its title falls back to the file name, " b", where a.md got "
        ' Alpha" from its heading.
        Assert.Contains("<title> b</title>", subPage)
        ' The home link climbs one ../ per folder level: sub gets ../index.html and sub/deep gets
        ' ../../index.html.
        Assert.Contains("<a href=""../index.html"">", subPage)
        Assert.Contains("<a href=""../../index.html"">", ReadFile("html/sub/deep/c.html"))
    End Sub

    <Fact>
    Public Sub ConvertWithoutCreateAllRebuildsOnlyPagesOlderThanTheirMarkdown()
        WriteFile("md/a.md", "# Alpha")
        WriteFile("md/sub/b.md", "# Beta")
        ' a.html is an hour newer than its Markdown and b.html an hour older, so with createAll
        ' off only b.html is rebuilt.
        File.SetLastWriteTime(WriteFile("html/a.html", "newer"), Date.Now.AddHours(1))
        File.SetLastWriteTime(WriteFile("html/sub/b.html", "older"), Date.Now.AddHours(-1))
        Global.SimpleWeb.My.Settings.createAll = False

        ClosingMessages(AddressOf simpleWebModule.BatchProcess)

        Assert.Equal("newer", ReadFile("html/a.html"))
        Assert.Contains("<h1>Beta</h1>", ReadFile("html/sub/b.html"))
    End Sub

    <Fact>
    Public Sub ConvertWithoutMappingOmitsUpToDateFlatPagesOfSubfolderFiles()
        WriteFile("md/sub/b.md", "# Beta")
        ' With mapDirectories off, sub/b.md maps to the flat html/b.html. That page is newer, so
        ' it is kept, and no sub folder is created.
        File.SetLastWriteTime(WriteFile("html/b.html", "newer"), Date.Now.AddHours(1))
        Global.SimpleWeb.My.Settings.createAll = False
        Global.SimpleWeb.My.Settings.mapDirectories = False

        ClosingMessages(AddressOf simpleWebModule.BatchProcess)

        Assert.Equal("newer", ReadFile("html/b.html"))
        Assert.False(Directory.Exists(Path.Combine(htmlDir, "sub")))
    End Sub

    <Fact>
    Public Sub ReportCountsAndListsCreatedFailedAndOmittedFiles()
        Dim created As String = WriteFile("md/a.md", "# Alpha")
        ' Markdig refuses input nested this deeply.
        Dim failed As String = WriteFile("md/deep.md", New String(">"c, 1000))
        Dim omitted As String = WriteFile("md/notes.txt", "")

        ClosingMessages(AddressOf simpleWebModule.BatchProcess)
        Dim report As String = simpleWebModule.CreateReport()

        Dim nl As String = Environment.NewLine
        ' Each group's heading carries its count, followed by full paths, one per line.
        Assert.Contains("FILES UPDATED Or NEWLY CREATED (1):" & nl & created & nl, report)
        Assert.Contains("FILES FAILED (1):" & nl & failed & nl, report)
        Assert.Contains("FILES OMITTED (1):" & nl & omitted, report)
        Assert.False(File.Exists(Path.Combine(htmlDir, "deep.html")))
    End Sub

End Class
