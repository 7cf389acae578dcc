' Drives the right-click menus and the pause, resume and abort commands for the page-download and
' file-download list views, and also checks the user's link regexes and applies the proxy
' settings. A row index in either list view is used directly as an index into the matching
' downloader collection (_PageDownloader or _FileDownloader) and into its aborted and paused flag
' collections, so rows and those collections must stay aligned. The MouseUp handlers read the two
' flags of the first selected row to set each menu item's Enabled and Text before showing the
' menu, and the click handlers then act on that same row. Every handler takes Lock, then the lock
' on IsReady's type object, then the aborted lock, then the paused lock; other code taking several
' of these must take them in the same order, or two threads can deadlock. The enums below give
' menu-item and column positions, so their order must match how the menus and columns are built.
Imports System
Imports System.IO
Imports System.Threading
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Partial Public Class Form_Data
    Inherits System.Windows.Forms.Form

#Region "Enumerations"

    ''' <summary>
    ''' Values run from 0 in declared order, so Sites is 0 and Downloads is 5.
    ''' </summary>
    Private Enum Tabs
        Sites
        Errors
        FileErrors
        Links
        Search
        Downloads
    End Enum

    ''' <summary>
    ''' Values run from 0 in declared order, so Download is 0 and RemoveErrors is 3.
    ''' </summary>
    Private Enum Actions
        Download
        Launch
        Remove
        RemoveErrors
    End Enum

    ''' <summary>
    ''' Used as indices into ContextMenu_ListviewPageDownloads.MenuItems, so the order must match
    ''' the menu's items: AbortAll is item 0 and PauseResume is item 4, with EmptyItem taking slot
    ''' 3.
    ''' </summary>
    Private Enum ContextMenuPageDownloaderMenuItems
        AbortAll
        Abort
        AbortAndUpdate
        EmptyItem
        PauseResume
    End Enum
    ''' <summary>
    ''' Same role for the file menu, which has no AbortAndUpdate item, so PauseResume is item 3 here
    ''' rather than 4.
    ''' </summary>
    Private Enum ContextMenuFileDownloaderMenuItems
        AbortAll
        Abort
        EmptyItem
        PauseResume
    End Enum

#End Region

#Region "Listview handlers"
    ''' <summary>
    ''' Only asks for confirmation if the first selected site is not yet marked aborted. All locks
    ''' stay held while the modal question is open, so any other thread needing these locks waits
    ''' until the user answers.
    ''' </summary>
    Private Sub MenuItem_Abort_And_Update_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Abort_And_Update.Click
        SyncLock Lock
            SyncLock IsReady.GetType
                If ListView_PageDownloads.SelectedIndices.Count > 0 Then
                    SyncLock lockPD_Aborted
                        If PD_Aborted(ListView_PageDownloads.SelectedIndices(0)) = False AndAlso MessageBox.Show("Are you sure you want to abort the download process of the selected site and update the database?", "Abort site download and update database", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            If ListView_PageDownloads.SelectedIndices.Count > 0 Then   ' recheck because user request can last long time
                                ' The update request is set before AbortThreads so it is already
                                ' true by the time the downloader sees the abort flag.
                                _PageDownloader(ListView_PageDownloads.SelectedIndices(0)).AbortThreadsAndUpdate = True
                                _PageDownloader(ListView_PageDownloads.SelectedIndices(0)).AbortThreads = True
                                ' Marking the row aborted stops this question from being asked
                                ' again, and makes the MouseUp handler disable Abort and
                                ' AbortAndUpdate for this row.
                                PD_Aborted(ListView_PageDownloads.SelectedIndices(0)) = True
                            End If
                        End If
                    End SyncLock
                End If
            End SyncLock
        End SyncLock
    End Sub
    ''' <summary>
    ''' The path is built from the process's current directory, so it only resolves if that
    ''' directory holds the help file. Any failure, including a missing file, is shown as a message
    ''' rather than thrown.
    ''' </summary>
    Private Sub MenuItem_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Help.Click
        Try
            OpenWithDesktop(Environment.CurrentDirectory & "\" & HELP_FILE_NAME)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Cannot open help file", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Same lookup as the help item, relative to the current directory, for COPYING.txt.
    ''' </summary>
    Private Sub MenuItem_License_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_License.Click
        Try
            OpenWithDesktop(Environment.CurrentDirectory & "\COPYING.txt")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Cannot open license file", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the first selected site between paused and running, with the paused flag choosing
    ''' the direction. Example: row 2 with PD_Paused(2) = False calls PauseDownload on
    ''' _PageDownloader(2), sets its status cell to STATUS_PAUSED and the flag to True; the next
    ''' click takes the Else branch and resumes it. The aborted flag is locked but not read; MouseUp
    ''' disables this item for a row that is aborted and not paused.
    ''' </summary>
    Private Sub MenuItemPauseResumePageDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPauseResumePageDownload.Click
        SyncLock Lock
            SyncLock IsReady.GetType
                If ListView_PageDownloads.SelectedIndices.Count > 0 Then
                    SyncLock lockPD_Aborted
                        SyncLock lockPD_Paused
                            If Not PD_Paused(ListView_PageDownloads.SelectedIndices(0)) Then
                                If ListView_PageDownloads.SelectedIndices.Count > 0 Then
                                    _PageDownloader(ListView_PageDownloads.SelectedIndices(0)).PauseDownload()
                                    ' FieldPage.Status is 8, so this writes the ninth column of
                                    ' the row.
                                    ListView_PageDownloads.Items(ListView_PageDownloads.SelectedIndices(0)).SubItems(FieldPage.Status).Text = STATUS_PAUSED
                                    PD_Paused(ListView_PageDownloads.SelectedIndices(0)) = True
                                End If
                            Else
                                If ListView_PageDownloads.SelectedIndices.Count > 0 Then
                                    _PageDownloader(ListView_PageDownloads.SelectedIndices(0)).ResumeDownload()
                                    ListView_PageDownloads.Items(ListView_PageDownloads.SelectedIndices(0)).SubItems(FieldPage.Status).Text = STATUS_ACTIVE
                                    PD_Paused(ListView_PageDownloads.SelectedIndices(0)) = False
                                End If
                            End If
                        End SyncLock
                    End SyncLock
                End If
            End SyncLock
        End SyncLock
    End Sub
    ''' <summary>
    ''' File-download counterpart of the page toggle, using FD_Paused, _FileDownloader and the file
    ''' list view.
    ''' </summary>
    Private Sub MenuItemPauseResumeFileDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPauseResumeFileDownload.Click
        SyncLock Lock
            SyncLock IsReady.GetType
                If ListView_FileDownloads.SelectedIndices.Count > 0 Then
                    SyncLock lockFD_Aborted
                        SyncLock lockFD_Paused
                            If Not FD_Paused(ListView_FileDownloads.SelectedIndices(0)) Then
                                If ListView_FileDownloads.SelectedIndices.Count > 0 Then
                                    _FileDownloader(ListView_FileDownloads.SelectedIndices(0)).PauseDownload()
                                    ' FieldFile.Status is 4, the fifth column of the file row.
                                    ListView_FileDownloads.Items(ListView_FileDownloads.SelectedIndices(0)).SubItems(FieldFile.Status).Text = STATUS_PAUSED
                                    FD_Paused(ListView_FileDownloads.SelectedIndices(0)) = True
                                End If
                            Else
                                If ListView_FileDownloads.SelectedIndices.Count > 0 Then
                                    _FileDownloader(ListView_FileDownloads.SelectedIndices(0)).ResumeDownload()
                                    ListView_FileDownloads.Items(ListView_FileDownloads.SelectedIndices(0)).SubItems(FieldFile.Status).Text = STATUS_ACTIVE
                                    FD_Paused(ListView_FileDownloads.SelectedIndices(0)) = False
                                End If
                            End If
                        End SyncLock
                    End SyncLock
                End If
            End SyncLock
        End SyncLock
    End Sub
    ''' <summary>
    ''' Only a right-button release sets up and shows the menu. The four flag combinations map to:
    ''' running gives Pause with everything enabled; paused gives Resume with only Resume enabled;
    ''' aborted gives Pause with Abort, AbortAndUpdate and Pause all disabled; aborted and paused
    ''' gives Resume with only Resume enabled.
    ''' </summary>
    Private Sub ListView_PageDownloads_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView_PageDownloads.MouseUp
        If e.Button = MouseButtons.Right Then
            SyncLock Lock
                SyncLock IsReady.GetType
                    If ListView_PageDownloads.SelectedIndices.Count > 0 Then
                        ' AbortAll does not depend on the selected row's flags; it is enabled
                        ' whenever any row is selected.
                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.AbortAll).Enabled = True
                        SyncLock lockPD_Aborted
                            SyncLock lockPD_Paused
                                If PD_Aborted(ListView_PageDownloads.SelectedIndices(0)) = False AndAlso PD_Paused(ListView_PageDownloads.SelectedIndices(0)) = False Then
                                    If ListView_PageDownloads.SelectedIndices.Count > 0 Then
                                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.PauseResume).Text = PAUSE_DOWNLOAD
                                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.Abort).Enabled = True
                                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.AbortAndUpdate).Enabled = True
                                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.PauseResume).Enabled = True
                                    End If
                                ElseIf PD_Aborted(ListView_PageDownloads.SelectedIndices(0)) = False AndAlso PD_Paused(ListView_PageDownloads.SelectedIndices(0)) = True Then
                                    If ListView_PageDownloads.SelectedIndices.Count > 0 Then
                                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.PauseResume).Text = RESUME_DOWNLOAD
                                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.Abort).Enabled = False
                                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.AbortAndUpdate).Enabled = False
                                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.PauseResume).Enabled = True
                                    End If
                                ElseIf PD_Aborted(ListView_PageDownloads.SelectedIndices(0)) = True AndAlso PD_Paused(ListView_PageDownloads.SelectedIndices(0)) = False Then
                                    If ListView_PageDownloads.SelectedIndices.Count > 0 Then
                                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.PauseResume).Text = PAUSE_DOWNLOAD
                                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.Abort).Enabled = False
                                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.AbortAndUpdate).Enabled = False
                                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.PauseResume).Enabled = False
                                    End If
                                Else
                                    ' With both flags True this test always holds, since the three
                                    ' branches above cover every other case.
                                    If PD_Aborted(ListView_PageDownloads.SelectedIndices(0)) = True AndAlso PD_Paused(ListView_PageDownloads.SelectedIndices(0)) = True Then
                                        If ListView_PageDownloads.SelectedIndices.Count > 0 Then
                                            ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.PauseResume).Text = RESUME_DOWNLOAD
                                            ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.Abort).Enabled = False
                                            ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.AbortAndUpdate).Enabled = False
                                            ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.PauseResume).Enabled = True
                                        End If
                                    End If
                                End If
                            End SyncLock
                        End SyncLock
                    Else
                        ' With no selection, every item that acts on a row is disabled, and so is
                        ' AbortAll, so the menu still appears but offers nothing.
                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.Abort).Enabled = False
                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.AbortAll).Enabled = False
                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.AbortAndUpdate).Enabled = False
                        ContextMenu_ListviewPageDownloads.MenuItems(ContextMenuPageDownloaderMenuItems.PauseResume).Enabled = False
                    End If
                End SyncLock
            End SyncLock
            ' The mouse coordinates are relative to the list view's client area, which is what
            ' Show expects when given the list view as its control, so the menu opens at the
            ' cursor.
            Dim p As New Point
            p.X = e.X
            p.Y = e.Y
            ' The menu is shown after all locks are released, so the locks are not held while it
            ' stays open.
            ContextMenu_ListviewPageDownloads.Show(Me.ListView_PageDownloads, p)
        End If
    End Sub
    ''' <summary>
    ''' File-download counterpart of the page menu setup, with the same four flag cases but no
    ''' AbortAndUpdate item.
    ''' </summary>
    Private Sub ListView_FileDownloads_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView_FileDownloads.MouseUp
        If e.Button = MouseButtons.Right Then
            SyncLock Lock
                SyncLock IsReady.GetType
                    If ListView_FileDownloads.SelectedIndices.Count > 0 Then
                        ' As for pages, AbortAll is enabled for any selection, whatever the row's
                        ' flags.
                        ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.AbortAll).Enabled = True
                        SyncLock lockFD_Aborted
                            SyncLock lockFD_Paused
                                If FD_Aborted(ListView_FileDownloads.SelectedIndices(0)) = False AndAlso FD_Paused(ListView_FileDownloads.SelectedIndices(0)) = False Then
                                    If ListView_FileDownloads.SelectedIndices.Count > 0 Then
                                        ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.PauseResume).Text = PAUSE_DOWNLOAD
                                        ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.Abort).Enabled = True
                                        ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.PauseResume).Enabled = True
                                    End If
                                ElseIf FD_Aborted(ListView_FileDownloads.SelectedIndices(0)) = False AndAlso FD_Paused(ListView_FileDownloads.SelectedIndices(0)) = True Then
                                    If ListView_FileDownloads.SelectedIndices.Count > 0 Then
                                        ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.PauseResume).Text = RESUME_DOWNLOAD
                                        ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.Abort).Enabled = False
                                        ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.PauseResume).Enabled = True
                                    End If
                                ElseIf FD_Aborted(ListView_FileDownloads.SelectedIndices(0)) = True AndAlso FD_Paused(ListView_FileDownloads.SelectedIndices(0)) = False Then
                                    ' Aborted and not paused: both Abort and Pause are turned off
                                    ' for this row.
                                    If ListView_FileDownloads.SelectedIndices.Count > 0 Then
                                        ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.PauseResume).Text = PAUSE_DOWNLOAD
                                        ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.Abort).Enabled = False
                                        ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.PauseResume).Enabled = False
                                    End If
                                Else
                                    If FD_Aborted(ListView_FileDownloads.SelectedIndices(0)) = True AndAlso FD_Paused(ListView_FileDownloads.SelectedIndices(0)) = True Then
                                        If ListView_FileDownloads.SelectedIndices.Count > 0 Then
                                            ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.PauseResume).Text = RESUME_DOWNLOAD
                                            ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.Abort).Enabled = False
                                            ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.PauseResume).Enabled = True
                                        End If
                                    End If
                                End If
                            End SyncLock
                        End SyncLock
                    Else
                        ' No row selected: all items are disabled, including AbortAll.
                        ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.Abort).Enabled = False
                        ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.AbortAll).Enabled = False
                        ContextMenu_ListviewFileDownloads.MenuItems(ContextMenuFileDownloaderMenuItems.PauseResume).Enabled = False
                    End If
                End SyncLock
            End SyncLock
            Dim p As New Point
            p.X = e.X
            p.Y = e.Y
            ' Shown only after the locks are released, with coordinates relative to the file list
            ' view.
            ContextMenu_ListviewFileDownloads.Show(Me.ListView_FileDownloads, p)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Validates both pattern boxes by constructing a Regex from each, with the same Singleline and
    ''' IgnoreCase options, and then discarding it. It returns False at the first pattern that fails
    ''' to parse, after naming that pattern in a message, so the second pattern is not checked when
    ''' the first is bad. An empty box is a valid pattern and passes.
    ''' </summary>
    Private Function CheckPatternRegexes() As Boolean
        Try
            Dim runtimeFollow As New Regex(TextBox_LinkPatternToFollow.Text, (RegexOptions.Singleline Or RegexOptions.IgnoreCase))
        Catch ex As ArgumentException
            MessageBox.Show("Invalid regular expression: " & TextBox_LinkPatternToFollow.Text, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        Try
            ' Only ArgumentException, which Regex raises for a bad pattern, is treated as invalid
            ' input; any other exception propagates to the caller.
            Dim runtimeFind As New Regex(TextBox_LinkPatternToFind.Text, (RegexOptions.Singleline Or RegexOptions.IgnoreCase))
        Catch ex As ArgumentException
            MessageBox.Show("Invalid regular expression: " & TextBox_LinkPatternToFind.Text, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Picks a ProxySettings overload from the stored settings. An empty Proxy clears the proxy. If
    ''' either Username or Password is empty, only the URI is used and Domain is ignored. If both
    ''' are set, Domain decides between the credentials overload and the domain overload. Example:
    ''' Username "u", Password "", Domain "d" takes the first branch and sends no credentials.
    ''' </summary>
    Private Sub SetGlobalHTTPProxySettings()
        Dim uri As Uri
        Try
            If (_ProgramSettings.Proxy <> "") Then
                ' A malformed proxy string makes this throw UriFormatException, which is caught
                ' below before any proxy call runs, so the previous proxy setting remains in
                ' effect.
                uri = New Uri(_ProgramSettings.Proxy)
                If (_ProgramSettings.Password = "" OrElse _ProgramSettings.Username = "") Then
                    ProxySettings.SetProxy(uri)
                ElseIf ((_ProgramSettings.Password <> "" AndAlso _ProgramSettings.Username <> "") AndAlso (_ProgramSettings.Domain = "")) Then
                    ProxySettings.SetProxy(uri, _ProgramSettings.Username, _ProgramSettings.Password)
                Else
                    ProxySettings.SetProxy(uri, _ProgramSettings.Username, _ProgramSettings.Password, _ProgramSettings.Domain)
                End If
            Else
                ' Called when no proxy text is stored.
                ProxySettings.SetEmptyProxy()
            End If
        Catch ex As System.Security.SecurityException
            ' Any failure is reported in a message box and not rethrown, so the caller continues
            ' whether or not the proxy was applied.
            MessageBox.Show("You don't have permissions to set a proxy", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As UriFormatException
            MessageBox.Show("Invalid proxy uri.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            ' The exception's type name is added directly after its message, with no separator, to
            ' help tell apart unexpected failures.
            MessageBox.Show(("Proxy error: " & ex.Message & ex.GetType.ToString), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Column indices into a file-download row's SubItems, from 0 in declared order, so Status is
    ''' 4. The order must match the column order of ListView_FileDownloads.
    ''' </summary>
    Private Enum FieldFile
        File
        CurrentFile
        TotalFiles
        Errors
        Status
    End Enum

    ''' <summary>
    ''' Column indices into a page-download row's SubItems, from 0, so Site is 0 and Status is 8.
    ''' The order must match the column order of ListView_PageDownloads.
    ''' </summary>
    Private Enum FieldPage
        Site
        CurrentLevel
        TotalLevels
        CurrentPage
        TotalPages
        Found
        Errors
        HitCount
        Status
    End Enum

#Region "Delegates"

    ''' <summary>
    ''' Each delegate matches the sender-and-args shape of one event handler. They are grouped by
    ''' argument type: XmlDatabaseUpdater, FileDownloader and PageDownloader event args, then
    ''' XmlDatabase events.
    ''' </summary>
    Private Delegate Sub DU_ReadyEvent(ByVal sender As Object, ByVal e As XmlDatabaseUpdaterReadyEventArgs)
    Private Delegate Sub FD_AbortedEvent(ByVal sender As Object, ByVal e As FileDownloaderAbortedEventArgs)
    Private Delegate Sub FD_ErrorEvent(ByVal sender As Object, ByVal e As FileDownloaderErrorEventArgs)
    Private Delegate Sub FD_ProgressEvent(ByVal sender As Object, ByVal e As FileDownloaderProgressEventArgs)
    Private Delegate Sub FD_ReadyEvent(ByVal sender As Object, ByVal e As FileDownloaderReadyEventArgs)
    Private Delegate Sub PD_AbortedEvent(ByVal sender As Object, ByVal e As PageDownloaderAbortedEventArgs)
    Private Delegate Sub PD_ErrorEvent(ByVal sender As Object, ByVal e As PageDownloaderErrorEventArgs)
    Private Delegate Sub PD_FoundEvent(ByVal sender As Object, ByVal e As PageDownloaderFoundEventArgs)
    Private Delegate Sub PD_ProgressEvent(ByVal sender As Object, ByVal e As PageDownloaderProgressEventArgs)
    Private Delegate Sub PD_ReadyEvent(ByVal sender As Object, ByVal e As PageDownloaderReadyEventArgs)
    ''' <summary>
    ''' The XMLDB delegates taking plain System.EventArgs carry no event data; only the two error
    ''' delegates receive XmlDatabaseErrorEventArgs.
    ''' </summary>
    Private Delegate Sub XMLDB_DatabaseImportDoneEvent(ByVal sender As Object, ByVal e As System.EventArgs)
    Private Delegate Sub XMLDB_DatabaseImportErrorEvent(ByVal sender As Object, ByVal e As XmlDatabaseErrorEventArgs)
    Private Delegate Sub XMLDB_ErrorEvent(ByVal sender As Object, ByVal e As XmlDatabaseErrorEventArgs)
    Private Delegate Sub XMLDB_LoadedEvent(ByVal sender As Object, ByVal e As System.EventArgs)
    Private Delegate Sub XMLDB_OptimizeDoneEvent(ByVal sender As Object, ByVal e As System.EventArgs)
    Private Delegate Sub XMLDB_RemoveAllDoneEvent(ByVal sender As Object, ByVal e As System.EventArgs)
    Private Delegate Sub XMLDB_RemoveSiteErrorsDoneEvent(ByVal sender As Object, ByVal e As System.EventArgs)
    Private Delegate Sub XMLDB_RemovedEvent(ByVal sender As Object, ByVal e As System.EventArgs)
    Private Delegate Sub XMLDB_RevertedEvent(ByVal sender As Object, ByVal e As System.EventArgs)
    Private Delegate Sub XMLDB_SavedEvent(ByVal sender As Object, ByVal e As System.EventArgs)
    Private Delegate Sub XMLDB_SearchDoneEvent(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region " Made by VS Designer "

#End Region 'Made by VS Designer

End Class
