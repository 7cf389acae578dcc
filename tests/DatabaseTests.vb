Imports System.IO

Public Class DatabaseTests
    Private Shared Function Links(ByVal H As Harness) As List(Of String)
        Return H.Data.Tables(1).Select("", "linkid ASC").Select(Function(Row) Row("linkid").ToString & " " & Row("siteid").ToString & " " & Row("link").ToString).ToList()
    End Function

    <Fact>
    Public Sub RevertDropsTheUnsavedChanges()
        Using H As New Harness
            Dim F As Form_Data = H.Start()
            ' Adding a site is an unsaved change, and that change is what enables Revert.
            F.Button_Add.PerformClick()
            Assert.True(F.MenuItem_Revert.Enabled)
            ' Any confirmation that Revert shows is answered Yes. The revert then runs as a
            ' background job, so WaitReady must pass before the sites table is checked.
            H.Answer = "Yes"
            F.MenuItem_Revert.PerformClick()
            H.WaitReady()
            Assert.Equal(0, H.Data.Tables(0).Rows.Count)
            Assert.False(F.MenuItem_Revert.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ImportGivesTheImportedSitesNewIdsAndTheirLinksAndErrorsFollow()
        Using H As New Harness
            Directory.CreateDirectory(Path.Combine(H.Folder, "other"))
            ' Builds a second database in a subfolder with sites 0 and 1, one link on each and one
            ' error on site 1, and saves it for the import to read.
            Dim Other As New XmlDatabase(Path.Combine(H.Folder, "other", "wsdatabase.xml"), Path.Combine(H.Folder, "other", "wsdatabase.xsd"))
            Other.CreateDatabaseFiles()
            Other.AddEmptySite()
            Other.AddEmptySite()
            Other.AddLink(0, "http://other.test/zero", Now, "New")
            Other.AddLink(1, "http://other.test/one", Now, "New")
            Other.AddError(1, "http://other.test/", "http://other.test/bad", "404", Now, "http://*", "*", 1)
            H.Save(Other)
            Dim Db As XmlDatabase = H.Seed("http://own.test/")
            H.Save(Db)
            Dim F As Form_Data = H.Start()
            ' Types the folder into the file name box and opens it, then the file.
            H.OnDialog = Sub(Dialog)
                             ' The file dialog's name box is found as the combo box with tab index
                             ' 1. Pressing Open with the folder in the box moves into that folder,
                             ' and pressing it again with the file name opens the file.
                             Dim Name As Control = Dialog.Controls.Cast(Of Control).First(Function(Box) TypeOf Box Is ComboBox AndAlso Box.TabIndex = 1)
                             For Each Typed As String In {Path.Combine(H.Folder, "other"), "wsdatabase.xml"}
                                 Name.Text = Typed
                                 H.Press(Dialog, "Open")
                             Next
                         End Sub
            F.MenuItem_Import_Database.PerformClick()
            H.WaitReady()
            ' The imported sites come after the own site 0, so old site 0 becomes site 1 and old
            ' site 1 becomes site 2.
            Assert.Equal({0L, 1L, 2L}, H.Data.Tables(0).Select("", "siteid ASC").Select(Function(Row) CLng(Row("siteid"))))
            ' The links follow their sites. "zero", from old site 0, is on site 1 with link id 2,
            ' and "one", from old site 1, is on site 2 with link id 1.
            Assert.Equal({"0 0 http://own.test/", "1 2 http://other.test/one", "2 1 http://other.test/zero"}, Links(H))
            ' The error recorded on old site 1 moves to site 2 along with its site.
            Assert.Equal(2L, H.Data.Tables(2).Rows(0)("siteid"))
            Assert.True(F.MenuItem_Save.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub OptimizeRenumbersTheLinksInLinkOrder()
        Using H As New Harness
            ' Seeds the links c, a and b in that order, then removes one of them. Only b and c
            ' remain in the expected result.
            Dim Db As XmlDatabase = H.Seed("http://x.test/c", "http://x.test/a", "http://x.test/b")
            Db.RemoveItemByLinkID(1, 1)
            H.Save(Db)
            Dim F As Form_Data = H.Start()
            Assert.True(F.MenuItem_Optimize_Database.Enabled)
            F.MenuItem_Optimize_Database.PerformClick()
            H.WaitReady()
            ' Optimizing renumbers by link text rather than by the old ids. b comes before c, so b
            ' is given id 0 and c is given id 1.
            Assert.Equal({"0 0 http://x.test/b", "1 0 http://x.test/c"}, Links(H))
            Assert.True(F.MenuItem_Revert.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' Under Mono a window's close box posts WM_CLOSE, which the program's message filter sees
    ''' first; the window closes only when the filter lets the message through.
    ''' </summary>
    <Fact>
    Public Sub ExitAndTheCloseBoxAskToSaveTheChanges()
        Using H As New Harness
            Dim F As Form_Data = H.Start()
            F.Button_Add.PerformClick()
            ' Cancelling the save prompt must keep the window open. DoEvents lets the Exit handler
            ' run before the check.
            H.Answer = "Cancel"
            F.MenuItem_Exit.PerformClick()
            Application.DoEvents()
            Assert.False(F.IsDisposed)
            H.Answer = "Yes"
            ' Sends the close message through the form's own message filter, as the close box
            ' would. If the filter does not take the message, the form is closed directly. Because
            ' Yes is the answer, the changes are saved first.
            If Not F._MessageFilter.PreFilterMessage(Message.Create(F.Handle, &H10, IntPtr.Zero, IntPtr.Zero)) Then F.Close()
            H.WaitFor(Function() F.IsDisposed)
            Assert.Contains("<address>http://</address>", File.ReadAllText(Path.Combine(H.Folder, "wsdatabase.xml")))
        End Using
    End Sub
End Class
