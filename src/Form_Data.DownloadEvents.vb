' Turns events from the database updater and from page and file downloaders into updates of the
' form's list views, status bar and menus, and handles the options, save, run, launch and exit
' menu items. Each downloader event handler only posts its matching Do method to the form's thread
' with BeginInvoke. Every downloader row is found by using the event's downloader ID as the list
' view index. Ready and aborted handlers decrement the shared CurrentDownloads count, and
' whichever one brings it to zero resets the downloader and flag arrays, clears both lists and
' sets IsReady. Saving detaches all data bindings and sets DatabaseEdit to True, and the updater's
' ready handler calls SetDatabindings once CurrentUpdates reaches zero.
Imports System.Threading


Partial Public Class Form_Data
    Inherits System.Windows.Forms.Form

#Region " Member Variables "


#End Region

#Region " XmlDatabaseUpdater Event Handlers "

#Region " XmlDatabaseUpdater ReadyEvent "

    Private Sub DU_DoReadyEvent(ByVal sender As Object, ByVal e As XmlDatabaseUpdaterReadyEventArgs)
        ' Form-wide UI work such as the object count panel and the menu state is serialized on the
        ' form itself.
        SyncLock Me
            UpdateObjectCountPanel()
        End SyncLock

        ' One ready event closes both a download and an update. For example, with one of each
        ' running, both counts drop to 0 and both blocks below run.
        Interlocked.Decrement(CurrentDownloads)
        Interlocked.Decrement(CurrentUpdates)

        ' The lock object is the Type returned by GetType, so every block that locks on the Type
        ' of the same value type shares this one lock.
        SyncLock CurrentDownloads.GetType
            StatusBarPanel_Downloads.Text = CurrentDownloads.ToString & DOWNLOADS
        End SyncLock


        SyncLock ListView_PageDownloads
            ' The downloader ID is used directly as the row index, so each downloader's row must
            ' sit at that index in the list.
            ListView_PageDownloads.Items(e.GetDownloaderID).SubItems(FieldPage.Status).Text = READY
        End SyncLock

        ' boolCheck is reset before the second block, so the update block runs only once no
        ' update is left, whatever the download count.
        Dim boolCheck As Boolean

        ' Holding Lock across the zero check and the reset keeps two finishing handlers from
        ' interleaving their resets of the shared arrays.
        SyncLock Lock
            SyncLock CurrentDownloads.GetType()
                If CurrentDownloads = 0 Then
                    boolCheck = True
                End If
            End SyncLock

            If boolCheck = True Then
                ' ReDim without Preserve replaces each array with a new one-element array of
                ' default values, which drops every finished downloader and its paused and aborted
                ' flags.
                ReDim _PageDownloader(0)
                ReDim _FileDownloader(0)

                SyncLock lockPD_Aborted
                    ReDim PD_Aborted(0)
                End SyncLock

                SyncLock lockFD_Aborted
                    ReDim FD_Aborted(0)
                End SyncLock

                SyncLock lockPD_Paused
                    ReDim PD_Paused(0)
                End SyncLock

                SyncLock lockFD_Paused
                    ReDim FD_Paused(0)
                End SyncLock

                ' IsReady is set and the lists are cleared under the same lock the progress
                ' handlers take, so a progress event that is still queued sees IsReady = True and
                ' skips its row instead of indexing a row that is gone.
                SyncLock IsReady.GetType()
                    IsReady = True
                    Me.ListView_PageDownloads.Items.Clear()
                    Me.ListView_FileDownloads.Items.Clear()
                End SyncLock

                SyncLock Me
                    SetEnabledDisabledMenus()
                End SyncLock
            End If


        End SyncLock

        boolCheck = False
        SyncLock Lock
            SyncLock CurrentUpdates.GetType()
                If CurrentUpdates = 0 Then
                    boolCheck = True
                End If
            End SyncLock

            If boolCheck = True Then
                SyncLock Me
                    ' DatabaseEdit is True only while ReleaseDatabindings has detached the
                    ' controls, so the bindings are restored only after a release and only once no
                    ' update remains.
                    If DatabaseEdit = True Then
                        SetDatabindings()
                    End If
                    SetEnabledDisabledMenus()
                    Me.StatusBarPanel_Message.Text = READY
                End SyncLock
            End If
        End SyncLock


    End Sub

