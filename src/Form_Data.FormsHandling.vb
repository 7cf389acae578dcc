' Drives the data window's grids and its download actions. Column styles are built for each grid
' from the XML database's table and column names, and each grid's Paint handler widens its columns
' to fit header and cell text while that grid's Calculated flag is False. Remove all, site error
' removal, optimize and import follow one sequence: skip when DatabaseEdit is True, release data
' bindings, refresh menu states, then hand the work to a threaded method on _XmlDatabase. Search
' results are downloaded by appending a FileDownloader to _FileDownloader, with FD_Aborted,
' FD_Paused and the rows of ListView_FileDownloads kept index for index with it, so row i,
' downloader i and flag i describe the same download.
Imports System.Xml
Imports System.Threading
Imports System.IO

Partial Public Class Form_Data
    Inherits System.Windows.Forms.Form


#Region " Forms handling "


    ''' <summary>
    ''' Gives each of the four grids one DataGridTableStyle whose MappingName is its table's name,
    ''' so the grid applies the style when bound to that table. Column names are read from the
    ''' DataSet through the column enums rather than written as literals. Every column starts at
    ''' width 120 until the Paint-driven sizing replaces it.
    ''' </summary>
    Private Sub SetDatagridsColumnsCaptions()

        ' Cleared first so that a repeated call starts from an empty collection instead of adding
        ' a second style with the same mapping name.
        DataGrid_Sites.TableStyles.Clear()
        Dim _Dgs As New DataGridTableStyle
        Dim _NewColStyle As DataGridTextBoxColumn = New DataGridTextBoxColumn

        _Dgs.MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Sites).TableName
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Sites).Columns(XmlDatabaseTableSitesColumns.SiteID).ColumnName
            .HeaderText = "Site id"
            .Width = 120
        End With
        ' Styles are added in the table's column order because SetDatagridColumnWidthByDrawSize
        ' pairs style index i with table column i. Reordering the styles here sends each measured
        ' width to a different column.
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Sites).Columns(XmlDatabaseTableSitesColumns.Address).ColumnName
            .HeaderText = "Address"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Sites).Columns(XmlDatabaseTableSitesColumns.LinkPatternToFollow).ColumnName
            .HeaderText = "Link pattern to follow"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Sites).Columns(XmlDatabaseTableSitesColumns.LinkPatternToFind).ColumnName
            .HeaderText = "Link pattern to find"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Sites).Columns(XmlDatabaseTableSitesColumns.LevelsToSeek).ColumnName
            .HeaderText = "Levels to seek"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        DataGrid_Sites.TableStyles.Add(_Dgs)


        DataGrid_Links.TableStyles.Clear()
        _Dgs = New DataGridTableStyle

        _Dgs.MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Links).TableName
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Links).Columns(XmlDatabaseTableLinksColumns.SiteID).ColumnName
            .HeaderText = "Site id"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Links).Columns(XmlDatabaseTableLinksColumns.LinkID).ColumnName
            .HeaderText = "Link id"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Links).Columns(XmlDatabaseTableLinksColumns.Link).ColumnName
            .HeaderText = "Link"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Links).Columns(XmlDatabaseTableLinksColumns.DateTime).ColumnName
            .HeaderText = "Date"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Links).Columns(XmlDatabaseTableLinksColumns.Status).ColumnName
            .HeaderText = "Status"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        DataGrid_Links.TableStyles.Add(_Dgs)


        DataGrid_Errors.TableStyles.Clear()
        _Dgs = New DataGridTableStyle

        _Dgs.MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Errors).TableName
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Errors).Columns(XmlDatabaseTableErrorsColumns.SiteID).ColumnName
            .HeaderText = "Site id"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Errors).Columns(XmlDatabaseTableErrorsColumns.LinkID).ColumnName
            .HeaderText = "Link id"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Errors).Columns(XmlDatabaseTableErrorsColumns.Page).ColumnName
            .HeaderText = "Page"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Errors).Columns(XmlDatabaseTableErrorsColumns.Link).ColumnName
            .HeaderText = "Link"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Errors).Columns(XmlDatabaseTableErrorsColumns.ErrorMessage).ColumnName
            .HeaderText = "Error message"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Errors).Columns(XmlDatabaseTableErrorsColumns.DateTime).ColumnName
            .HeaderText = "Date"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Errors).Columns(XmlDatabaseTableErrorsColumns.LinkPatternToFollow).ColumnName
            .HeaderText = "Link pattern to follow"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Errors).Columns(XmlDatabaseTableErrorsColumns.LinkPatternToFind).ColumnName
            .HeaderText = "Link pattern to find"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Errors).Columns(XmlDatabaseTableErrorsColumns.ErrorLevel).ColumnName
            .HeaderText = "Levels to seek"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        DataGrid_Errors.TableStyles.Add(_Dgs)


        DataGrid_Search.TableStyles.Clear()
        _Dgs = New DataGridTableStyle

        _Dgs.MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Search).TableName
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Search).Columns(XmlDatabaseTableSearchColumns.SiteID).ColumnName
            .HeaderText = "Site id"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Search).Columns(XmlDatabaseTableSearchColumns.LinkID).ColumnName
            .HeaderText = "Link id"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Search).Columns(XmlDatabaseTableSearchColumns.Link).ColumnName
            .HeaderText = "Link"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Search).Columns(XmlDatabaseTableSearchColumns.DateTime).ColumnName
            .HeaderText = "Date"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        _NewColStyle = New DataGridTextBoxColumn
        With _NewColStyle
            .MappingName = _XmlDatabase.GetDataSet().Tables(XmlDatabaseTables.Search).Columns(XmlDatabaseTableSearchColumns.Status).ColumnName
            .HeaderText = "Status"
            .Width = 120
        End With
        _Dgs.GridColumnStyles.Add(_NewColStyle)
        DataGrid_Search.TableStyles.Add(_Dgs)


    End Sub


    ''' <summary>
    ''' Sets every column of the grid's first table style to the widest of its header text and all
    ''' non-deleted cell texts, measured with the paint event's Graphics in the grid's font, plus 4
    ''' pixels of padding. DataTable is a table index into the DataSet. A table with more columns
    ''' than styles raises an index error, which the empty handler below swallows.
    ''' </summary>
    Private Sub SetDatagridColumnWidthByDrawSize(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs, ByVal DataGrid As DataGrid, ByVal DataTable As Integer)
        ' One-element placeholder. It is replaced below by an array sized to the column count when
        ' the table has any columns; otherwise no width is touched.
        Dim _Max() As Integer = New Integer(0) {}
        Dim _LoopCounter As Integer
        Dim _ColumnIndex As Integer
        Dim _Width As Integer

        Try
            ' Equivalent to Columns.Count > 0, so a table without columns leaves the grid
            ' unchanged.
            If _XmlDatabase.GetDataSet().Tables(DataTable).Columns.Count - 1 > -1 Then
                _Max = New Integer(_XmlDatabase.GetDataSet().Tables(DataTable).Columns.Count - 1) {}
                For _LoopCounter = 0 To _XmlDatabase.GetDataSet().Tables(DataTable).Columns.Count - 1
                    ' Header widths seed the maxima, so a column is never narrower than its
                    ' caption. Example: a header measuring 38.6 rounds to 39 and becomes 43.
                    _Max(_LoopCounter) = System.Convert.ToInt32(e.Graphics.MeasureString(DataGrid.TableStyles(0).GridColumnStyles(_LoopCounter).HeaderText, DataGrid.Font).Width()) + 4
                Next _LoopCounter
                For _LoopCounter = 0 To _XmlDatabase.GetDataSet().Tables(DataTable).Rows.Count - 1
                    ' Deleted rows are skipped because reading a field of a deleted DataRow
                    ' throws. Their old values do not count toward the width.
                    If _XmlDatabase.GetDataSet().Tables(DataTable).Rows(_LoopCounter).RowState <> Data.DataRowState.Deleted Then
                        For _ColumnIndex = 0 To _XmlDatabase.GetDataSet().Tables(DataTable).Columns.Count - 1
                            ' Convert.ToString turns DBNull into an empty string, so a null cell
                            ' measures as just the 4-pixel padding. Example: with a header seed of
                            ' 43, a cell measuring 60.2 gives 60 + 4 = 64, which replaces 43.
                            _Width = System.Convert.ToInt32(e.Graphics.MeasureString(Convert.ToString(_XmlDatabase.GetDataSet().Tables(DataTable).Rows(_LoopCounter).Item(_ColumnIndex)), DataGrid.Font).Width()) + 4
                            If _Width > _Max(_ColumnIndex) Then _Max(_ColumnIndex) = _Width
                        Next _ColumnIndex
                    End If
                Next _LoopCounter
                ' Widths are written only after all measuring is done. An exception while
                ' measuring therefore leaves every column as it was, since the catch below
                ' discards it.
                For _LoopCounter = 0 To _Max.GetUpperBound(0)
                    DataGrid.TableStyles(0).GridColumnStyles(_LoopCounter).Width = _Max(_LoopCounter)
                Next _LoopCounter
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Refresh repaints each grid at once, which runs its Paint handler. Columns are measured again
    ''' only for grids whose Calculated flag is still False.
    ''' </summary>
    Private Sub Form_Data_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        _DataGrid_Sites.Refresh()
        _DataGrid_Errors.Refresh()
        _DataGrid_Links.Refresh()
        _DataGrid_Search.Refresh()

    End Sub


