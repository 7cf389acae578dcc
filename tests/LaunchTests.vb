Imports System.IO

Public Class LaunchTests
    <Fact>
    Public Sub LaunchHandsWebAddressesToTheOpenerAndRefusesOtherSchemes()
        Using H As New Harness
            H.Save(H.Seed("ftp://example.test/file.zip", "http://example.test/page.html"))
            Dim F As Form_Data = H.Start()
            ' Tab 3 shows the links grid. Row 1 holds the http address and row 0 the ftp one, in
            ' the order they were seeded.
            F.TabControl_Data.SelectedIndex = 3
            F.DataGrid_Links.CurrentRowIndex = 1
            F.MenuItem_Launch.PerformClick()
            Dim Log As String = Path.Combine(H.Folder, "xdg-open.log")
            ' The log is polled until it exists and holds text, because the opener may write it
            ' after PerformClick has returned.
            H.WaitFor(Function() File.Exists(Log) AndAlso File.ReadAllText(Log) <> "")
            Assert.Equal("http://example.test/page.html", File.ReadAllText(Log).Trim())
            ' Sorted by linkid, only the launched http link has moved from New to Launched.
            Assert.Equal({"New", "Launched"}, H.Data.Tables(1).Select("", "linkid ASC").Select(Function(Row) Row("status")))
            F.DataGrid_Links.CurrentRowIndex = 0
            F.MenuItem_Launch.PerformClick()
            ' The ftp address is refused with an error dialog, and its status stays New.
            Assert.Contains("Error starting application", H.Dialogs)
            Assert.Equal("New", H.Data.Tables(1).Rows(0)("status"))
        End Using
    End Sub
End Class