#End Region

#Region " PageDownloader Event Handlers "

#Region " PageDownloader AbortedEvent "

    Private Sub PD_AbortedEventHandler(ByVal sender As Object, ByVal e As PageDownloaderAbortedEventArgs)
        ' BeginInvoke queues the call on the thread that owns the form and returns at once, so the
        ' downloader's thread never waits on the UI. The array holds the two arguments that the
        ' delegate's signature expects.
        BeginInvoke(New PD_AbortedEvent(AddressOf PD_DoAbortedEvent), New Object() {sender, e})
    End Sub

    Private Sub PD_DoAbortedEvent(ByVal sender As Object, ByVal e As PageDownloaderAbortedEventArgs)
        ' An aborted download counts as finished, so it lowers the same counter as a ready one and
        ' can trigger the same reset.
        Interlocked.Decrement(CurrentDownloads)

        SyncLock lockPD_Aborted
            ' PD_Aborted must already have an element at this downloader ID, or the assignment
            ' throws.
            PD_Aborted(e.GetDownloaderID) = True
        End SyncLock

        SyncLock CurrentDownloads.GetType
            StatusBarPanel_Downloads.Text = CurrentDownloads.ToString & DOWNLOADS
        End SyncLock

        SyncLock IsReady.GetType()
            ListView_PageDownloads.Items(e.GetDownloaderID).SubItems(FieldPage.Status).Text = "Aborted"
        End SyncLock


        ' The check-and-reset below matches the one in DU_DoReadyEvent, so whichever handler ends
        ' the last download performs the cleanup.
        SyncLock Lock
            Dim boolCheck As Boolean

            SyncLock CurrentDownloads.GetType()
                If CurrentDownloads = 0 Then
                    boolCheck = True
                End If
            End SyncLock

            If boolCheck = True Then
                ReDim _PageDownloader(0)
                ReDim _FileDownloader(0)

                SyncLock lockPD_Aborted
                    ReDim PD_Aborted(0)
                End SyncLock

                SyncLock lockFD_Aborted
                    ReDim FD_Aborted(0)
                End SyncLock

                SyncLock lockPD_Paused
                    ReDim PD_Paused(0)
                End SyncLock

                SyncLock lockFD_Paused
                    ReDim FD_Paused(0)
                End SyncLock

                SyncLock IsReady.GetType()
                    IsReady = True
                    Me.ListView_PageDownloads.Items.Clear()
                    Me.ListView_FileDownloads.Items.Clear()
                End SyncLock

                SyncLock Me
                    SetEnabledDisabledMenus()
                End SyncLock
            End If


        End SyncLock

    End Sub

#End Region

