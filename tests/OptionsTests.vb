Imports System.IO

Public Class OptionsTests
    ''' <summary>
    ''' Opens Tools > Options, lets Edit change the dialog, and ends it with the named button.
    ''' Other dialogs that follow are answered with OK.
    ''' </summary>
    Private Shared Sub RunOptions(ByVal H As Harness, ByVal Edit As Action(Of Form_Options), ByVal ButtonText As String)
        ' The handler is set before the menu click so that it is in place when the modal Options
        ' dialog and any later message boxes open. Edit runs before the button is pressed, so its
        ' changes are part of what OK keeps or Cancel throws away.
        H.OnDialog = Sub(Dialog)
                         If TypeOf Dialog Is Form_Options Then
                             Edit(CType(Dialog, Form_Options))
                             H.Press(Dialog, ButtonText)
                         Else
                             H.Press(Dialog)
                         End If
                     End Sub
        H.Form.MenuItem_Options.PerformClick()
    End Sub

    ''' <summary>
    ''' A fresh ProgramSettings reads the files in the harness folder, so the assertions check what
    ''' was written to disk, not what the dialog still holds.
    ''' </summary>
    Private Shared Function SavedSettings(ByVal H As Harness) As ProgramSettings
        Dim Settings As New ProgramSettings(Path.Combine(H.Folder, "wssettings.xml"), Path.Combine(H.Folder, "wssettings.xsd"))
        Settings.Load()
        Return Settings
    End Function

    <Fact>
    Public Sub OkStoresTheSettingsForTheNextStart()
        Using H As New Harness
            H.Start()
            Dim Shown As Integer
            RunOptions(H, Sub(Options)
                              ' The value shown before any edit is kept, so the test can check
                              ' that the dialog opens with the default of 10 threads.
                              Shown = Options.NumberOfThreads
                              Options.NumberOfThreads = 3
                              Options.RetryCount = 0
                              Options.MaximumFileSize = 2048
                              Options.Timeout = 20
                              Options.UserAgent = "Spider test"
                              Options.Username = "user"
                              Options.Pattern = False
                              ' Typed into a box that holds 0, and past the top of another box.
                              Options.NumericUpDown_MinimumFileSize.Select()
                              ' The box is selected and its Text set as typed input would be, so
                              ' the saved MinimumFileSize of 5 shows that typed text is taken in
                              ' when OK is pressed.
                              Options.NumericUpDown_MinimumFileSize.Text = "5"
                              Options.NumericUpDown_Timeout.Select()
                              ' 900 is past the top of the Timeout box, so the saved timeout is
                              ' 600, as asserted below.
                              Options.NumericUpDown_Timeout.Text = "900"
                          End Sub, "OK")
            Assert.Equal(10, Shown)
            Dim Settings As ProgramSettings = SavedSettings(H)
            Assert.Equal(3, Settings.NumberOfThreads)
            Assert.Equal(0, Settings.RetryCount)
            Assert.Equal(5, Settings.MinimumFileSize)
            Assert.Equal(2048, Settings.MaximumFileSize)
            Assert.Equal(600, Settings.Timeout)
            Assert.Equal("Spider test", Settings.UserAgent)
            Assert.Equal("user", Settings.Username)
            Assert.False(Settings.Pattern)
        End Using
    End Sub

    <Fact>
    Public Sub CancelLeavesTheSettingsAsTheyWere()
        Using H As New Harness
            H.Start()
            Dim Before As String = File.ReadAllText(Path.Combine(H.Folder, "wssettings.xml"))
            ' Cancel must leave the settings file exactly as it was, even though the thread count
            ' was changed in the dialog.
            RunOptions(H, Sub(Options) Options.NumberOfThreads = 3, "Cancel")
            Assert.Equal(Before, File.ReadAllText(Path.Combine(H.Folder, "wssettings.xml")))
        End Using
    End Sub

    <Fact>
    Public Sub AnInvalidProxyIsReportedAndTheProgramGoesOn()
        Using H As New Harness
            H.Start()
            ' The text that cannot be used as a proxy is still saved. An error dialog appears and
            ' RunOptions answers it with OK, and the Tools menu stays enabled afterward.
            RunOptions(H, Sub(Options) Options.Proxy = "no proxy here", "OK")
            Assert.Contains("Error", H.Dialogs)
            Assert.Equal("no proxy here", SavedSettings(H).Proxy)
            Assert.True(H.Form.MenuItem_Tools.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FirstStartWritesTheDefaultsAndLoadClampsOutOfRangeValues()
        Using H As New Harness
            H.Start()
            Dim Settings As ProgramSettings = SavedSettings(H)
            ' A first start writes 10 threads, 10 retries, a minimum of 0, a maximum of 100 and a
            ' timeout of 180.
            Assert.Equal({10, 10, 0, 100, 180}, {Settings.NumberOfThreads, Settings.RetryCount, Settings.MinimumFileSize, Settings.MaximumFileSize, Settings.Timeout})
            Assert.True(Settings.Pattern)
            Assert.StartsWith("Mozilla/", Settings.UserAgent)
            ' These values lie above the allowed ranges. After a reload the test expects 50
            ' threads to come back as 20, 500 retries as 100, and a 900 timeout as 60, not the 600
            ' that the dialog box allowed.
            Settings.NumberOfThreads = 50 : Settings.RetryCount = 500 : Settings.Timeout = 900
            Settings.Save()
            Settings = SavedSettings(H)
            Assert.Equal({20, 100, 60}, {Settings.NumberOfThreads, Settings.RetryCount, Settings.Timeout})
            ' Zero lies below the lower bounds, so after a reload threads come back as 1 and the
            ' timeout as 60.
            Settings.NumberOfThreads = 0 : Settings.Timeout = 0
            Settings.Save()
            Settings = SavedSettings(H)
            Assert.Equal({1, 60}, {Settings.NumberOfThreads, Settings.Timeout})
        End Using
    End Sub
End Class
