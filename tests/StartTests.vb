Imports System.IO

Public Class StartTests
    <Fact>
    Public Sub FirstStartCreatesTheFilesThatTheNextStartLoads()
        Using H As New Harness
            Dim F As Form_Data = H.Start()
            ' The first start writes the settings and database files with their schemas into the
            ' working folder.
            For Each Name As String In {"wssettings.xml", "wssettings.xsd", "wsdatabase.xml", "wsdatabase.xsd"}
                Assert.True(File.Exists(Path.Combine(H.Folder, Name)), Name)
            Next
            F.Button_Add.PerformClick()
            H.Type(F.TextBox_Address, "http://example.test/")
            F.MenuItem_Save.PerformClick()
            H.WaitReady()
            ' The first form is disposed before the second start, which must read the saved site
            ' back into the address box.
            F.Dispose()
            F = H.Start()
            Assert.Equal("http://example.test/", F.TextBox_Address.Text)
            Assert.Equal(1, H.Data.Tables(0).Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ASecondCopyIsRefusedWhileOneRuns()
        Using H As New Harness
            ' A real copy of the program runs under mono in the harness folder. The database file
            ' appears once it is running.
            Dim Program As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WhereSpider.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = H.Folder})
            Try
                H.WaitFor(Function() File.Exists(Path.Combine(H.Folder, "wsdatabase.xml")))
                Assert.True(New App().PreviousInstance)
            Finally
                Program.Kill()
                Program.WaitForExit()
            End Try
            ' After the process has been killed and has exited, no previous instance is reported.
            Assert.False(New App().PreviousInstance)
        End Using
    End Sub
End Class
