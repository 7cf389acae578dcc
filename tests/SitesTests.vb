Public Class SitesTests
    <Fact>
    Public Sub FirstSiteOfNewDatabaseCanBeEditedInTheBoxes()
        Using H As New Harness
            Dim F As Form_Data = H.Start()
            F.Button_Add.PerformClick()
            Application.DoEvents()
            Assert.Equal(0, F.DataGrid_Sites.CurrentRowIndex)
            Assert.True(F.DataGrid_Sites.GetCellBounds(0, 1).Height > 0)
            Assert.Equal("http://*", F.TextBox_LinkPatternToFollow.Text)
            H.Type(F.TextBox_Address, "example.test/")
            Assert.Equal("http://example.test/", H.Data.Tables(0).Rows(0)(1))
        End Using
    End Sub

    <Fact>
    Public Sub AnEmptyDatabaseOffersNoRowActionsAndItsGridsTakeTheFocus()
        Using H As New Harness
            Dim F As Form_Data = H.Start()
            Assert.False(F.MenuItem_Run_Search.Enabled)
            Assert.False(F.MenuItem_Remove.Enabled)
            Assert.False(F.TextBox_Address.Enabled)
            F.TabControl_Data.SelectedIndex = 3
            F.DataGrid_Links.Select()
            Application.DoEvents()
            Assert.False(F.MenuItem_Launch.Enabled)
        End Using
    End Sub
End Class
