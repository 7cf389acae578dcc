Public Class SitesTests
    <Fact>
    Public Sub FirstSiteOfNewDatabaseCanBeEditedInTheBoxes()
        Using H As New Harness
            Dim F As Form_Data = H.Start()
            F.Button_Add.PerformClick()
            Application.DoEvents()
            Assert.Equal(0, F.DataGrid_Sites.CurrentRowIndex)
            ' A positive cell height shows that the new row is laid out in the grid and not only
            ' selected.
            Assert.True(F.DataGrid_Sites.GetCellBounds(0, 1).Height > 0)
            Assert.Equal("http://*", F.TextBox_LinkPatternToFollow.Text)
            H.Type(F.TextBox_Address, "example.test/")
            Assert.Equal("http://example.test/", H.Data.Tables(0).Rows(0)(1))
            H.Type(F.TextBox_Address, "https://example.test/")
            Assert.Equal("https://example.test/", H.Data.Tables(0).Rows(0)(1))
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
            ' DoEvents lets the focus change be handled before the Launch item is checked.
            Application.DoEvents()
            Assert.False(F.MenuItem_Launch.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PatternBoxesRefillEmptyPatternsAndRefuseABadRegularExpression()
        Using H As New Harness
            Dim F As Form_Data = H.Start()
            F.Button_Add.PerformClick()
            H.Type(F.TextBox_LinkPatternToFollow, "")
            H.Type(F.TextBox_LinkPatternToFind, "")
            Assert.Equal({"http://*", "*"}, {F.TextBox_LinkPatternToFollow.Text, F.TextBox_LinkPatternToFind.Text})
            H.OnDialog = Sub(Dialog)
                             ' Pattern is turned off and OK pressed. Any other dialog is answered
                             ' with its default button.
                             If TypeOf Dialog Is Form_Options Then CType(Dialog, Form_Options).Pattern = False : H.Press(Dialog, "OK") Else H.Press(Dialog)
                         End Sub
            F.MenuItem_Options.PerformClick()
            H.Type(F.TextBox_LinkPatternToFind, "")
            Assert.Equal(".*", F.TextBox_LinkPatternToFind.Text)
            H.Type(F.TextBox_LinkPatternToFind, "([a-")
            Assert.Equal(".*", F.TextBox_LinkPatternToFind.Text)
            Assert.Contains("Error", H.Dialogs)
        End Using
    End Sub
End Class