#Region " PageDownloader ProgressEvent "

    Private Sub PD_ProgressEventHandler(ByVal sender As Object, ByVal e As PageDownloaderProgressEventArgs)
        BeginInvoke(New PD_ProgressEvent(AddressOf PD_DoProgressEvent), New Object() {sender, e})
    End Sub

    ''' <summary>
    ''' The row is only touched while IsReady is False, meaning the lists still hold the rows of the
    ''' running downloads.
    ''' </summary>
    Private Sub PD_DoProgressEvent(ByVal sender As Object, ByVal e As PageDownloaderProgressEventArgs)
        SyncLock IsReady.GetType()
            If IsReady = False Then
                With Me.ListView_PageDownloads
                    ' Each cell must hold integer text, or Convert.ToInt32 throws. A higher level
                    ' replaces all four counters, even if the page and total go down. For example,
                    ' a row showing level 1, page 40 of 50 becomes level 2, page 1 of 10.
                    If Convert.ToInt32(ListView_PageDownloads.Items(e.GetDownloaderID).SubItems(FieldPage.CurrentLevel).Text) < e.CurrentLevel Then
                        .Items(e.GetDownloaderID).SubItems(FieldPage.CurrentLevel).Text = e.CurrentLevel.ToString
                        .Items(e.GetDownloaderID).SubItems(FieldPage.CurrentPage).Text = e.CurrentUrl.ToString
                        .Items(e.GetDownloaderID).SubItems(FieldPage.TotalPages).Text = e.TotalUrls.ToString
                        .Items(e.GetDownloaderID).SubItems(FieldPage.HitCount).Text = e.HitCount.ToString
                    Else
                        ' At the same or a lower level, each counter only moves upward. For
                        ' example, with the row at page 40, an event for page 30 leaves 40 in
                        ' place.
                        If Convert.ToInt32(ListView_PageDownloads.Items(e.GetDownloaderID).SubItems(FieldPage.CurrentPage).Text) < e.CurrentUrl Then
                            .Items(e.GetDownloaderID).SubItems(FieldPage.CurrentPage).Text = e.CurrentUrl.ToString
                        End If

                        If Convert.ToInt32(ListView_PageDownloads.Items(e.GetDownloaderID).SubItems(FieldPage.TotalPages).Text) < e.TotalUrls Then
                            .Items(e.GetDownloaderID).SubItems(FieldPage.TotalPages).Text = e.TotalUrls.ToString
                        End If

                        If Convert.ToInt32(ListView_PageDownloads.Items(e.GetDownloaderID).SubItems(FieldPage.HitCount).Text) < e.HitCount Then
                            .Items(e.GetDownloaderID).SubItems(FieldPage.HitCount).Text = e.HitCount.ToString
                        End If
                    End If

                End With
            End If
        End SyncLock


    End Sub

#End Region

#Region " PageDownloader FoundEvent "

    Private Sub PD_FoundEventHandler(ByVal sender As Object, ByVal e As PageDownloaderFoundEventArgs)
        BeginInvoke(New PD_FoundEvent(AddressOf PD_DoFoundEvent), New Object() {sender, e})
    End Sub

    Private Sub PD_DoFoundEvent(ByVal sender As Object, ByVal e As PageDownloaderFoundEventArgs)
        SyncLock IsReady.GetType()
            If IsReady = False Then
                ' The found count is written as it comes, with no comparison against the value
                ' already shown.
                Me.ListView_PageDownloads.Items(e.GetDownloaderID).SubItems(FieldPage.Found).Text = e.ItemsFound.ToString
            End If
        End SyncLock

    End Sub

#End Region

#Region " PageDownloader ErrorEvent "

    Private Sub PD_ErrorEventHandler(ByVal sender As Object, ByVal e As PageDownloaderErrorEventArgs)
        BeginInvoke(New PD_ErrorEvent(AddressOf PD_DoErrorEvent), New Object() {sender, e})
    End Sub

    Private Sub PD_DoErrorEvent(ByVal sender As Object, ByVal e As PageDownloaderErrorEventArgs)
        SyncLock IsReady.GetType()
            If IsReady = False Then
                ' The cell shows the error count carried by the event, so it replaces the old
                ' value rather than adding to it.
                Me.ListView_PageDownloads.Items(e.GetDownloaderID).SubItems(FieldPage.Errors).Text = e.GetErrorCount.ToString
            End If
        End SyncLock
    End Sub


#End Region

#End Region

#Region " FileDownloader Event Handlers "

