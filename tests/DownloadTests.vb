Imports System.IO

Public Class DownloadTests
    <Fact>
    Public Sub DownloadSavesTheResultsRewritesLinksAndReportsMissingFilesToCopyAndClear()
        Using Site As New TestSite, H As New Harness
            ' An unknown charset, links quoted and not, to the root, to a failed file, to a short
            ' name and to one with a space, and text after the last tag that holds a marker.
            Site.Add("/index.html", "<html><body><a href=""doc.txt"">doc</a> <a href=doc.txt>again</a> <a href=""missing.txt"">gone</a> <a href=""/"">home</a> <a href=""n"">n</a></body></html> src=", "text/html; charset=bogus")
            ' doc.txt fails at the download's own first request, after its address and length.
            Site.Add("/doc.txt", "some text", "text/plain", FailedRequest:=3)
            Site.Add("/", "<p>home</p>")
            Site.Add("/n", "n", "text/plain")
            Site.Add("/my%20file.txt", "spaced", "text/plain")
            Dim R As String = Site.Root
            ' Seeds six links on site 0, including the site root, a missing file and a name with a
            ' space, and saves them for the search to list.
            H.Save(H.Seed(R & "doc.txt", R & "index.html", R & "missing.txt", R, R & "n", R & "my file.txt"))
            Dim F As Form_Data = H.Start()
            ' Searching "*" lists all six links, and this is what enables downloading the search
            ' results.
            H.Search("*")
            Assert.True(F.MenuItem_Download_Search_Results.Enabled)
            F.MenuItem_Download_Search_Results.PerformClick()
            Assert.Equal("Active", F.ListView_FileDownloads.Items(0).SubItems(4).Text)
            H.WaitDownloads()
            Dim Host As String = Path.Combine(H.Folder, "download0", "127.0.0.1")
            ' Each file is named after the last segment of its link plus the link's position in
            ' address order and its extension. The root sorts first (0) and is saved as
            ' default.html. "n" has no extension, so it gets none. Position 3, missing.txt,
            ' answered 404, so no file exists for it.
            Assert.Equal({"default.html.0.html", "doc.txt.1.txt", "index.html.2.html", "my file.txt.4.txt", "n.5"}, Directory.GetFileSystemEntries(Host).Select(Function(Name) Path.GetFileName(Name)).OrderBy(Function(Name) Name, StringComparer.Ordinal))
            Assert.Equal("some text", File.ReadAllText(Path.Combine(Host, "doc.txt.1.txt")))
            Dim Page As String = File.ReadAllText(Path.Combine(Host, "index.html.2.html"))
            ' Links to downloaded files are rewritten to their local names, whether quoted or not.
            ' The link to missing.txt becomes absolute, and the trailing "src=" is left unchanged.
            Assert.Equal("<html><body><a href=""doc.txt.1.txt"">doc</a> <a href=doc.txt.1.txt>again</a> <a href=""" & R & "missing.txt"">gone</a> <a href=""default.html.0.html"">home</a> <a href=""n.5"">n</a></body></html> src=", Page)
            Assert.Equal(R & "missing.txt", F.ListView_FileErrors.Items(0).Text)
            Assert.Equal(1, F.ListView_FileErrors.Items.Count)
            ' With the file errors tab shown and its row selected, Copy puts that row's link on
            ' the clipboard.
            F.TabControl_Data.SelectedIndex = 2
            F.ListView_FileErrors.Items(0).Selected = True
            F.MenuItem_Copy.PerformClick()
            Assert.Equal(R & "missing.txt", Clipboard.GetText())
            F.MenuItem_Clear_File_Errors.PerformClick()
            Assert.Equal(0, F.ListView_FileErrors.Items.Count)
        End Using
    End Sub
End Class
