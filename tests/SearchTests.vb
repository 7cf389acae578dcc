''' <summary>
''' Runs searches over four seeded links and checks the results table sorted by link. A new search
''' for *.pdf finds the three pdf links. Searching within those results with a % pattern narrows
''' them to the two on x.test. Refused expressions leave those two results in place. Remove All with
''' the * expression then deletes the found links from the links table, leaving the html page and
''' the y.test pdf.
''' </summary>
Public Class SearchTests
    Private Shared Function Results(ByVal H As Harness) As List(Of String)
        Return H.Data.Tables(3).Select("", "link ASC").Select(Function(Row) Convert.ToString(Row("link"))).ToList()
    End Function

    <Fact>
    Public Sub SearchNewGroupWithinResultsRefusedExpressionsAndRemoveAll()
        Using H As New Harness
            H.Save(H.Seed("http://x.test/a.html", "http://x.test/b.pdf", "http://x.test/c.pdf", "http://y.test/d.pdf"))
            Dim F As Form_Data = H.Start()
            H.Search("*.pdf")
            Assert.Equal({"http://x.test/b.pdf", "http://x.test/c.pdf", "http://y.test/d.pdf"}, Results(H))
            F.RadioButton_Search_Within_Results.Checked = True
            H.Search("http://x%")
            Assert.Equal({"http://x.test/b.pdf", "http://x.test/c.pdf"}, Results(H))
            For Each Refused As String In {"http://*.pdf", "x%b", "x'"}
                H.Search(Refused)
                Assert.Equal(2, Results(H).Count)
            Next
            F.TextBox_Expression.Text = "*"
            ' The button is clicked with the mouse at its centre rather than through PerformClick.
            H.Click(F.Button_Remove_All, F.Button_Remove_All.Width \ 2, F.Button_Remove_All.Height \ 2, 1)
            H.WaitReady()
            Assert.Equal({"http://x.test/a.html", "http://y.test/d.pdf"}, H.Data.Tables(1).Select("", "link ASC").Select(Function(Row) Convert.ToString(Row("link"))))
        End Using
    End Sub
End Class
