Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Threading

Partial Public Class Form_Data
    Inherits System.Windows.Forms.Form

#Region "Download engine"

#Region "Download sites"
    ''' <summary>
    ''' Adds one downloader for a site plus its row in ListView_PageDownloads, then starts it. The
    ''' downloader slot, the list row and the PD_Aborted and PD_Paused entries all share one index,
    ''' and the abort handlers rely on that.
    ''' </summary>
    Private Sub RunSiteDownload(ByVal SiteID As Long, ByVal BaseUrl As String, ByVal LinkPatternToFollow As String, ByVal LinkPatternToFind As String, ByVal LevelsToSeek As Integer)
        ' In this file Lock is always taken before lockPD_Aborted and lockPD_Paused; keep that
        ' order when nesting them.
        SyncLock Lock
            ' Each array keeps one spare slot at the end, so the new downloader goes at
            ' GetUpperBound(0) - 1. For example, an array starting with upper bound 0 grows to 1,
            ' and the first downloader lands at index 0.
            ReDim Preserve _PageDownloader(_PageDownloader.GetUpperBound(0) + 1)
            SyncLock lockPD_Aborted
                ' PD_Aborted and PD_Paused grow in step with _PageDownloader so the same index
                ' stays valid in all three.
                ReDim Preserve PD_Aborted(PD_Aborted.GetUpperBound(0) + 1)
            End SyncLock
            SyncLock lockPD_Paused
                ReDim Preserve PD_Paused(PD_Paused.GetUpperBound(0) + 1)
            End SyncLock
            ' Pattern is True in wildcard mode, where the find box defaults to "*" rather than
            ' ".*". The last argument is therefore True when the patterns are regular expressions.
            _PageDownloader(_PageDownloader.GetUpperBound(0) - 1) = New PageDownloader(_PageDownloader.GetUpperBound(0) - 1, SiteID, BaseUrl, LinkPatternToFollow, LinkPatternToFind, LevelsToSeek, _ProgramSettings.NumberOfThreads, _ProgramSettings.RetryCount, _ProgramSettings.MinimumFileSize, _ProgramSettings.MaximumFileSize, _ProgramSettings.Timeout, _ProgramSettings.UserAgent, Not _ProgramSettings.Pattern)
            ' Handlers are attached before Start so no event from the new downloader is missed.
            With _PageDownloader(_PageDownloader.GetUpperBound(0) - 1)
                AddHandler .Aborted, AddressOf PD_AbortedEventHandler
                AddHandler .Found, AddressOf PD_FoundEventHandler
                AddHandler .Progress, AddressOf PD_ProgressEventHandler
                AddHandler .Ready, AddressOf PD_ReadyEventHandler
                AddHandler ._Error, AddressOf PD_ErrorEventHandler
            End With
            ' Row order must match slot order, because this row's index is the downloader's slot.
            ' LevelsToSeek goes in the third column, the status in the last, and the rest start at
            ' "0".
            With ListView_PageDownloads ' add site in listview
                .Items.Add(BaseUrl)
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add(LevelsToSeek.ToString)
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add(STATUS_ACTIVE)
            End With
            ' Save and Revert stay off while a download runs. SetEnabledDisabledMenus below keeps
            ' them off because CurrentDownloads is then above zero.
            MenuItem_Revert.Enabled = False
            MenuItem_Save.Enabled = False
            IsReady = False
            _PageDownloader(_PageDownloader.GetUpperBound(0) - 1).Start()
            ' The count is raised before SetEnabledDisabledMenus so the menus treat this download
            ' as running.
            Interlocked.Increment(CurrentDownloads)
            ' Same lock object as the download check in Form_Data_Closing.
            SyncLock CurrentDownloads.GetType()
                StatusBarPanel_Downloads.Text = CurrentDownloads.ToString & DOWNLOADS
            End SyncLock
            SetEnabledDisabledMenus()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Same as RunSiteDownload, but also hands Page to the downloader. Keep the slot and row
    ''' handling identical in both methods, since the abort code indexes them the same way.
    ''' </summary>
    Private Sub RunSiteDownloadErrors(ByVal SiteID As Long, ByVal BaseUrl As String, ByVal Page As String, ByVal LinkPatternToFollow As String, ByVal LinkPatternToFind As String, ByVal LevelsToSeek As Integer)
        SyncLock Lock
            ReDim Preserve _PageDownloader(_PageDownloader.GetUpperBound(0) + 1)
            SyncLock lockPD_Aborted
                ReDim Preserve PD_Aborted(PD_Aborted.GetUpperBound(0) + 1)
            End SyncLock
            SyncLock lockPD_Paused
                ReDim Preserve PD_Paused(PD_Paused.GetUpperBound(0) + 1)
            End SyncLock
            _PageDownloader(_PageDownloader.GetUpperBound(0) - 1) = New PageDownloader(_PageDownloader.GetUpperBound(0) - 1, SiteID, BaseUrl, Page, LinkPatternToFollow, LinkPatternToFind, LevelsToSeek, _ProgramSettings.NumberOfThreads, _ProgramSettings.RetryCount, _ProgramSettings.MinimumFileSize, _ProgramSettings.MaximumFileSize, _ProgramSettings.Timeout, _ProgramSettings.UserAgent, Not _ProgramSettings.Pattern)
            With _PageDownloader(_PageDownloader.GetUpperBound(0) - 1)
                AddHandler .Aborted, AddressOf PD_AbortedEventHandler
                AddHandler .Found, AddressOf PD_FoundEventHandler
                AddHandler .Progress, AddressOf PD_ProgressEventHandler
                AddHandler .Ready, AddressOf PD_ReadyEventHandler
                AddHandler ._Error, AddressOf PD_ErrorEventHandler
            End With
            With ListView_PageDownloads ' add site in listview
                .Items.Add(BaseUrl)
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add(LevelsToSeek.ToString)
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_PageDownloader.GetUpperBound(0) - 1).SubItems.Add(STATUS_ACTIVE)
            End With
            MenuItem_Revert.Enabled = False
            MenuItem_Save.Enabled = False
            IsReady = False
            _PageDownloader(_PageDownloader.GetUpperBound(0) - 1).Start()
            Interlocked.Increment(CurrentDownloads)
            SyncLock CurrentDownloads.GetType()
                StatusBarPanel_Downloads.Text = CurrentDownloads.ToString & DOWNLOADS
            End SyncLock
            SetEnabledDisabledMenus()
        End SyncLock
    End Sub

    Private Sub MenuItem_Remove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Remove.Click
        DoMenuAction(Actions.Remove)
    End Sub

#End Region

#Region "Start search"

    Private Sub MenuItem_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_About.Click
        Dim AboutForm As New Form_About
        AboutForm.ShowDialog(Me)
    End Sub

#End Region

#Region "Navigating - moving"

#Region "Buttons"
    Private Sub MenuItem_Revert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Revert.Click
        Dim dlgResult As New DialogResult
        dlgResult = MessageBox.Show("Are you sure you want to revert the changes to the database?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Select Case dlgResult
            Case Windows.Forms.DialogResult.Yes
                StatusBarPanel_Message.Text = "Reverting"
                ' Does nothing while DatabaseEdit is set, though the status text is changed either
                ' way.
                If Not DatabaseEdit Then
                    ReleaseDatabindings()
                    SetEnabledDisabledMenus()
                    _XmlDatabase.RevertThreading()
                End If
            Case Windows.Forms.DialogResult.No
        End Select
    End Sub

    Private Sub Button_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Add.Click
        SyncLock Me
            If Not DatabaseEdit Then
                ' In an empty grid (CurrentRowIndex = -1) the edit boxes are enabled first so the
                ' new row can be typed in.
                If DataGrid_Sites.CurrentRowIndex = -1 Then ' when in insert-mode make textboxes editable so you can enter a new row
                    TextBox_Address.Enabled = True
                    TextBox_LinkPatternToFollow.Enabled = True
                    TextBox_LinkPatternToFind.Enabled = True
                    NumericUpDown_LevelsToSeek.Enabled = True
                End If
                ' Mono's DataGrid cannot take the first row of an empty table while it is bound, so
                ' the row is added with the bindings released.
                ReleaseDatabindings()
                _XmlDatabase.AddEmptySite()
                SetDatabindings()
                ' Moves the cursor to the last row, which is the one AddEmptySite just added.
                DataGrid_Sites.CurrentRowIndex = _
                    DataGrid_Sites.BindingContext(DataGrid_Sites.DataSource, DataGrid_Sites.DataMember).Count - 1
                SetEnabledDisabledMenus()
            End If
        End SyncLock
    End Sub

    Private Sub NumericUpDown_LevelsToSeek_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_LevelsToSeek.Leave
        ' Reading Value commits any text typed into the box, so a typed level is kept when focus
        ' leaves.
        NumericUpDown_LevelsToSeek.Value = NumericUpDown_LevelsToSeek.Value
    End Sub
#End Region

#Region "Texboxes"
    Private Sub Button_Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Search.Click
        ' Validated before the lock, so a rejected expression never releases the bindings.
        If CheckSearchExpression() Then
            SyncLock Me
                If Not DatabaseEdit Then
                    StatusBarPanel_Message.Text = "Searching"

                    ReleaseDatabindings()
                    SetEnabledDisabledMenus()
                    If RadioButton_New_Result_Group.Checked Then
                        _XmlDatabase.SearchLinksThreading(TextBox_Expression.Text)
                    Else
                        _XmlDatabase.SearchInsideLinksThreading(TextBox_Expression.Text)
                    End If
                End If
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' Returns False and shows the error icon when a wildcard sits in the middle or an apostrophe
    ''' appears. Otherwise it clears the icon and returns True.
    ''' </summary>
    Private Function CheckSearchExpression() As Boolean
        With _ErrorProvider
            .SetIconAlignment(TextBox_Expression, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(TextBox_Expression, 2)
            .BlinkStyle = ErrorBlinkStyle.NeverBlink
        End With
        ' Only text of three or more characters can hold a wildcard with a character on each side.
        ' "*?[*]?*" matches a literal * with at least one character before and after it: "ab*c"
        ' fails, while "*abc" and "abc*" pass. The next check does the same for %.
        If TextBox_Expression.Text.Length > 2 Then
            If TextBox_Expression.Text Like "*?[*]?*" Then
                _ErrorProvider.SetError(TextBox_Expression, "Wildcards cannot be used in the middle of the search expression.")
                Return False
            ElseIf TextBox_Expression.Text Like "*?%?*" Then
                _ErrorProvider.SetError(TextBox_Expression, "Wildcards cannot be used in the middle of the search expression.")
                Return False
            End If
        End If
        ' Checked regardless of length, so even a lone "'" is refused.
        If TextBox_Expression.Text Like "*'*" Then
            _ErrorProvider.SetError(TextBox_Expression, "Search expression cannot contain any ""'"" characters.")
            Return False
        End If
        _ErrorProvider.SetError(TextBox_Expression, "")
        Return True
    End Function
#End Region

#End Region

#Region "All listviews"

    Private Sub SetLaunchedStatus(ByVal TableToUpdate As Integer, ByVal LinkID As Long)
        _XmlDatabase.UpdateStatus(TableToUpdate, LinkID, "Launched")
    End Sub

    ''' <summary>
    ''' Shows the row count of the grid or list on the selected tab. Any exception is swallowed and
    ''' leaves the previous text in place.
    ''' </summary>
    Private Sub UpdateObjectCountPanel()
        Try
            Select Case TabControl_Data.SelectedIndex
                Case Tabs.Sites
                    StatusBarPanel_Objects.Text = DataGrid_Sites.BindingContext(DataGrid_Sites.DataSource, DataGrid_Sites.DataMember).Count.ToString & " objects"
                Case Tabs.Errors
                    StatusBarPanel_Objects.Text = DataGrid_Sites.BindingContext(DataGrid_Errors.DataSource, DataGrid_Errors.DataMember).Count.ToString & " objects"
                Case Tabs.FileErrors
                    StatusBarPanel_Objects.Text = ListView_FileErrors.Items.Count.ToString & " objects"
                Case Tabs.Links
                    StatusBarPanel_Objects.Text = DataGrid_Links.BindingContext(DataGrid_Links.DataSource, DataGrid_Links.DataMember).Count.ToString & " objects"
                Case Tabs.Search
                    StatusBarPanel_Objects.Text = DataGrid_Search.BindingContext(DataGrid_Search.DataSource, DataGrid_Search.DataMember).Count.ToString & " objects"
                Case Tabs.Downloads

                    StatusBarPanel_Objects.Text = "0 objects"
            End Select
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Datagrids"

#End Region

#Region "Search options"
#End Region

#Region "Actions"
#End Region

#Region "Form handles"

    ''' <summary>
    ''' Closing is refused, in this order, while the database loads, while downloads run, during a
    ''' database edit, or when the save prompt is cancelled.
    ''' </summary>
    Private Sub Form_Data_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        SyncLock DBLoading.GetType()
            If DBLoading Then e.Cancel = True
        End SyncLock
        If e.Cancel Then Exit Sub
        SyncLock CurrentDownloads.GetType()
            If CurrentDownloads > 0 Then
                ' AbortAllDownloads without parentheses is a call, so the user is asked first and
                ' its Boolean result goes to AbortAllFileDownloads. Closing stays cancelled either
                ' way, and the user must close again once downloads end.
                AbortAllFileDownloads(AbortAllDownloads)
                e.Cancel = True
            End If
        End SyncLock
        If e.Cancel Then Exit Sub

        If SaveAndExit = False Then
            If DatabaseEdit Then
                e.Cancel = True
            ElseIf _XmlDatabase.Changed Then
                Dim dlgResult As New DialogResult
                dlgResult = MessageBox.Show("Do you want to save the changes to the database?", Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                Select Case dlgResult
                    Case Windows.Forms.DialogResult.Yes
                        ' The close is cancelled while SaveDatabase runs. SaveAndExit makes the
                        ' next close skip this whole prompt block.
                        SaveAndExit = True
                        SaveDatabase()
                        e.Cancel = True
                    ' No lets the form close without saving.
                    Case Windows.Forms.DialogResult.No
                    Case Windows.Forms.DialogResult.Cancel
                        e.Cancel = True
                    Case Windows.Forms.DialogResult.Abort, Windows.Forms.DialogResult.Retry, Windows.Forms.DialogResult.Ignore
                End Select
            End If
        End If
    End Sub

    Private Sub MenuItem_Abort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Abort.Click
        ' Lock order here is Lock, then IsReady's type, then lockPD_Aborted, the same as in
        ' AbortAllDownloads.
        SyncLock Lock
            SyncLock IsReady.GetType()
                If ListView_PageDownloads.SelectedIndices.Count > 0 Then
                    SyncLock lockPD_Aborted
                        ' A row already aborted is not asked about again. The selection is checked
                        ' again after the dialog, since it may change while the message box is
                        ' open. The selected row index is the downloader's slot.
                        If Not PD_Aborted(ListView_PageDownloads.SelectedIndices(0)) _
                        AndAlso MessageBox.Show("Are you sure you want to abort the download process of the selected site?", "Abort site download", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes _
                        AndAlso ListView_PageDownloads.SelectedIndices.Count > 0 Then
                            _PageDownloader(ListView_PageDownloads.SelectedIndices(0)).AbortThreads = True
                            PD_Aborted(ListView_PageDownloads.SelectedIndices(0)) = True
                        End If
                    End SyncLock
                End If
            End SyncLock
        End SyncLock
    End Sub

    Private Sub TabControl_Data_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl_Data.SelectedIndexChanged
        SyncLock Me
            SetEnabledDisabledMenus()
        End SyncLock
    End Sub
    ''' <summary>
    ''' There are three states. During a database edit nearly everything is off. While downloads
    ''' run, Save, Revert, Optimize and Import are off. When idle, Revert is on only with unsaved
    ''' changes and Optimize only without them. Per-tab actions then follow the current row.
    ''' </summary>
    Private Sub SetEnabledDisabledMenus()
        If DatabaseEdit Then
            MenuItem_Save.Enabled = False
            MenuItem_Revert.Enabled = False
            MenuItem_Import_Database.Enabled = False
            MenuItem_Exit.Enabled = False
            MenuItem_Remove.Enabled = False
            MenuItem_Clear_Errors.Enabled = False
            MenuItem_Autofit_Columns.Enabled = False
            MenuItem_Run_Search.Enabled = False
            MenuItem_Launch.Enabled = False
            MenuItem_Optimize_Database.Enabled = False
            MenuItem_Download_Search_Results.Enabled = False
            Button_Add.Enabled = False
            Button_Search.Enabled = False
            Button_Remove_All.Enabled = False
        ElseIf CurrentDownloads > 0 Then
            MenuItem_Save.Enabled = False
            MenuItem_Revert.Enabled = False
            MenuItem_Exit.Enabled = True
            MenuItem_Autofit_Columns.Enabled = True
            Button_Search.Enabled = True
            Button_Remove_All.Enabled = True
            MenuItem_Optimize_Database.Enabled = False
            MenuItem_Import_Database.Enabled = False
            CheckSiteItemCount()
        Else
            MenuItem_Save.Enabled = True
            MenuItem_Exit.Enabled = True
            Button_Search.Enabled = True
            Button_Remove_All.Enabled = True
            ' If _XmlDatabase is Nothing, Optimize and Revert keep their previous state.
            If _XmlDatabase IsNot Nothing AndAlso Not _XmlDatabase.Changed Then
                MenuItem_Optimize_Database.Enabled = True
                MenuItem_Revert.Enabled = False
            ElseIf _XmlDatabase IsNot Nothing Then
                MenuItem_Optimize_Database.Enabled = False
                MenuItem_Revert.Enabled = True
            End If
            MenuItem_Import_Database.Enabled = True
            CheckSiteItemCount()
        End If
        If Not DatabaseEdit Then
            ' Mono's DataGrid throws at the next key while a grid left empty holds the focus.
            For Each Grid As DataGrid In New DataGrid() {DataGrid_Sites, DataGrid_Errors, DataGrid_Links, DataGrid_Search}
                If Grid.ContainsFocus AndAlso GridRowIndex(Grid) = -1 Then TabControl_Data.Focus()
            Next
            Select Case TabControl_Data.SelectedIndex
                Case Tabs.Sites
                    If GridRowIndex(DataGrid_Sites) > -1 Then
                        ' Sites cannot be removed while any download runs.
                        If CurrentDownloads > 0 Then ' also disable actions for current datagrid
                            MenuItem_Remove.Enabled = False
                        Else
                            MenuItem_Remove.Enabled = True
                        End If
                        ' With exactly ten downloads running, no new run can be started from this
                        ' tab.
                        If CurrentDownloads = MAX_DOWNLOADS Then
                            MenuItem_Run_Search.Enabled = False
                        Else
                            MenuItem_Run_Search.Enabled = True
                        End If
                        MenuItem_Launch.Enabled = True
                        MenuItem_Clear_Errors.Enabled = True
                        MenuItem_Autofit_Columns.Enabled = True
                        MenuItem_Download_Search_Results.Enabled = False
                    Else
                        MenuItem_Autofit_Columns.Enabled = False
                        DisableDatagridActionMenus()
                    End If
                Case Tabs.Errors
                    If GridRowIndex(DataGrid_Errors) > -1 Then
                        If CurrentDownloads = MAX_DOWNLOADS Then
                            MenuItem_Run_Search.Enabled = False
                        Else
                            MenuItem_Run_Search.Enabled = True
                        End If
                        MenuItem_Launch.Enabled = True
                        MenuItem_Remove.Enabled = True
                        MenuItem_Clear_Errors.Enabled = False
                        MenuItem_Autofit_Columns.Enabled = True
                        MenuItem_Download_Search_Results.Enabled = False
                    Else
                        MenuItem_Autofit_Columns.Enabled = False
                        DisableDatagridActionMenus()
                    End If
                Case Tabs.FileErrors
                    MenuItem_Autofit_Columns.Enabled = False
                    DisableDatagridActionMenus()
                Case Tabs.Links
                    If GridRowIndex(DataGrid_Links) > -1 Then
                        MenuItem_Run_Search.Enabled = False
                        MenuItem_Launch.Enabled = True
                        MenuItem_Remove.Enabled = True
                        MenuItem_Clear_Errors.Enabled = False
                        MenuItem_Autofit_Columns.Enabled = True
                        MenuItem_Download_Search_Results.Enabled = False
                    Else
                        MenuItem_Autofit_Columns.Enabled = False
                        DisableDatagridActionMenus()
                    End If
                Case Tabs.Search
                    If GridRowIndex(DataGrid_Search) > -1 Then
                        If CurrentDownloads = MAX_DOWNLOADS Then
                            MenuItem_Download_Search_Results.Enabled = False
                        Else
                            MenuItem_Download_Search_Results.Enabled = True
                        End If
                        MenuItem_Run_Search.Enabled = False
                        MenuItem_Launch.Enabled = True
                        MenuItem_Remove.Enabled = True
                        MenuItem_Autofit_Columns.Enabled = True
                        MenuItem_Clear_Errors.Enabled = False
                    Else
                        MenuItem_Autofit_Columns.Enabled = False
                        MenuItem_Download_Search_Results.Enabled = False
                        DisableDatagridActionMenus()
                    End If
                Case Tabs.Downloads
                    MenuItem_Autofit_Columns.Enabled = False
                    DisableDatagridActionMenus()
            End Select
        End If
        ' Counts and grids are refreshed on every call, even during a database edit.
        UpdateObjectCountPanel()
        DataGrid_Sites.Refresh()
        DataGrid_Errors.Refresh()
        DataGrid_Links.Refresh()
        DataGrid_Search.Refresh()
    End Sub

    Private Sub DisableDatagridActionMenus()
        MenuItem_Remove.Enabled = False
        MenuItem_Run_Search.Enabled = False
        MenuItem_Launch.Enabled = False
        MenuItem_Clear_Errors.Enabled = False
        MenuItem_Download_Search_Results.Enabled = False
    End Sub

    ''' <summary>
    ''' The grid's current row, or -1 while the grid is unbound or its table is empty. Mono's
    ''' DataGrid reports row 0 as current in an empty table, where .NET reports -1.
    ''' </summary>
    Private Function GridRowIndex(ByVal Grid As DataGrid) As Integer
        If Grid.DataSource Is Nothing OrElse BindingContext(Grid.DataSource, Grid.DataMember).Count = 0 Then Return -1
        Return Grid.CurrentRowIndex
    End Function

    Private Sub TextBox_Address_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Address.Leave
        Dim HTTPPattern As New Regex("(https?:\/\/)([a-z]|[A-Z]|[0-9]|[/.]|[~])*", RegexOptions.IgnoreCase)
        ' Text without a scheme gets the HTTP prefix.
        If Not TextBox_Address.Text Like "http://*" AndAlso Not TextBox_Address.Text Like "https://*" Then
            TextBox_Address.Text = HTTP & TextBox_Address.Text
        End If
        ' Text that still fails the pattern is reset to just the HTTP prefix.
        If Not HTTPPattern.IsMatch(TextBox_Address.Text) Then
            TextBox_Address.Text = HTTP
        End If
    End Sub

    Private Sub TextBox_LinkPatternToFind_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_LinkPatternToFind.Leave
        ' Empty text or DG_NULL becomes a match-all pattern: "*" in wildcard mode, ".*" in regular
        ' expression mode.
        If TextBox_LinkPatternToFind.Text = "" OrElse TextBox_LinkPatternToFind.Text = DG_NULL Then
            If _ProgramSettings.Pattern Then
                TextBox_LinkPatternToFind.Text = "*"
            Else
                TextBox_LinkPatternToFind.Text = ".*"
            End If
        Else
            If Not _ProgramSettings.Pattern Then
                Try
                    ' The Regex is built only to test that the pattern parses; an invalid one is
                    ' reported and reset to ".*".
                    Dim TestExpression As New Regex(TextBox_LinkPatternToFind.Text, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                Catch ae As ArgumentException
                    MessageBox.Show("Invalid regular expression: " & TextBox_LinkPatternToFind.Text, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    TextBox_LinkPatternToFind.Text = ".*"
                End Try
            End If
        End If
    End Sub

    Private Sub TextBox_LinkPatternToFollow_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_LinkPatternToFollow.Leave
        If TextBox_LinkPatternToFollow.Text = "" OrElse TextBox_LinkPatternToFollow.Text = DG_NULL Then
            TextBox_LinkPatternToFollow.Text = "http://*"
        Else
            If Not _ProgramSettings.Pattern Then
                Try
                    Dim TestExpression As New Regex(TextBox_LinkPatternToFollow.Text, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                Catch ae As ArgumentException
                    MessageBox.Show("Invalid regular expression: " & TextBox_LinkPatternToFollow.Text, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    TextBox_LinkPatternToFollow.Text = "http://*"
                End Try
            End If
        End If
    End Sub
#End Region

#Region "Downloading"
    ''' <summary>
    ''' Asks once and flags every row not yet aborted. Returns True only when rows exist and the
    ''' user confirms, otherwise False.
    ''' </summary>
    Private Function AbortAllDownloads() As Boolean
        SyncLock Lock
            SyncLock IsReady.GetType()
                If ListView_PageDownloads.Items.Count > 0 AndAlso MessageBox.Show("Are you sure you want to abort all site downloads?", "Abort all site downloads", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ' Loops over list rows, relying on row i being downloader slot i.
                    For i As Integer = 0 To ListView_PageDownloads.Items.Count - 1
                        SyncLock lockPD_Aborted
                            If PD_Aborted(i) = False Then
                                _PageDownloader(i).AbortThreads = True
                                PD_Aborted(i) = True
                            End If
                        End SyncLock
                    Next
                    Return True
                End If
            End SyncLock
        End SyncLock
    End Function

    Private Sub MenuItem_Abort_All_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Abort_All.Click
        AbortAllDownloads()
    End Sub
#End Region

#End Region
End Class
