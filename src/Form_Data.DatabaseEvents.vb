Imports System.IO
Imports System.Threading

Partial Public Class Form_Data
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only absolute http and https addresses are opened. Anything else, such as a relative path or
    ''' another scheme, throws ArgumentException, which every caller shows in a message box.
    ''' </summary>
    Private Shared Sub StartUrl(ByVal Url As String)
        Dim Target As Uri = Nothing
        If Not Uri.TryCreate(Url, UriKind.Absolute, Target) OrElse (Target.Scheme <> Uri.UriSchemeHttp AndAlso Target.Scheme <> Uri.UriSchemeHttps) Then
            Throw New ArgumentException("Only web addresses can be opened: " & Url)
        End If
        OpenWithDesktop(Target.AbsoluteUri)
    End Sub

    ''' <summary>
    ''' Takes one of Actions on the grid of the selected tab: sites, errors, links or search. Not
    ''' every action exists on every tab.
    ''' Nothing happens while DatabaseEdit is True.
    ''' </summary>
    Private Sub DoMenuAction(ByVal Action As Integer)
        ' Takes Lock first and then Me. Any other code that holds both must take them in the same
        ' order, or the two paths can deadlock.
        SyncLock Me.Lock
            SyncLock Me
                If Me.DatabaseEdit = False Then
                    Select Case Me.TabControl_Data.SelectedIndex
                        Case Tabs.Sites
                            Select Case Action
                                Case Actions.Download
                                    ' Sites grid columns: 0 site ID, 1 URL, 2 and 3 link patterns,
                                    ' 4 levels.
                                    Dim SiteID As Long = Convert.ToInt64(Me.DataGrid_Sites(Me.DataGrid_Sites.CurrentRowIndex, 0))
                                    Dim SiteURL As String = Convert.ToString(Me.DataGrid_Sites(Me.DataGrid_Sites.CurrentRowIndex, 1))
                                    Dim SiteLinkPatternToFollow As String = Convert.ToString(Me.DataGrid_Sites(Me.DataGrid_Sites.CurrentRowIndex, 2))
                                    Dim SiteLinkPatternToFind As String = Convert.ToString(Me.DataGrid_Sites(Me.DataGrid_Sites.CurrentRowIndex, 3))
                                    Dim SiteLevels As Integer = Convert.ToInt32(Me.DataGrid_Sites(Me.DataGrid_Sites.CurrentRowIndex, 4))
                                    ' With Pattern False, the download runs only if
                                    ' CheckPatternRegexes returns True. With Pattern True it runs
                                    ' without that check.
                                    If Not Me._ProgramSettings.Pattern Then
                                        If CheckPatternRegexes() Then
                                            RunSiteDownload(SiteID, SiteURL, SiteLinkPatternToFollow, SiteLinkPatternToFind, SiteLevels)
                                        End If
                                    Else
                                        RunSiteDownload(SiteID, SiteURL, SiteLinkPatternToFollow, SiteLinkPatternToFind, SiteLevels)
                                    End If
                                Case Actions.Launch
                                    Try
                                        StartUrl(Convert.ToString(Me.DataGrid_Sites(Me.DataGrid_Sites.CurrentRowIndex, 1)))
                                    Catch ex As Exception
                                        MessageBox.Show(ex.Message, "Error starting application", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try
                                Case Actions.Remove
                                    ' Site removal runs in the background. The row index is kept
                                    ' for XMLDB_DoRemovedEvent to restore the selection, and the
                                    ' bindings stay released until that handler runs.
                                    Me.StatusBarPanel_Message.Text = REMOVING
                                    Dim RemoveSiteID As Long = Convert.ToInt64(Me.DataGrid_Sites(Me.DataGrid_Sites.CurrentRowIndex, 0))
                                    Me.SiteSelectedIndex = Me.DataGrid_Sites.CurrentRowIndex
                                    Me.ReleaseDatabindings()
                                    Me.SetEnabledDisabledMenus()
                                    ' This call returns before the removal is done; the screen is
                                    ' updated from the Removed event.
                                    Me._XmlDatabase.RemoveSiteThreading(XmlDatabaseTables.Sites, RemoveSiteID)
                                Case Actions.RemoveErrors
                                    Dim ErrorsSiteID As Long = Convert.ToInt64(Me.DataGrid_Sites(Me.DataGrid_Sites.CurrentRowIndex, 0))
                                    RemoveSiteErrors(ErrorsSiteID)
                            End Select
                        Case Tabs.Links
                            Select Case Action
                                Case Actions.Launch
                                    Try
                                        StartUrl(Convert.ToString(Me.DataGrid_Links(Me.DataGrid_Links.CurrentRowIndex, 2)))
                                        ' The launched status is recorded only if StartUrl did not
                                        ' throw, so a rejected address leaves both tables
                                        ' unchanged.
                                        SetLaunchedStatus(XmlDatabaseTables.Links, Convert.ToInt64(Me.DataGrid_Links(Me.DataGrid_Links.CurrentRowIndex, 1)))
                                        ' Same link ID as the line above, but for table 3.
                                        SetLaunchedStatus(XmlDatabaseTables.Search, Convert.ToInt64(Me.DataGrid_Links(Me.DataGrid_Links.CurrentRowIndex, 1)))
                                    Catch ex As Exception
                                        MessageBox.Show(ex.Message, "Error starting application", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try
                                Case Actions.Remove
                                    ' Removing a link is synchronous, so the grids can be rebound
                                    ' at once. The row index is read after the removal and before
                                    ' the rebinding.
                                    Me._XmlDatabase.RemoveItemByLinkID(XmlDatabaseTables.Links, Convert.ToInt64(Me.DataGrid_Links(Me.DataGrid_Links.CurrentRowIndex, 1)))
                                    Dim LinksIndex As Integer = GridRowIndex(Me.DataGrid_Links)
                                    Me.ReleaseDatabindings()
                                    Me.SetDatabindings()
                                    Me.SetEnabledDisabledMenus()
                                    If LinksIndex >= 0 Then
                                        ' Moving through row 0 first makes the next assignment a
                                        ' real change of position, even if the grid already
                                        ' reports LinksIndex.
                                        Me.DataGrid_Links.CurrentRowIndex = 0
                                        Me.DataGrid_Links.CurrentRowIndex = LinksIndex
                                    End If
                            End Select
                        Case Tabs.Errors
                            Select Case Action
                                Case Actions.Download
                                    ' All columns are read before the row is removed on the next
                                    ' lines, since the current row index then no longer points at
                                    ' this entry.
                                    Dim ErrorSiteID As Long = Convert.ToInt64(Me.DataGrid_Errors(Me.DataGrid_Errors.CurrentRowIndex, 0))
                                    Dim ErrorPage As String = Convert.ToString(Me.DataGrid_Errors(Me.DataGrid_Errors.CurrentRowIndex, 2))
                                    Dim ErrorLink As String = Convert.ToString(Me.DataGrid_Errors(Me.DataGrid_Errors.CurrentRowIndex, 3))
                                    Dim ErrorLinkPatternToFollow As String = Convert.ToString(Me.DataGrid_Errors(Me.DataGrid_Errors.CurrentRowIndex, 6))
                                    Dim ErrorLinkPatternToFind As String = Convert.ToString(Me.DataGrid_Errors(Me.DataGrid_Errors.CurrentRowIndex, 7))
                                    Dim ErrorLevels As Integer = Convert.ToInt32(Me.DataGrid_Errors(Me.DataGrid_Errors.CurrentRowIndex, 8))
                                    ' The error entry is removed from table 2 before the retry
                                    ' starts, so a retry never leaves the old entry in place.
                                    Me._XmlDatabase.RemoveItemByLinkID(XmlDatabaseTables.Errors, Convert.ToInt64(Me.DataGrid_Errors(Me.DataGrid_Errors.CurrentRowIndex, 1)))
                                    ' The argument order differs from the column order: the failed
                                    ' link from column 3 is passed before its page from column 2.
                                    RunSiteDownloadErrors(ErrorSiteID, ErrorLink, ErrorPage, ErrorLinkPatternToFollow, ErrorLinkPatternToFind, ErrorLevels)
                                    Me.SetEnabledDisabledMenus()
                                Case Actions.Launch
                                    Try
                                        StartUrl(Convert.ToString(Me.DataGrid_Errors(Me.DataGrid_Errors.CurrentRowIndex, 2)))
                                    Catch ex As Exception
                                        MessageBox.Show(ex.Message, "Error starting application", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try
                                Case Actions.Remove
                                    ' Same removal and selection restore as for links, on table 2.
                                    Me._XmlDatabase.RemoveItemByLinkID(XmlDatabaseTables.Errors, Convert.ToInt64(Me.DataGrid_Errors(Me.DataGrid_Errors.CurrentRowIndex, 1)))
                                    Dim ErrorsIndex As Integer = GridRowIndex(Me.DataGrid_Errors)
                                    Me.ReleaseDatabindings()
                                    Me.SetDatabindings()
                                    Me.SetEnabledDisabledMenus()
                                    If ErrorsIndex >= 0 Then
                                        Me.DataGrid_Errors.CurrentRowIndex = 0
                                        Me.DataGrid_Errors.CurrentRowIndex = ErrorsIndex
                                    End If
                            End Select
                        Case Tabs.Search
                            Select Case Action
                                Case Actions.Remove
                                    ' Search results remove from table 1, the links table.
                                    Me._XmlDatabase.RemoveItemByLinkID(XmlDatabaseTables.Links, Convert.ToInt64(Me.DataGrid_Search(Me.DataGrid_Search.CurrentRowIndex, 1)))
                                    Dim SearchIndex As Integer = GridRowIndex(Me.DataGrid_Search)
                                    Me.ReleaseDatabindings()
                                    Me.SetDatabindings()
                                    Me.SetEnabledDisabledMenus()
                                    If SearchIndex >= 0 Then
                                        Me.DataGrid_Search.CurrentRowIndex = 0
                                        Me.DataGrid_Search.CurrentRowIndex = SearchIndex
                                    End If
                                Case Actions.Launch
                                    Try
                                        StartUrl(Convert.ToString(Me.DataGrid_Search(Me.DataGrid_Search.CurrentRowIndex, 2)))
                                        SetLaunchedStatus(XmlDatabaseTables.Links, Convert.ToInt64(Me.DataGrid_Search(Me.DataGrid_Search.CurrentRowIndex, 1)))
                                        SetLaunchedStatus(XmlDatabaseTables.Search, Convert.ToInt64(Me.DataGrid_Search(Me.DataGrid_Search.CurrentRowIndex, 1)))
                                    Catch ex As Exception
                                        MessageBox.Show(ex.Message, "Error starting application", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try
                            End Select
                    End Select
                End If
            End SyncLock
        End SyncLock
    End Sub

    Private Sub Form_Data_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Everything the user can act on stays disabled until the database has loaded or been
        ' created.
        Me.TabControl_Data.Enabled = False
        Me.MenuItem_Edit.Enabled = False
        Me.MenuItem_Tools.Enabled = False
        Me.MenuItem_File.Enabled = False
        Me.MenuItem_Help_Help.Enabled = False
        Me.Button_Add.Enabled = False

        ' All help, settings and database paths use the current working directory, not the folder
        ' of the program. Started from another directory, the program looks for and creates its
        ' files there.
        Me.HelpProvider.HelpNamespace = System.Environment.CurrentDirectory & "\" & HELP_FILE_NAME

        Me.Width = 640
        Me.Height = 480

        Me.DBLoading = True
        Me.StatusBarPanel_Message.Text = "Loading"

        ' Held True while loading, so DoMenuAction does nothing during that time.
        Me.DatabaseEdit = True
        ' Settings are loaded first, before any later step can read _ProgramSettings.
        LoadSettings()
        SetGlobalHTTPProxySettings()
        LoadDatabase()
    End Sub

    Private Sub LoadDatabase()
        ' The database and its schema are wsdatabase.xml and wsdatabase.xsd in the working
        ' directory.
        Me._XmlDatabase = New XmlDatabase(System.Environment.CurrentDirectory & "\wsdatabase.xml", System.Environment.CurrentDirectory & "\wsdatabase.xsd")
        With Me._XmlDatabase
            AddHandler .Loaded, AddressOf XMLDB_LoadedEventHandler
            AddHandler ._Error, AddressOf XMLDB_ErrorEventHandler
            AddHandler .Saved, AddressOf XMLDB_SavedEventHandler
            AddHandler .Removed, AddressOf XMLDB_RemovedEventHandler
            AddHandler .SearchDone, AddressOf XMLDB_SearchDoneEventHandler
            AddHandler .RevertDone, AddressOf XMLDB_RevertedEventHandler
            AddHandler .RemoveAllDone, AddressOf XMLDB_RemoveAllDoneEventHandler
            AddHandler .RemoveSiteErrorsDone, AddressOf XMLDB_RemoveSiteErrorsDoneEventHandler
            AddHandler .OptimizeDone, AddressOf XMLDB_OptimizeDoneEventHandler
            AddHandler .DatabaseImportDone, AddressOf XMLDB_DatabaseImportDoneEventHandler
            AddHandler .DatabaseImportError, AddressOf XMLDB_DatabaseImportErrorEventHandler
        End With

        ' Both the XML file and the schema must exist to load. If either one is missing,
        ' CreateDatabaseFiles runs as for a first start.
        If File.Exists(System.Environment.CurrentDirectory & "\wsdatabase.xml") AndAlso File.Exists(System.Environment.CurrentDirectory & "\wsdatabase.xsd") Then
            ' Loading runs in the background. The controls are enabled in XMLDB_DoLoadedEvent,
            ' while the branch below enables them here at once.
            Me._XmlDatabase.LoadThreading()
        Else
            Try
                Me._XmlDatabase.CreateDatabaseFiles()
                Me.SetDatagridsColumnsCaptions()

                Me.Button_Add.Enabled = True
                Me.TabControl_Data.Enabled = True
                Me.MenuItem_Edit.Enabled = True
                Me.MenuItem_Tools.Enabled = True
                Me.MenuItem_File.Enabled = True
                Me.MenuItem_Help_Help.Enabled = True

                Me.StatusBarPanel_Message.Text = READY
                Me.DBLoading = False
            Catch ex As Exception
                ' End stops the program at once. There is no way to continue without a database.
                MessageBox.Show(ex.Message, "Database error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End
            End Try
        End If
    End Sub

    Private Sub LoadSettings()
        Me._ProgramSettings = New ProgramSettings(System.Environment.CurrentDirectory & "\wssettings.xml", System.Environment.CurrentDirectory & "\wssettings.xsd")

        ' Both settings files must exist. If either is missing, new settings files are created.
        If File.Exists(System.Environment.CurrentDirectory & "\wssettings.xml") AndAlso File.Exists(System.Environment.CurrentDirectory & "\wssettings.xsd") Then
            Try
                Me._ProgramSettings.Load()
            Catch ex As Exception
                ' A settings file that cannot be read ends the program instead of falling back to
                ' defaults.
                MessageBox.Show(ex.Message, "Database error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End
            End Try
        Else
            Try
                Me._ProgramSettings.CreateSettingsFiles()
                Me.CheckSiteItemCount()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Database error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End
            End Try
        End If
    End Sub

#Region "XML database Event Handlers"
    ''' <summary>
    ''' The database raises its events on its own thread. BeginInvoke runs the Do handler on the UI
    ''' thread without blocking that thread.
    ''' </summary>
    Private Sub XMLDB_LoadedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.BeginInvoke(New XMLDB_LoadedEvent(AddressOf XMLDB_DoLoadedEvent), sender, e)
    End Sub
    '------------------------------------------------------------
    Private Sub XMLDB_DoLoadedEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.SetDatabindings()
        Me.SetDatagridsColumnsCaptions()
        Me.TabControl_Data.Enabled = True
        Me.MenuItem_Edit.Enabled = True
        Me.MenuItem_Tools.Enabled = True
        Me.MenuItem_File.Enabled = True
        Me.MenuItem_Help_Help.Enabled = True
        CheckSiteItemCount()
        Me.SetEnabledDisabledMenus()
        Me.StatusBarPanel_Message.Text = READY
        SyncLock Me.DBLoading.GetType()
            Me.DBLoading = False
        End SyncLock
    End Sub

    Private Sub XMLDB_ErrorEventHandler(ByVal sender As Object, ByVal e As XmlDatabaseErrorEventArgs)
        Me.BeginInvoke(New XMLDB_ErrorEvent(AddressOf XMLDB_DoErrorEvent), sender, e)
    End Sub
    '------------------------------------------------------------
    Private Sub XMLDB_DoErrorEvent(ByVal sender As Object, ByVal e As XmlDatabaseErrorEventArgs)
        ' Any general database error ends the program after the message.
        MessageBox.Show(e.GetErrorMessage, "Database error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End
    End Sub

    Private Sub XMLDB_DatabaseImportErrorEventHandler(ByVal sender As Object, ByVal e As XmlDatabaseErrorEventArgs)
        Me.BeginInvoke(New XMLDB_DatabaseImportErrorEvent(AddressOf XMLDB_DoDatabaseImportErrorEvent), sender, e)
    End Sub
    '------------------------------------------------------------
    Private Sub XMLDB_DoDatabaseImportErrorEvent(ByVal sender As Object, ByVal e As XmlDatabaseErrorEventArgs)
        ' Unlike _Error, an import error only reports the problem and returns the form to Ready.
        MessageBox.Show(e.GetErrorMessage, "Database import error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        If Me.DatabaseEdit = True Then Me.SetDatabindings()
        Me.SetEnabledDisabledMenus()
        Me.StatusBarPanel_Message.Text = READY

    End Sub

    Private Sub XMLDB_SearchDoneEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.BeginInvoke(New XMLDB_SearchDoneEvent(AddressOf XMLDB_DoSearchDoneEvent), sender, e)
    End Sub
    '------------------------------------------------------------
    Private Sub XMLDB_DoSearchDoneEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        SyncLock Me
            If Me.DatabaseEdit = True Then Me.SetDatabindings()
            Me.SetEnabledDisabledMenus()
            Me.StatusBarPanel_Message.Text = READY
        End SyncLock
    End Sub

    Private Sub XMLDB_RemovedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.BeginInvoke(New XMLDB_RemovedEvent(AddressOf XMLDB_DoRemovedEvent), sender, e)
    End Sub
    '------------------------------------------------------------
    Private Sub XMLDB_DoRemovedEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.DatabaseEdit = True Then Me.SetDatabindings()
        CheckSiteItemCount()
        Me.SetEnabledDisabledMenus()

        ' Restores the selection near the removed site. Example: removing row 3 of 4 leaves rows 0
        ' to 2, so 3 > 2 and row 2 is selected. Removing row 1 of 5 leaves 4 rows, so row 1, the
        ' next site, is selected. Row 0 stays at 0, and a negative index or an empty grid leaves the
        ' grid as it is.
        If Me.SiteSelectedIndex >= 0 AndAlso GridRowIndex(Me.DataGrid_Sites) > -1 Then
            Me.DataGrid_Sites.CurrentRowIndex = 0
            If Me.SiteSelectedIndex > 0 Then
                If Me.SiteSelectedIndex > Me.DataGrid_Sites.BindingContext.Item(Me.DataGrid_Sites.DataSource, Me.DataGrid_Sites.DataMember).Count - 1 Then
                    Me.DataGrid_Sites.CurrentRowIndex = Me.SiteSelectedIndex - 1
                Else
                    Me.DataGrid_Sites.CurrentRowIndex = Me.SiteSelectedIndex
                End If
            End If
        End If

        Me.StatusBarPanel_Message.Text = READY
    End Sub

    Private Sub XMLDB_RemoveSiteErrorsDoneEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.BeginInvoke(New XMLDB_RemoveSiteErrorsDoneEvent(AddressOf XMLDB_DoRemoveSiteErrorsDoneEvent), sender, e)
    End Sub
    '------------------------------------------------------------
    Private Sub XMLDB_DoRemoveSiteErrorsDoneEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        SyncLock Me
            If Me.DatabaseEdit = True Then Me.SetDatabindings()
            Me.SetEnabledDisabledMenus()
            Me.StatusBarPanel_Message.Text = READY
        End SyncLock
    End Sub

    Private Sub XMLDB_DatabaseImportDoneEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.BeginInvoke(New XMLDB_DatabaseImportDoneEvent(AddressOf XMLDB_DoDatabaseImportDoneEvent), sender, e)
    End Sub
    '------------------------------------------------------------
    Private Sub XMLDB_DoDatabaseImportDoneEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.DatabaseEdit = True Then Me.SetDatabindings()
        Me.SetEnabledDisabledMenus()
        Me.StatusBarPanel_Message.Text = READY
    End Sub

    Private Sub XMLDB_OptimizeDoneEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.BeginInvoke(New XMLDB_OptimizeDoneEvent(AddressOf XMLDB_DoOptimizeDoneEvent), sender, e)
    End Sub
    '------------------------------------------------------------
    Private Sub XMLDB_DoOptimizeDoneEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.DatabaseEdit = True Then Me.SetDatabindings()
        Me.SetEnabledDisabledMenus()
        Me.StatusBarPanel_Message.Text = READY
    End Sub

    Private Sub XMLDB_RemoveAllDoneEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.BeginInvoke(New XMLDB_RemoveAllDoneEvent(AddressOf XMLDB_DoRemoveAllDoneEvent), sender, e)
    End Sub
    '------------------------------------------------------------
    Private Sub XMLDB_DoRemoveAllDoneEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        SyncLock Me
            If Me.DatabaseEdit = True Then Me.SetDatabindings()
            Me.SetEnabledDisabledMenus()
            Me.StatusBarPanel_Message.Text = READY
        End SyncLock
    End Sub

    Private Sub XMLDB_SavedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.BeginInvoke(New XMLDB_SavedEvent(AddressOf XMLDB_DoSavedEvent), sender, e)
    End Sub
    '------------------------------------------------------------
    Private Sub XMLDB_DoSavedEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.DatabaseEdit = True Then Me.SetDatabindings()
        Me.StatusBarPanel_Message.Text = READY
        ' A save that was started with SaveAndExit set closes the form as soon as it completes.
        If Me.SaveAndExit Then Me.Close()
        Me.SetEnabledDisabledMenus()
    End Sub

    Private Sub XMLDB_RevertedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.BeginInvoke(New XMLDB_RevertedEvent(AddressOf XMLDB_DoRevertedEvent), sender, e)
    End Sub
    '------------------------------------------------------------
    Private Sub XMLDB_DoRevertedEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.DatabaseEdit = True Then Me.SetDatabindings()
        CheckSiteItemCount()
        Me.SetEnabledDisabledMenus()
        Me.StatusBarPanel_Message.Text = READY
    End Sub
#End Region

#Region "Page downloader event handlers"
    Private Sub PD_ReadyEventHandler(ByVal sender As Object, ByVal e As PageDownloaderReadyEventArgs)
        Me.BeginInvoke(New PD_ReadyEvent(AddressOf PD_DoReadyEvent), sender, e)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread once a page downloader is done, and hands its result to a database
    ''' updater.
    ''' </summary>
    Private Sub PD_DoReadyEvent(ByVal sender As Object, ByVal e As PageDownloaderReadyEventArgs)
        SyncLock Me.lockPD_Aborted
            ' The downloader ID is used as the array index, so it must lie within PD_Aborted. The
            ' flag is written under lockPD_Aborted.
            Me.PD_Aborted(e.GetDownloaderID) = True
        End SyncLock

        ' Counts database updates that have been started. It uses Interlocked because the counter
        ' is a shared field.
        Interlocked.Increment(Me.CurrentUpdates)

        SyncLock Me
            ' The bindings are released only when DatabaseEdit is False. The Do handlers rebind
            ' only when it is True.
            If Me.DatabaseEdit = False Then Me.ReleaseDatabindings()
            Me.SetEnabledDisabledMenus()
            Me.StatusBarPanel_Message.Text = "Updating"
        End SyncLock

        Dim DU As New XmlDatabaseUpdater(Me._XmlDatabase, e)
        AddHandler DU.Ready, AddressOf DU_ReadyEventHandler
        ' Each finished download gets its own thread. A new Thread is a foreground thread by
        ' default, so the process keeps running until Update returns, even after the form closes.
        Dim T As New Thread(AddressOf DU.Update)
        ' BelowNormal gives the UI thread precedence while the database is being updated.
        T.Priority = ThreadPriority.BelowNormal
        T.Start()
    End Sub

    Private Sub DU_ReadyEventHandler(ByVal sender As Object, ByVal e As XmlDatabaseUpdaterReadyEventArgs)
        Me.BeginInvoke(New DU_ReadyEvent(AddressOf DU_DoReadyEvent), sender, e)
    End Sub

#End Region

End Class