#Region " FileDownloader ProgressEvent "

    Private Sub FD_ProgressEventHandler(ByVal sender As Object, ByVal e As FileDownloaderProgressEventArgs)
        BeginInvoke(New FD_ProgressEvent(AddressOf FD_DoProgressEvent), New Object() {sender, e})
    End Sub

    Private Sub FD_DoProgressEvent(ByVal sender As Object, ByVal e As FileDownloaderProgressEventArgs)
        SyncLock IsReady.GetType()
            If IsReady = False Then
                With Me.ListView_FileDownloads
                    ' File progress overwrites all four cells on every event, with none of the
                    ' upward-only checks used for pages.
                    .Items(e.GetDownloaderID).SubItems(FieldFile.File).Text = e.CurrentLink
                    .Items(e.GetDownloaderID).SubItems(FieldFile.TotalFiles).Text = e.TotalFiles.ToString
                    .Items(e.GetDownloaderID).SubItems(FieldFile.CurrentFile).Text = e.CurrentFile.ToString
                    .Items(e.GetDownloaderID).SubItems(FieldFile.Errors).Text = e.GetErrors.ToString
                End With
            End If
        End SyncLock
    End Sub

#End Region

#Region " FileDownloader AbortedEvent "

    Private Sub FD_AbortedEventHandler(ByVal sender As Object, ByVal e As FileDownloaderAbortedEventArgs)
        BeginInvoke(New FD_AbortedEvent(AddressOf FD_DoAbortedEvent), New Object() {sender, e})
    End Sub

    Private Sub FD_DoAbortedEvent(ByVal sender As Object, ByVal e As FileDownloaderAbortedEventArgs)
        ' The file side mirrors PD_DoAbortedEvent: one decrement, a flag in FD_Aborted at the
        ' downloader ID, the row marked as aborted, and the shared reset when the count reaches
        ' zero.
        Interlocked.Decrement(CurrentDownloads)

        SyncLock lockFD_Aborted
            FD_Aborted(e.GetDownloaderID) = True
        End SyncLock

        SyncLock CurrentDownloads.GetType
            StatusBarPanel_Downloads.Text = CurrentDownloads.ToString & DOWNLOADS
        End SyncLock

        SyncLock IsReady.GetType()
            ListView_FileDownloads.Items(e.GetDownloaderID).SubItems(FieldFile.Status).Text = "Aborted"
        End SyncLock


        SyncLock Lock
            Dim boolCheck As Boolean

            SyncLock CurrentDownloads.GetType()
                If CurrentDownloads = 0 Then
                    boolCheck = True
                End If
            End SyncLock

            If boolCheck = True Then
                ReDim _PageDownloader(0)
                ReDim _FileDownloader(0)

                SyncLock lockPD_Aborted
                    ReDim PD_Aborted(0)
                End SyncLock

                SyncLock lockFD_Aborted
                    ReDim FD_Aborted(0)
                End SyncLock

                SyncLock lockPD_Paused
                    ReDim PD_Paused(0)
                End SyncLock

                SyncLock lockFD_Paused
                    ReDim FD_Paused(0)
                End SyncLock

                SyncLock IsReady.GetType()
                    IsReady = True
                    Me.ListView_PageDownloads.Items.Clear()
                    Me.ListView_FileDownloads.Items.Clear()
                End SyncLock

                SyncLock Me
                    SetEnabledDisabledMenus()
                End SyncLock
            End If


        End SyncLock
    End Sub

#End Region

