Public Class SearchTests
    Private Shared Function Results(ByVal H As Harness) As List(Of String)
        Return H.Data.Tables(3).Select("", "link ASC").Select(Function(Row) Convert.ToString(Row("link"))).ToList()
    End Function

    Private Shared Sub Search(ByVal H As Harness, ByVal Expression As String)
        H.Form.TextBox_Expression.Text = Expression
        H.Form.Button_Search.PerformClick()
        H.WaitReady()
    End Sub

    <Fact>
    Public Sub SearchNewGroupWithinResultsRefusedExpressionsAndRemoveAll()
        Using H As New Harness
            Dim Db As XmlDatabase = H.Seed()
            Db.AddEmptySite()
            For Each Link As String In {"http://x.test/a.html", "http://x.test/b.pdf", "http://x.test/c.pdf", "http://y.test/d.pdf"}
                Db.AddLink(0, Link, Now, "New")
            Next
            H.Save(Db)
            Dim F As Form_Data = H.Start()
            F.TabControl_Data.SelectedIndex = 4
            Search(H, "*.pdf")
            Assert.Equal({"http://x.test/b.pdf", "http://x.test/c.pdf", "http://y.test/d.pdf"}, Results(H))
            F.RadioButton_Search_Within_Results.Checked = True
            Search(H, "http://x%")
            Assert.Equal({"http://x.test/b.pdf", "http://x.test/c.pdf"}, Results(H))
            For Each Refused As String In {"http://*.pdf", "x%b", "x'"}
                Search(H, Refused)
                Assert.Equal(2, Results(H).Count)
            Next
            F.TextBox_Expression.Text = "*"
            F.Button_Remove_All.PerformClick()
            H.WaitReady()
            Assert.Equal({"http://x.test/a.html", "http://y.test/d.pdf"}, H.Data.Tables(1).Select("", "link ASC").Select(Function(Row) Convert.ToString(Row("link"))))
        End Using
    End Sub
End Class