#End Region
    ''' <summary>
    ''' Does nothing when CheckSearchExpression returns False. Otherwise the status text is set
    ''' under a lock on the form and, unless DatabaseEdit is True, bindings are released, menus
    ''' updated and the removal handed to the database's threaded method.
    ''' </summary>
    Private Sub Button_Remove_All_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Remove_All.Click

        If Not CheckSearchExpression() Then Return

        ' This lock excludes only other code that also locks on this form instance.
        SyncLock Me

            StatusBarPanel_Message.Text = REMOVING

            If Not DatabaseEdit Then

                ' Bindings are released and menus updated before the threaded call, the same order
                ' the other database actions here use.
                ReleaseDatabindings()
                SetEnabledDisabledMenus()

                _XmlDatabase.RemoveAllThreading()

            End If

        End SyncLock

    End Sub


    ''' <summary>
    ''' Same sequence as the remove-all click, for the errors of one site, but without the
    ''' search-expression check or the form lock. When DatabaseEdit is True, only the status text
    ''' changes.
    ''' </summary>
    Private Sub RemoveSiteErrors(ByVal SiteID As Long)

        StatusBarPanel_Message.Text = REMOVING

        If Not DatabaseEdit Then

            ReleaseDatabindings()
            SetEnabledDisabledMenus()

            _XmlDatabase.RemoveSiteErrorsThreading(SiteID)

        End If

    End Sub


    Private Sub MenuItem_Clear_Errors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_Clear_Errors.Click
        ' Routed through DoMenuAction rather than the release-bindings sequence the neighbouring
        ' database actions use.
        DoMenuAction(Actions.RemoveErrors)
    End Sub


    ''' <summary>
    ''' Reads the row counts of the errors and links binding managers. Unless DatabaseEdit is True,
    ''' it then releases bindings, updates menus and passes both counts to the threaded index
    ''' optimization.
    ''' </summary>
    Private Sub MenuItem_Optimize_Database_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_Optimize_Database.Click

        Dim _ErrorsCount As Integer
        Dim _LinksCount As Integer

        StatusBarPanel_Message.Text = "Optimizing"

        ' Counts are read while the grids are still bound, because ReleaseDatabindings runs only
        ' afterwards. The errors count is taken through the Sites grid's BindingContext, using the
        ' Errors grid's data source and member.
        _ErrorsCount = DataGrid_Sites.BindingContext.Item(DataGrid_Errors.DataSource, DataGrid_Errors.DataMember).Count
        _LinksCount = DataGrid_Links.BindingContext.Item(DataGrid_Links.DataSource, DataGrid_Links.DataMember).Count

        If Not DatabaseEdit Then

            ReleaseDatabindings()
            SetEnabledDisabledMenus()

            _XmlDatabase.OptimizeDatabaseIndexesThreading(_ErrorsCount, _LinksCount)

        End If

    End Sub


    ''' <summary>
    ''' Same flow as the optimize action, preceded by a file prompt. Cancelling the dialog leaves
    ''' the status text and the database untouched.
    ''' </summary>
    Private Sub MenuItem_Import_Database_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_Import_Database.Click

        Dim _OpenFileDialog As New OpenFileDialog
        Dim _ErrorsCount As Integer
        Dim _LinksCount As Integer

        ' Two filter entries, with XML files first, then all files.
        _OpenFileDialog.Filter = "XML Files|*.xml|All Files|*.*"
        If _OpenFileDialog.ShowDialog() <> DialogResult.OK Then Exit Sub

        StatusBarPanel_Message.Text = "Importing"

        _ErrorsCount = DataGrid_Sites.BindingContext.Item(DataGrid_Errors.DataSource, DataGrid_Errors.DataMember).Count
        _LinksCount = DataGrid_Links.BindingContext.Item(DataGrid_Links.DataSource, DataGrid_Links.DataMember).Count

        If Not DatabaseEdit Then

            ReleaseDatabindings()
            SetEnabledDisabledMenus()

            _XmlDatabase.ImportDatabaseThreading(_OpenFileDialog.FileName, _ErrorsCount, _LinksCount)

        End If

    End Sub


    ''' <summary>
    ''' Returns until _XmlDatabase exists, since the sizing reads its DataSet. While SitesCalculated
    ''' is False, every paint of the Sites grid measures all rows again.
    ''' </summary>
    Private Sub DataGrid_Sites_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataGrid_Sites.Paint
        If _XmlDatabase Is Nothing Then Exit Sub
        If Not SitesCalculated Then
            Me.SetDatagridColumnWidthByDrawSize(Me, e, _DataGrid_Sites, XmlDatabaseTables.Sites)
        End If
    End Sub


    ''' <summary>
    ''' Same rule for the Errors grid, controlled by ErrorsCalculated.
    ''' </summary>
    Private Sub DataGrid_Errors_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataGrid_Errors.Paint
        If _XmlDatabase Is Nothing Then Exit Sub
        If Not ErrorsCalculated Then
            Me.SetDatagridColumnWidthByDrawSize(Me, e, _DataGrid_Errors, XmlDatabaseTables.Errors)
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the Links grid, controlled by LinksCalculated.
    ''' </summary>
    Private Sub DataGrid_Links_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataGrid_Links.Paint
        If _XmlDatabase Is Nothing Then Exit Sub
        If Not LinksCalculated Then
            Me.SetDatagridColumnWidthByDrawSize(Me, e, _DataGrid_Links, XmlDatabaseTables.Links)
        End If
    End Sub


    ''' <summary>
    ''' Same rule for the Search grid, controlled by SearchCalculated.
    ''' </summary>
    Private Sub DataGrid_Search_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataGrid_Search.Paint
        If _XmlDatabase Is Nothing Then Exit Sub
        If Not SearchCalculated Then
            Me.SetDatagridColumnWidthByDrawSize(Me, e, _DataGrid_Search, XmlDatabaseTables.Search)
        End If
    End Sub


    ''' <summary>
    ''' The flags are cleared, the Paint handler of each grid on view is called at once with a
    ''' Graphics to measure with (Mono's DataGrid raises no Paint event), and the handlers size the
    ''' columns while the flags are false. Setting them back to True afterwards stops every later
    ''' paint, such as on resize, from measuring again. Moving the reset before the calls would skip
    ''' the sizing.
    ''' </summary>
    Private Sub MenuItem_Autofit_Columns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_Autofit_Columns.Click

        SitesCalculated = False
        ErrorsCalculated = False
        LinksCalculated = False
        SearchCalculated = False

        ' Using disposes the Graphics from CreateGraphics once measuring is done. The empty
        ' rectangle is never read, because the sizing code uses only e.Graphics to measure
        ' strings.
        Using Measure As System.Drawing.Graphics = CreateGraphics()
            Dim Args As New PaintEventArgs(Measure, System.Drawing.Rectangle.Empty)
            ' A grid that is not visible is skipped, yet its flag is still set back to True below.
            ' It therefore keeps its current widths until autofit runs while it is visible.
            If _DataGrid_Sites.Visible Then DataGrid_Sites_Paint(Me, Args)
            If _DataGrid_Errors.Visible Then DataGrid_Errors_Paint(Me, Args)
            If _DataGrid_Links.Visible Then DataGrid_Links_Paint(Me, Args)
            If _DataGrid_Search.Visible Then DataGrid_Search_Paint(Me, Args)
        End Using

        SitesCalculated = True
        ErrorsCalculated = True
        LinksCalculated = True
        SearchCalculated = True

    End Sub


    ''' <summary>
    ''' Runs the expression check on every edit; its Boolean result is not used here.
    ''' </summary>
    Private Sub TextBox_Expression_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Expression.TextChanged
        CheckSearchExpression()
    End Sub


    Private Sub MenuItem_Download_Search_Results_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_Download_Search_Results.Click
        RunFileDownloadOnSearchItems()
    End Sub


    ''' <summary>
    ''' Creates and starts one FileDownloader for the current search results, registered at the next
    ''' index of _FileDownloader with a matching list row and abort and pause flags. All of this
    ''' happens under Lock, so two calls cannot take the same index.
    ''' </summary>
    Private Sub RunFileDownloadOnSearchItems()

        SyncLock Lock

            ' The folder suffix is the index the new downloader will get. Example: with upper
            ' bound 2, folder download2 is checked, the array then grows to upper bound 3, and the
            ' downloader is stored at index 2 with id 2, leaving the new last slot empty for the
            ' next call.
            If Directory.Exists(Environment.CurrentDirectory & "\download" & _FileDownloader.GetUpperBound(0)) Then
                ' No is the default button. Declining, or a failed delete, ends the call before
                ' anything is created, and Exit Sub inside SyncLock still releases Lock.
                If MessageBox.Show("Are you sure you want to delete the existing download folder?" & ControlChars.NewLine & ControlChars.NewLine & Environment.CurrentDirectory & "\download" & _FileDownloader.GetUpperBound(0), "Download folder already exists", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    Try
                        Directory.Delete(Environment.CurrentDirectory & "\download" & _FileDownloader.GetUpperBound(0), True)
                    Catch ex As Exception
                        MessageBox.Show("Can't remove directory.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End Try
                Else
                    Exit Sub
                End If
            End If

            'grow file downloader array by 1 item
            ReDim Preserve _FileDownloader(_FileDownloader.GetUpperBound(0) + 1)
            ' The flag arrays grow under the same locks the abort code holds while reading
            ' FD_Aborted, which keeps their lengths in step with _FileDownloader.
            SyncLock lockFD_Aborted
                ReDim Preserve FD_Aborted(FD_Aborted.GetUpperBound(0) + 1)
            End SyncLock
            SyncLock lockFD_Paused
                ReDim Preserve FD_Paused(FD_Paused.GetUpperBound(0) + 1)
            End SyncLock

            'initialize new file download obj
            _FileDownloader(_FileDownloader.GetUpperBound(0) - 1) = New FileDownloader(_FileDownloader.GetUpperBound(0) - 1, _XmlDatabase.ExportSearchResults(), Environment.CurrentDirectory, _ProgramSettings.NumberOfThreads, _ProgramSettings.RetryCount, _ProgramSettings.Timeout, _ProgramSettings.MinimumFileSize, _ProgramSettings.MaximumFileSize, _ProgramSettings.UserAgent)

            'add events
            With _FileDownloader(_FileDownloader.GetUpperBound(0) - 1)
                ' Handlers are attached before Start, so any event the download raises has a
                ' handler.
                AddHandler .Progress, AddressOf FD_ProgressEventHandler
                AddHandler .Ready, AddressOf FD_ReadyEventHandler
                AddHandler .Aborted, AddressOf FD_AbortedEventHandler
                AddHandler ._Error, AddressOf FD_ErrorEventHandler
            End With

            'insert it into listview
            With Me.ListView_FileDownloads
                ' The new row has to land at the same index as the downloader, because the abort
                ' menus use the list's selected index directly as the array index. This holds only
                ' while the list has exactly one row per downloader.
                .Items.Add("?")
                .Items(_FileDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_FileDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_FileDownloader.GetUpperBound(0) - 1).SubItems.Add("0")
                .Items(_FileDownloader.GetUpperBound(0) - 1).SubItems.Add(STATUS_ACTIVE)
            End With

            'disable revert and save menus in file downloads listview
            Me.MenuItem_Revert.Enabled = False
            Me.MenuItem_Save.Enabled = False
            'disable remove all errors menu
            ContextMenu_ListviewFileErrors.MenuItems(0).Enabled = False

            IsReady = False

            _FileDownloader(_FileDownloader.GetUpperBound(0) - 1).Start()

            ' Interlocked.Increment updates the shared counter atomically. The status text is then
            ' written under a lock on the Integer type object.
            Interlocked.Increment(CurrentDownloads)
            SyncLock CurrentDownloads.GetType
                StatusBarPanel_Downloads.Text = CurrentDownloads.ToString + DOWNLOADS
            End SyncLock

            ' Menu states are refreshed last, after the download count and IsReady reflect the new
            ' download.
            SetEnabledDisabledMenus()

        End SyncLock

    End Sub


    ''' <summary>
    ''' Aborts the download of the first selected row after confirmation. Locks are taken as Lock,
    ''' then the Boolean type object, then lockFD_Aborted, the same order AbortAllFileDownloads
    ''' uses, so neither path holds a lock the other is waiting for.
    ''' </summary>
    Private Sub MenuItem_AbortFileDownload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_AbortFileDownload.Click
        SyncLock Lock
            SyncLock IsReady.GetType
                If Me.ListView_FileDownloads.SelectedIndices.Count > 0 Then
                    SyncLock lockFD_Aborted
                        ' A download already marked as aborted gets no second prompt.
                        If Not FD_Aborted(Me.ListView_FileDownloads.SelectedIndices(0)) Then
                            If MessageBox.Show("Are you sure you want to abort the download process of the selected files?", "Abort file download", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                'download can be interrupted while showing a message box, so check again
                                If Me.ListView_FileDownloads.SelectedIndices.Count > 0 Then
                                    ' Aborting only sets AbortThreads on the downloader and marks
                                    ' its flag; nothing here waits for its threads to end.
                                    _FileDownloader(Me.ListView_FileDownloads.SelectedIndices(0)).AbortThreads = True
                                    FD_Aborted(Me.ListView_FileDownloads.SelectedIndices(0)) = True
                                End If
                            End If
                        End If
                    End SyncLock
                End If
            End SyncLock
        End SyncLock
    End Sub


    Private Sub MenuItem_AbortAllFileDownloads_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_AbortAllFileDownloads.Click
        AbortAllFileDownloads(False)
    End Sub


    ''' <summary>
    ''' ForcedAbort skips the confirmation. With no download rows, nothing happens either way.
    ''' </summary>
    Private Sub AbortAllFileDownloads(ByVal ForcedAbort As Boolean)
        SyncLock Lock
            SyncLock IsReady.GetType
                If Me.ListView_FileDownloads.Items.Count > 0 Then
                    If Not ForcedAbort Then
                        If MessageBox.Show("Are you sure you want to abort all file downloads?", "Abort all file downloads", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            AbortAllFileDownloads()
                        End If
                    Else
                        AbortAllFileDownloads()
                    End If
                End If
            End SyncLock
        End SyncLock
    End Sub


    ''' <summary>
    ''' Walks every list row and aborts each downloader not yet marked, so a repeated call leaves
    ''' already aborted downloads alone. The row count serves as the bound, relying on the
    ''' one-row-per-downloader rule.
    ''' </summary>
    Private Sub AbortAllFileDownloads()
        For intLoopCount As Integer = 0 To Me.ListView_FileDownloads.Items.Count - 1
            SyncLock lockFD_Aborted
                If Not FD_Aborted(intLoopCount) Then
                    _FileDownloader(intLoopCount).AbortThreads = True
                    FD_Aborted(intLoopCount) = True
                End If
            End SyncLock
        Next intLoopCount
    End Sub


    Private Sub MenuItem_Clear_File_Errors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_Clear_File_Errors.Click
        Me.ListView_FileErrors.Items.Clear()
    End Sub


    Private Sub ListView_FileErrors_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView_FileErrors.ColumnClick

        ' Sorting is allowed only when the download list is empty. Assigning a new sorter keyed on
        ' the clicked column makes the ListView sort at once.
        If ListView_FileDownloads.Items.Count = 0 Then ListView_FileErrors.ListViewItemSorter = New ListViewItemSorter(e.Column)

    End Sub


    Private Sub ListView_FileErrors_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView_FileErrors.MouseDown

        ' Re-enables the first context menu item, which starting a download disables, once no
        ' download rows remain.
        If ListView_FileDownloads.Items.Count = 0 Then ContextMenu_ListviewFileErrors.MenuItems(0).Enabled = True

    End Sub


    Private Sub MenuItem_Copy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_Copy.Click
        ' Copies the first column's text of the first selected error row; with no selection,
        ' nothing happens.
        If ListView_FileErrors.SelectedItems.Count > 0 Then Clipboard.SetDataObject(ListView_FileErrors.SelectedItems.Item(0).SubItems(0).Text)
    End Sub


End Class
