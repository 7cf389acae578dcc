''' <summary>
''' Exercises the Remove command on the links, errors, search and sites tabs, then Clear Errors and
''' Save, and checks the underlying tables after each step. The database holds two sites, each with
''' links and error rows, so removing site 0 can be shown to take its own links and errors with it.
''' Column reads one table column in sorted order for comparison with the expected lists. SelectRow
''' focuses a grid and moves its current row to the first row whose cell in the given column matches
''' a value.
''' </summary>
Public Class RemoveTests
    Private Shared Function Column(ByVal Table As DataTable, ByVal Name As String) As List(Of String)
        Return Table.Select("", Name & " ASC").Select(Function(Row) Convert.ToString(Row(Name))).ToList()
    End Function

    Private Shared Sub SelectRow(ByVal Grid As DataGrid, ByVal Column As Integer, ByVal Value As String)
        ' Rows are counted through the grid's binding context, so the count matches what the grid
        ' shows. A value that no row holds throws ArgumentException carrying that value.
        For Row As Integer = 0 To Grid.BindingContext(Grid.DataSource, Grid.DataMember).Count - 1
            If Convert.ToString(Grid(Row, Column)) = Value Then Grid.Focus() : Grid.CurrentRowIndex = Row : Exit Sub
        Next
        Throw New ArgumentException(Value)
    End Sub

    <Fact>
    Public Sub RemoveSelectedItemOnEachTabAndClearSiteErrors()
        Using H As New Harness
            Dim Db As XmlDatabase = H.Seed("http://zero.test/a", "http://zero.test/b")
            ' Adds site 1. The first argument of the AddLink and AddError calls below attaches
            ' each row to a site id.
            Db.AddEmptySite()
            Db.AddLink(1, "http://one.test/a", Now, "New")
            Db.AddLink(1, "http://one.test/b", Now, "New")
            For Each Link As String In {"http://one.test/bad", "http://one.test/bad2"}
                Db.AddError(1, "http://one.test/", Link, "404", Now, "http://*", "*", 1)
            Next
            Db.AddError(0, "http://zero.test/", "http://zero.test/bad", "404", Now, "http://*", "*", 1)
            H.Save(Db)
            Dim F As Form_Data = H.Start()

            F.TabControl_Data.SelectedIndex = 3
            SelectRow(F.DataGrid_Links, 2, "http://zero.test/b")
            F.MenuItem_Remove.PerformClick()
            F.TabControl_Data.SelectedIndex = 1
            SelectRow(F.DataGrid_Errors, 3, "http://one.test/bad")
            F.MenuItem_Remove.PerformClick()
            H.Search("*one.test/b")
            ' With the search grid focused, Remove acts on the search results. The pattern matches
            ' only one.test/b, so removing it leaves that grid empty.
            F.DataGrid_Search.Focus()
            F.MenuItem_Remove.PerformClick()
            ' A key that reaches a grid left empty while it holds the focus must do nothing.
            H.PressKey(Keys.ControlKey)
            Assert.Equal({"http://one.test/a", "http://zero.test/a"}, Column(H.Data.Tables(1), "link"))
            Assert.Equal({"http://one.test/bad2", "http://zero.test/bad"}, Column(H.Data.Tables(2), "link"))

            F.TabControl_Data.SelectedIndex = 0
            SelectRow(F.DataGrid_Sites, 0, "0")
            ' Removing site 0 also removes zero.test/a and zero.test/bad, as the asserts after
            ' WaitReady show.
            F.MenuItem_Remove.PerformClick()
            H.WaitReady()
            Assert.Equal({"1"}, Column(H.Data.Tables(0), "siteid"))
            Assert.Equal({"http://one.test/a"}, Column(H.Data.Tables(1), "link"))
            Assert.Equal({"http://one.test/bad2"}, Column(H.Data.Tables(2), "link"))
            F.MenuItem_Clear_Errors.PerformClick()
            H.WaitReady()
            Assert.Empty(Column(H.Data.Tables(2), "link"))
            ' Removing the last site empties the links table and disables Remove. The saved file
            ' then holds no sites element, and Save shows no dialog.
            F.MenuItem_Remove.PerformClick()
            H.WaitReady()
            Assert.Empty(Column(H.Data.Tables(1), "link"))
            Assert.False(F.MenuItem_Remove.Enabled)
            H.PressKey(Keys.ControlKey)
            F.MenuItem_Save.PerformClick()
            H.WaitReady()
            Assert.Empty(H.Dialogs)
            Assert.DoesNotContain("<sites>", IO.File.ReadAllText(IO.Path.Combine(H.Folder, "wsdatabase.xml")))
        End Using
    End Sub
End Class