#Region " FileDownloader ReadyEvent "

    Private Sub FD_ReadyEventHandler(ByVal sender As Object, ByVal e As FileDownloaderReadyEventArgs)
        BeginInvoke(New FD_ReadyEvent(AddressOf FD_DoReadyEvent), New Object() {sender, e})
    End Sub

    Private Sub FD_DoReadyEvent(ByVal sender As Object, ByVal e As FileDownloaderReadyEventArgs)
        ' Unlike the updater's ready handler, this one lowers only CurrentDownloads, so the
        ' database rebinding block is not reached from here.
        Interlocked.Decrement(CurrentDownloads)

        SyncLock CurrentDownloads.GetType
            StatusBarPanel_Downloads.Text = CurrentDownloads.ToString & DOWNLOADS
        End SyncLock

        SyncLock IsReady.GetType
            ListView_FileDownloads.Items(e.GetDownloaderID).SubItems(FieldFile.Status).Text = READY
        End SyncLock

        ' When this was the last running download, the same reset as in the other finishing
        ' handlers runs here.
        SyncLock Lock
            Dim boolCheck As Boolean

            SyncLock CurrentDownloads.GetType()
                If CurrentDownloads = 0 Then
                    boolCheck = True
                End If
            End SyncLock

            If boolCheck = True Then
                ReDim _PageDownloader(0)
                ReDim _FileDownloader(0)

                SyncLock lockPD_Aborted
                    ReDim PD_Aborted(0)
                End SyncLock

                SyncLock lockFD_Aborted
                    ReDim FD_Aborted(0)
                End SyncLock

                SyncLock lockPD_Paused
                    ReDim PD_Paused(0)
                End SyncLock

                SyncLock lockFD_Paused
                    ReDim FD_Paused(0)
                End SyncLock

                SyncLock IsReady.GetType()
                    IsReady = True
                    Me.ListView_PageDownloads.Items.Clear()
                    Me.ListView_FileDownloads.Items.Clear()
                End SyncLock

                SyncLock Me
                    SetEnabledDisabledMenus()
                End SyncLock
            End If


        End SyncLock
    End Sub

#End Region

#Region " FileDownloader ErrorEvent "

    Private Sub FD_ErrorEventHandler(ByVal sender As Object, ByVal e As FileDownloaderErrorEventArgs)
        BeginInvoke(New FD_ErrorEvent(AddressOf FD_DoErrorEvent), New Object() {sender, e})
    End Sub

    Private Sub FD_DoErrorEvent(ByVal sender As Object, ByVal e As FileDownloaderErrorEventArgs)
        SyncLock Me
            ' Items.Add returns the new row, so the error message becomes that row's second column
            ' next to the failing link.
            ListView_FileErrors.Items.Add(e.GetCurrentLink).SubItems.Add(e.GetErrorMessage)
            ' The count panel is refreshed only while the file errors tab is the one showing,
            ' which spares a refresh on every error otherwise.
            If TabControl_Data.SelectedIndex = Tabs.FileErrors Then
                UpdateObjectCountPanel()
            End If
        End SyncLock

    End Sub

#End Region

#End Region

#End Region

#Region " Menu Event Handlers "

#Region " Options Menu Handler "

    Private Sub MenuItem_Options_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_Options.Click
        ' The dialog is filled from the current settings, and values are copied back only when it
        ' returns OK, so Cancel leaves _ProgramSettings unchanged.
        Dim frmOptions As New Form_Options
        With frmOptions
            .NumberOfThreads = _ProgramSettings.NumberOfThreads
            .RetryCount = _ProgramSettings.RetryCount
            .MinimumFileSize = _ProgramSettings.MinimumFileSize
            .MaximumFileSize = _ProgramSettings.MaximumFileSize
            .Timeout = _ProgramSettings.Timeout
            .UserAgent = _ProgramSettings.UserAgent
            .Proxy = _ProgramSettings.Proxy
            .Username = _ProgramSettings.Username
            .Password = _ProgramSettings.Password
            .Domain = _ProgramSettings.Domain
            .Pattern = _ProgramSettings.Pattern
        End With

        If frmOptions.ShowDialog(Me) = DialogResult.OK Then
            With _ProgramSettings
                .NumberOfThreads = frmOptions.NumberOfThreads
                .RetryCount = frmOptions.RetryCount
                .MinimumFileSize = frmOptions.MinimumFileSize
                .MaximumFileSize = frmOptions.MaximumFileSize
                .Timeout = frmOptions.Timeout
                .UserAgent = frmOptions.UserAgent
                .Proxy = frmOptions.Proxy
                .Username = frmOptions.Username
                .Password = frmOptions.Password
                .Domain = frmOptions.Domain
                .Pattern = frmOptions.Pattern
            End With

            ' The proxy settings are applied before the save, so a new proxy takes effect for this
            ' session even if writing the settings fails.
            SetGlobalHTTPProxySettings()

            Try
                ' A failed save is reported in a message box rather than thrown, and the settings
                ' already changed in memory are kept.
                _ProgramSettings.Save()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Settings could not be saved", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' explicitly.
        frmOptions.Dispose()

    End Sub

