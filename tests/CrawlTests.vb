Public Class CrawlTests
    ''' <summary>
    ''' index links to a, b, broken and x/skip; a links to c, c to d, skip to y. With two levels
    ''' and x/ left out of the follow pattern, d and y are never reached.
    ''' </summary>
    Private Shared Function MakeSite() As TestSite
        Dim Site As New TestSite
        Site.Add("/index.html", "<a href=""a.html"">a</a> <a href='b.html'>b</a> <a href=""broken.html"">x</a> <a href=""x/skip.html"">s</a>")
        Site.Add("/a.html", "<a href=""c.html"">c</a>")
        Site.Add("/b.html", "<p>b</p>")
        Site.Add("/c.html", "<a href=""d.html"">d</a>")
        Site.Add("/x/skip.html", "<a href=""/y.html"">y</a>")
        Return Site
    End Function

    Private Shared Function Column(ByVal Table As DataTable, ByVal Name As String) As List(Of String)
        Return Table.Select("", "link ASC").Select(Function(r) Convert.ToString(r(Name))).ToList()
    End Function

    <Fact>
    Public Sub RunSearchCrawlsToItsDepthAndStoresLinksAndErrors()
        Using Site As TestSite = MakeSite(), H As New Harness
            ' A second broken link, unquoted, text after the last tag that holds a marker, a
            ' failing at its first request, and b answering late with a's link to c, so that the
            ' row stays while the others are read and then counts c once as a duplicate.
            Site.Add("/index.html", "<a href=""a.html"">a</a> <a href='b.html'>b</a> <a href=""broken.html"">x</a> <a href=gone.html>g</a> <a href=""x/skip.html"">s</a> src=")
            Site.Add("/a.html", "<a href=""c.html"">c</a>", FailedRequest:=1)
            Site.Add("/b.html", "<a href=""c.html"">c</a>", Delay:=1500)
            H.SeedSite(Site.Root & "index.html", Site.Root & "[!x]*", "*", 2)
            Dim F As Form_Data = H.Start()
            F.MenuItem_Run_Search.PerformClick()
            Dim Row As ListViewItem = F.ListView_PageDownloads.Items(0)
            Assert.Equal(Site.Root & "index.html", Row.Text)
            Assert.Equal("2", Row.SubItems(2).Text)
            ' Once a, broken and gone are read on level 2, the row counts both failed pages.
            H.WaitFor(Function() Row.SubItems(1).Text = "2" AndAlso Row.SubItems(3).Text = "3")
            Assert.Equal("2", Row.SubItems(6).Text)
            H.WaitDownloads()
            Assert.Equal("1", Row.SubItems(7).Text)
            Dim R As String = Site.Root
            Assert.Equal({R & "a.html", R & "b.html", R & "broken.html", R & "c.html", R & "gone.html", R & "x/skip.html"}, Column(H.Data.Tables(1), "link"))
            Dim Errors As DataTable = H.Data.Tables(2)
            Assert.Equal({R & "broken.html", R & "gone.html"}, Column(Errors, "link"))
            Assert.Equal(R & "index.html", Errors.Rows(0)("page"))
            Assert.Equal(1, Errors.Rows(0)("levelstoseek"))
        End Using
    End Sub

    <Fact>
    Public Sub RunSearchFromSiteErrorCrawlsFromTheFailedPage()
        Using Site As TestSite = MakeSite(), H As New Harness
            H.SeedSite(Site.Root & "index.html", Site.Root & "[!x]*", "*", 2)
            Dim F As Form_Data = H.Start()
            F.MenuItem_Run_Search.PerformClick()
            H.WaitDownloads()
            Site.Add("/broken.html", "<a href=""mended.html"">m</a>")
            F.TabControl_Data.SelectedIndex = 1
            F.MenuItem_Run_Search.PerformClick()
            H.WaitDownloads()
            Assert.Equal(0, H.Data.Tables(2).Rows.Count)
            Assert.Contains(Site.Root & "mended.html", Column(H.Data.Tables(1), "link"))
        End Using
    End Sub

    <Fact>
    Public Sub RegularExpressionPatternsChooseWhatIsFollowedAndFound()
        Using Site As TestSite = MakeSite(), H As New Harness
            Dim Settings As New ProgramSettings(IO.Path.Combine(H.Folder, "wssettings.xml"), IO.Path.Combine(H.Folder, "wssettings.xsd"))
            Settings.Pattern = False
            Settings.CreateSettingsFiles()
            H.SeedSite(Site.Root & "index.html", "/a\.html$", "(b|c)\.html$", 2)
            Dim F As Form_Data = H.Start()
            F.MenuItem_Run_Search.PerformClick()
            H.WaitDownloads()
            Assert.Equal({Site.Root & "b.html", Site.Root & "c.html"}, Column(H.Data.Tables(1), "link"))
        End Using
    End Sub

    ''' <summary>
    ''' Starts a crawl of index, whose linked pages answer slowly, and aborts it once index is read.
    ''' </summary>
    Private Shared Function AbortedCrawl(ByVal AndUpdate As Boolean) As Object
        Using Site As TestSite = MakeSite()
            For Each Page As String In {"/a.html", "/b.html", "/x/skip.html"}
                Site.Add(Page, "<a href=""late.html"">l</a>", Delay:=1000)
            Next
            Dim Result As Object = Nothing
            Dim Progressed As Boolean
            Dim Crawl As New PageDownloader(0, 1, Site.Root & "index.html", "http://*", "*", 3, 1, 0, 0, 100, 10, "test", False)
            AddHandler Crawl.Progress, Sub(sender, e) Progressed = True
            AddHandler Crawl.Aborted, Sub(sender, e) Result = e
            AddHandler Crawl.Ready, Sub(sender, e) Result = e
            Crawl.Start()
            Dim Deadline As Date = Now.AddSeconds(20)
            Do Until Progressed OrElse Now > Deadline
                Threading.Thread.Sleep(10)
            Loop
            Crawl.AbortThreadsAndUpdate = AndUpdate
            Crawl.AbortThreads = True
            Do Until Result IsNot Nothing OrElse Now > Deadline
                Threading.Thread.Sleep(10)
            Loop
            Return Result
        End Using
    End Function

    <Fact>
    Public Sub AbortEndsTheCrawlWithAborted()
        Assert.IsType(Of PageDownloaderAbortedEventArgs)(AbortedCrawl(False))
    End Sub

    <Fact>
    Public Sub AbortAndUpdateHandsOnWhatWasFound()
        Dim Ready As PageDownloaderReadyEventArgs = Assert.IsType(Of PageDownloaderReadyEventArgs)(AbortedCrawl(True))
        Dim Found As List(Of String) = Ready.GetFoundItems.Where(Function(Link) Link IsNot Nothing).ToList()
        Assert.Contains(Found, Function(Link) Link.EndsWith("/x/skip.html"))
    End Sub
End Class
