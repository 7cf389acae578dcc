Imports System.IO

Public Class DownloadTests
    <Fact>
    Public Sub DownloadSavesTheResultsRewritesLinksAndReportsMissingFilesToCopyAndClear()
        Using Site As New TestSite, H As New Harness
            Site.Add("/index.html", "<html><body><a href=""doc.txt"">doc</a> <a href=""missing.txt"">gone</a></body></html>")
            Site.Add("/doc.txt", "some text", "text/plain")
            H.Save(H.Seed(Site.Root & "doc.txt", Site.Root & "index.html", Site.Root & "missing.txt"))
            Dim F As Form_Data = H.Start()
            H.Search("*")
            Assert.True(F.MenuItem_Download_Search_Results.Enabled)
            F.MenuItem_Download_Search_Results.PerformClick()
            Assert.Equal("Active", F.ListView_FileDownloads.Items(0).SubItems(4).Text)
            H.WaitDownloads()
            Dim Host As String = Path.Combine(H.Folder, "download0", "127.0.0.1")
            Assert.Equal({"doc.txt.0.txt", "index.html.1.html"}, Directory.GetFiles(Host).Select(Function(Name) Path.GetFileName(Name)).OrderBy(Function(Name) Name))
            Assert.Equal("some text", File.ReadAllText(Path.Combine(Host, "doc.txt.0.txt")))
            Dim Page As String = File.ReadAllText(Path.Combine(Host, "index.html.1.html"))
            Assert.Contains("href=""doc.txt.0.txt""", Page)
            Assert.Equal(Site.Root & "missing.txt", F.ListView_FileErrors.Items(0).Text)
            F.TabControl_Data.SelectedIndex = 2
            F.ListView_FileErrors.Items(0).Selected = True
            F.MenuItem_Copy.PerformClick()
            Assert.Equal(Site.Root & "missing.txt", Clipboard.GetText())
            F.MenuItem_Clear_File_Errors.PerformClick()
            Assert.Equal(0, F.ListView_FileErrors.Items.Count)
        End Using
    End Sub
End Class