#End Region

#Region " Search Menu Handler "

    ''' <summary>
    ''' When GridRowIndex returns -1 for the sites grid, the site editors are disabled and reset to
    ''' defaults: the HTTP prefix as the address, the prefix plus "*" to follow, "*" to find, and
    ''' one level. Button_Add stays enabled in both cases.
    ''' </summary>
    Private Sub CheckSiteItemCount()
        If GridRowIndex(Me.DataGrid_Sites) = -1 Then

            Me.TextBox_Address.Enabled = False
            Me.TextBox_LinkPatternToFollow.Enabled = False
            Me.TextBox_LinkPatternToFind.Enabled = False
            Me.NumericUpDown_LevelsToSeek.Enabled = False

            Me.TextBox_Address.Text = HTTP
            Me.TextBox_LinkPatternToFollow.Text = HTTP & "*"
            Me.TextBox_LinkPatternToFind.Text = "*"
            Me.NumericUpDown_LevelsToSeek.Value = 1

        Else
            Me.TextBox_Address.Enabled = True
            Me.TextBox_LinkPatternToFollow.Enabled = True
            Me.TextBox_LinkPatternToFind.Enabled = True
            Me.NumericUpDown_LevelsToSeek.Enabled = True
        End If
        Me.Button_Add.Enabled = True
    End Sub

#Region " Database Session Rebinding "

    Private Sub SetDatabindings()
        ' Each grid binds to the shared DataSet with its table's name as the member, which gives
        ' every table its own CurrencyManager under the form's BindingContext.
        DataGrid_Sites.SetDataBinding(_XmlDatabase.GetDataSet, _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Sites).TableName)
        DataGrid_Links.SetDataBinding(_XmlDatabase.GetDataSet, _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Links).TableName)
        DataGrid_Errors.SetDataBinding(_XmlDatabase.GetDataSet, _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Errors).TableName)
        DataGrid_Search.SetDataBinding(_XmlDatabase.GetDataSet, _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Search).TableName)

        ' The grids are read-only. Where a view allows new rows, Mono's DataGrid edits row 0 of an
        ' empty table when it gets the focus, and that throws.
        For Each Grid As DataGrid In New DataGrid() {DataGrid_Sites, DataGrid_Links, DataGrid_Errors, DataGrid_Search}
            ' The casts expect the binding's list to be a DataView, which is what a table inside a
            ' DataSet yields as its data member.
            CType(CType(BindingContext(Grid.DataSource, Grid.DataMember), CurrencyManager).List, DataView).AllowNew = False
        Next

        Dim strBindingDescription As String

        ' The data member "Table.Column" names the same DataSet and Sites table as the sites grid.
        ' The text boxes therefore share the grid's CurrencyManager and show the fields of
        ' whichever site row is current.
        strBindingDescription = _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Sites).TableName & _
         "." & _
         _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Sites).Columns(XmlDatabaseTableSitesColumns.Address).ColumnName

        Me.TextBox_Address.DataBindings.Add(New Binding("Text", _XmlDatabase.GetDataSet, _
                                                       strBindingDescription))

        strBindingDescription = _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Sites).TableName & _
         "." & _
         _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Sites).Columns(XmlDatabaseTableSitesColumns.LinkPatternToFollow).ColumnName

        Me.TextBox_LinkPatternToFollow.DataBindings.Add(New Binding("Text", _XmlDatabase.GetDataSet, _
                                                strBindingDescription))

        strBindingDescription = _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Sites).TableName & _
         "." & _
         _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Sites).Columns(XmlDatabaseTableSitesColumns.LinkPatternToFind).ColumnName

        Me.TextBox_LinkPatternToFind.DataBindings.Add(New Binding("Text", _XmlDatabase.GetDataSet, _
                                                strBindingDescription))
        strBindingDescription = _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Sites).TableName & _
         "." & _
         _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Sites).Columns(XmlDatabaseTableSitesColumns.LevelsToSeek).ColumnName

        ' The numeric control is bound through its Text property, so the column value is shown as
        ' text.
        Me.NumericUpDown_LevelsToSeek.DataBindings.Add(New Binding("Text", _XmlDatabase.GetDataSet, _
                                                strBindingDescription))

        strBindingDescription = _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Search).TableName & _
        "." & _
        _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Search).Columns(XmlDatabaseTableSearchColumns.Link).ColumnName

        strBindingDescription = _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Search).TableName & _
        "." & _
        _XmlDatabase.GetDataSet.Tables(XmlDatabaseTables.Search).Columns(XmlDatabaseTableSearchColumns.Status).ColumnName

        ' False marks the bindings as live, and SaveDatabase checks this before it detaches them
        ' again.
        DatabaseEdit = False
    End Sub

#End Region

#End Region

#Region " MenuExit_Click Exit Menu Handler "

    Private Sub MenuItem_Exit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_Exit.Click
        Me.Close()
    End Sub

#End Region

#Region " Run Search Menu Handler "

    Private Sub MenuItem_Run_Search_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_Run_Search.Click

        ' Running a search and launching downloads both go through DoMenuAction, and only the
        ' action passed to it differs.
        DoMenuAction(Actions.Download)

    End Sub

#End Region

#Region " Save Database Menu Handler "

    Private Sub MenuItem_Save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_Save.Click

        ' The menu item only delegates, so other code can start a save through SaveDatabase as
        ' well.
        SaveDatabase()

    End Sub

    Private Sub SaveDatabase()

        ' The message is set even when a save is already running and the block below is skipped.
        StatusBarPanel_Message.Text = "Saving"

        ' While DatabaseEdit is True, the bindings are already released and a save is assumed to
        ' be in progress, so a second click starts nothing new.
        If DatabaseEdit = False Then
            ' The bindings are detached and DatabaseEdit is set before the threaded save starts.
            ' The menus are then refreshed with that state, and rebinding is left to the updater's
            ' ready handler.
            ReleaseDatabindings()
            SetEnabledDisabledMenus()
            _XmlDatabase.SaveThreading()
        End If

    End Sub

    Private Sub ReleaseDatabindings()

        ' Setting DataSource to Nothing unbinds each grid; the text boxes and the numeric control
        ' need their Binding objects cleared separately.
        DataGrid_Sites.DataSource = Nothing
        DataGrid_Links.DataSource = Nothing
        DataGrid_Errors.DataSource = Nothing
        DataGrid_Search.DataSource = Nothing

        Me.TextBox_Address.DataBindings.Clear()
        Me.TextBox_LinkPatternToFollow.DataBindings.Clear()
        Me.TextBox_LinkPatternToFind.DataBindings.Clear()
        Me.NumericUpDown_LevelsToSeek.DataBindings.Clear()

        ' True tells both SaveDatabase and the updater's ready handler that the controls are
        ' currently detached from the DataSet.
        DatabaseEdit = True

    End Sub

#End Region

#Region " Launch Downloads Menu Handler "

    Private Sub MenuItem_Launch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_Launch.Click
        DoMenuAction(Actions.Launch)

    End Sub

#End Region

#End Region

#Region " Drawing Data "

#Region " Windows Form Designer Drawing "

#Region " Main Designer Draw "

#End Region

#End Region

#End Region

End Class
