''' <summary>
''' Checks that UpdateHTMLFiles rewraps existing pages in the templates currently held in userhtml,
''' keeping the converted text between the start and end markers. [VARLINK] becomes the path to the
''' site root ("" at the top, "../" in sub), and [VARDATE] becomes the Markdown's write time inside
''' date comments. A page without markers counts as failed and a non-HTML file as omitted; the
''' report lists both by their paths relative to the html folder. ReadUserTemplates returns false
''' when a template is missing, stores FAIL in that slot and still reads the others. CountOf divides
''' the length lost by removing every match by the match length: two "&lt;title&gt;" remove 14
''' characters, and 14 \ 7 = 2.
''' </summary>
Public Class TemplateTests
    Inherits ModuleTestBase

    <Fact>
    Public Sub UpdateHTMLFilesRewrapsPagesInTheCurrentTemplates()
        Dim aMd As String = WriteFile("md/a.md", "# Alpha" & vbLf & vbLf & "Some *text* for $1.")
        WriteFile("md/sub/b.md", "# Beta")
        ClosingMessages(AddressOf simpleWebModule.BatchProcess)
        Dim broken As String = WriteFile("html/broken.html", "<p>no markers</p>")
        WriteFile("html/notes.txt", "")
        simpleWebModule.userhtml(1) = "<nav>[VARLINK]</nav>"
        simpleWebModule.userhtml(4) = "<footer>Updated [VARDATE]</footer>"

        Assert.Equal({"Update HTML files"}, ClosingMessages(AddressOf simpleWebModule.UpdateHTMLFiles))

        Dim page As String = ReadFile("html/a.html")
        Assert.Equal(1, CountOf(page, "<title>"))
        Assert.Contains("<title> Alpha</title>", page)
        Assert.Contains("<body>" & vbCrLf & "<nav></nav>", page)
        Assert.DoesNotContain("<header>", page)
        Assert.Contains(simpleWebModule.startMarker & Environment.NewLine & "<h1>Alpha</h1>" & vbLf & "<p>Some <em>text</em> for $1.</p>" & vbLf & simpleWebModule.endMarker, page)
        Assert.Contains("<footer>Updated <!-- dateStart -->" & File.GetLastWriteTime(aMd).ToString() & "<!-- dateEnd --></footer>" & vbCrLf & "</body>", page)
        Assert.Contains("<nav>../</nav>", ReadFile("html/sub/b.html"))
        Assert.Equal("<p>no markers</p>", File.ReadAllText(broken))

        Dim report As String = simpleWebModule.CreateReport()
        Dim nl As String = Environment.NewLine
        Assert.Contains("FILES UPDATED Or NEWLY CREATED (2):", report)
        Assert.Contains("FILES FAILED (1):" & nl & "/broken.html" & nl, report)
        Assert.Contains("FILES OMITTED (1):" & nl & "/notes.txt", report)
    End Sub

    <Fact>
    Public Sub MissingTemplateReadsAsFail()
        File.Delete("main2.xhtml")

        Assert.False(simpleWebModule.ReadUserTemplates())
        Assert.Equal("FAIL", simpleWebModule.userhtml(3))
        Assert.Equal("<main>" & vbLf, simpleWebModule.userhtml(2))
    End Sub

    Private Shared Function CountOf(text As String, part As String) As Integer
        Return (text.Length - text.Replace(part, "").Length) \ part.Length
    End Function

End Class
