''' <summary>
''' Drives the page and file download rows on the downloads tab through their menu items: pause and
''' resume, abort, abort and update, abort all from a right click, and closing the window while a
''' crawl runs. SlowSite and StartCrawl together give each test a live crawl, since index links to
''' two pages that answer 1.5 s late and StartCrawl returns only once those pages have been asked
''' for. Harness.Answer is set to "Yes" so that each confirmation is accepted, and its caption is
''' checked in H.Dialogs. WaitDownloads then waits for every download to end before the tables are
''' read.
''' </summary>
Public Class DownloadsMenuTests
    ''' <summary>
    ''' A site whose two linked pages answer slowly, so that a crawl of it runs for a while.
    ''' </summary>
    Private Shared Function SlowSite() As TestSite
        Dim Site As New TestSite
        Site.Add("/index.html", "<a href=""a.html"">a</a> <a href=""b.html"">b</a>")
        Site.Add("/a.html", "<a href=""c.html"">c</a>", Delay:=1500)
        Site.Add("/b.html", "<p>b</p>", Delay:=1500)
        Return Site
    End Function

    Private Shared Function StartCrawl(ByVal H As Harness, ByVal Site As TestSite) As Form_Data
        H.SeedSite(Site.Root & "index.html", "http://*", "*", 3)
        Dim F As Form_Data = H.Start()
        F.MenuItem_Run_Search.PerformClick()
        ' Tab 5 holds the download lists. The row is selected so that the row menu items act on
        ' it.
        F.TabControl_Data.SelectedIndex = 5
        F.ListView_PageDownloads.Items(0).Selected = True
        ' Waits until the first level is read and the slow pages are on their way.
        H.WaitFor(Function() F.ListView_PageDownloads.Items(0).SubItems(5).Text = "2")
        Return F
    End Function

    <Fact>
    Public Sub PauseResumeAndAbortAndUpdateStoreWhatWasFound()
        Using Site As TestSite = SlowSite(), H As New Harness
            Dim F As Form_Data = StartCrawl(H, Site)
            ' Pausing and then resuming flips the row's status column, and each change is visible
            ' straight away.
            F.MenuItemPauseResumePageDownload.PerformClick()
            Assert.Equal("Paused", F.ListView_PageDownloads.Items(0).SubItems(8).Text)
            F.MenuItemPauseResumePageDownload.PerformClick()
            Assert.Equal("Active", F.ListView_PageDownloads.Items(0).SubItems(8).Text)
            H.Answer = "Yes"
            F.MenuItem_Abort_And_Update.PerformClick()
            H.WaitDownloads()
            ' The pages on their way when the crawl stopped are kept; the next level, c, is never read.
            Assert.Equal({Site.Root & "a.html", Site.Root & "b.html", Site.Root & "c.html"}, H.Data.Tables(1).Select("", "link ASC").Select(Function(Row) Convert.ToString(Row("link"))))
            ' Abort and update stores no errors for this site.
            Assert.Equal(0, H.Data.Tables(2).Rows.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Abort all from the right-click menu of a row; once the rows are gone and a new crawl runs, a
    ''' left click below its row asks nothing.
    ''' </summary>
    <Fact>
    Public Sub AbortAllFromTheMenuThenALeftClickAsksNothing()
        Using Site As TestSite = SlowSite(), H As New Harness
            Dim F As Form_Data = StartCrawl(H, Site)
            ' A second search is started from the sites tab, which adds a second row. Its bounds
            ' are kept to aim the clicks.
            F.TabControl_Data.SelectedIndex = 0
            F.MenuItem_Run_Search.PerformClick()
            F.TabControl_Data.SelectedIndex = 5
            Dim Row As Drawing.Rectangle = F.ListView_PageDownloads.Items(1).Bounds
            H.Answer = "Yes"
            ' A right click (button 3) on the second row opens its menu. One second later, a left
            ' click 10 pixels lower and 20 to the right picks the entry just under it.
            H.Click(F.ListView_PageDownloads, 40, Row.Y + 5, 3, 60, Row.Y + 15, 1)
            H.WaitDownloads()
            F.TabControl_Data.SelectedIndex = 0
            F.MenuItem_Run_Search.PerformClick()
            F.TabControl_Data.SelectedIndex = 5
            ' After all rows are gone and a new crawl has one row, a left click well below where
            ' the second row was hits no row. H.Dialogs must therefore still hold only the earlier
            ' caption.
            H.Click(F.ListView_PageDownloads, 40, Row.Bottom + 60, 1)
            Assert.Equal({"Abort all site downloads"}, H.Dialogs)
            Assert.Equal(1, F.ListView_PageDownloads.Items.Count)
            ' Lets the new crawl finish before the harness is disposed.
            H.WaitDownloads()
        End Using
    End Sub

    <Fact>
    Public Sub AbortStoresNothing()
        Using Site As TestSite = SlowSite(), H As New Harness
            Dim F As Form_Data = StartCrawl(H, Site)
            H.Answer = "Yes"
            ' Unlike abort and update, a plain abort keeps none of the links found so far.
            F.MenuItem_Abort.PerformClick()
            H.WaitDownloads()
            Assert.Equal(0, H.Data.Tables(1).Rows.Count)
            Assert.Contains("Abort site download", H.Dialogs)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingWhileACrawlRunsOffersToAbortIt()
        Using Site As TestSite = SlowSite(), H As New Harness
            Dim F As Form_Data = StartCrawl(H, Site)
            H.Answer = "Yes"
            ' Closing mid-crawl asks to abort all downloads. Answering Yes ends the crawl, but the
            ' window itself stays open and nothing is stored.
            F.Close()
            H.WaitDownloads()
            Assert.Contains("Abort all site downloads", H.Dialogs)
            Assert.False(F.IsDisposed)
            Assert.Equal(0, H.Data.Tables(1).Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub FileDownloadsPauseResumeAndAbort()
        Using Site As New TestSite, H As New Harness
            For Each Name As String In {"a.txt", "b.txt", "c.txt"}
                ' Each file answers 500 ms late, so its download is still running when it is
                ' paused and aborted.
                Site.Add("/" & Name, Name, "text/plain", 500)
            Next
            H.Save(H.Seed(Site.Root & "a.txt", Site.Root & "b.txt", Site.Root & "c.txt"))
            Dim F As Form_Data = H.Start()
            H.Search("*")
            F.MenuItem_Download_Search_Results.PerformClick()
            F.TabControl_Data.SelectedIndex = 5
            F.ListView_FileDownloads.Items(0).Selected = True
            F.MenuItemPauseResumeFileDownload.PerformClick()
            Assert.Equal("Paused", F.ListView_FileDownloads.Items(0).SubItems(4).Text)
            F.MenuItemPauseResumeFileDownload.PerformClick()
            Assert.Equal("Active", F.ListView_FileDownloads.Items(0).SubItems(4).Text)
            H.Answer = "Yes"
            F.MenuItem_AbortFileDownload.PerformClick()
            H.WaitDownloads()
            Assert.Contains("Abort file download", H.Dialogs)
            ' Aborting while files are still pending leaves fewer than all three files on disk.
            Assert.True(IO.Directory.GetFiles(IO.Path.Combine(H.Folder, "download0", "127.0.0.1")).Length < 3)
        End Using
    End Sub
End Class
