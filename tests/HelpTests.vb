Imports System.IO

Public Class HelpTests
    <Fact>
    Public Sub AutofitWidensTheColumnsToTheirText()
        Using H As New Harness
            ' The link is over 80 characters long, which is wider than the column's starting
            ' width.
            H.Save(H.Seed("http://example.test/" & New String("x"c, 80) & ".html"))
            Dim F As Form_Data = H.Start()
            F.TabControl_Data.SelectedIndex = 3
            Application.DoEvents()
            ' Column 2 of the links grid starts 120 pixels wide. After Autofit it must grow past
            ' 300 pixels to fit the long link.
            Assert.Equal(120, F.DataGrid_Links.TableStyles(0).GridColumnStyles(2).Width)
            F.MenuItem_Autofit_Columns.PerformClick()
            Assert.True(F.DataGrid_Links.TableStyles(0).GridColumnStyles(2).Width > 300)
        End Using
    End Sub

    <Fact>
    Public Sub HelpAndLicenseGoToTheDesktopAndAboutOpens()
        Using H As New Harness
            ' Empty help and license files are created so that those menu items have a file to
            ' open.
            File.WriteAllText(Path.Combine(H.Folder, "help.chm"), "")
            File.WriteAllText(Path.Combine(H.Folder, "COPYING.txt"), "")
            Dim F As Form_Data = H.Start()
            F.MenuItem_Help.PerformClick()
            F.MenuItem_License.PerformClick()
            ' The About box is closed rather than answered with a button.
            H.OnDialog = Sub(Dialog) Dialog.Close()
            F.MenuItem_About.PerformClick()
            Dim Log As String = Path.Combine(H.Folder, "xdg-open.log")
            ' Waits until the log in the working folder holds one line for each of the two opened
            ' files.
            H.WaitFor(Function() File.Exists(Log) AndAlso File.ReadAllLines(Log).Length = 2)
            ' The two openers run at once, so either may write its line first.
            Assert.Equal({Path.Combine(H.Folder, "COPYING.txt"), Path.Combine(H.Folder, "help.chm")}, File.ReadAllLines(Log).OrderBy(Function(Opened) Opened, StringComparer.Ordinal))
            ' Each logged line must be the path of a file that exists.
            Assert.All(File.ReadAllLines(Log), Sub(Opened) Assert.True(File.Exists(Opened)))
            Assert.Contains("About Where Spider", H.Dialogs)
        End Using
    End Sub
End Class
