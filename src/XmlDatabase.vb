''' <summary>
''' Keeps a web-crawl database (sites, links found, link errors and a search-results table) in an
''' ADO.NET DataSet that is loaded from and saved to an XML data file plus an XML schema file. Slow
''' operations have a public wrapper that stores its arguments in private fields and starts a
''' lowest-priority thread, which reads those fields and reports through events. Each operation
''' reports success with its own event and any exception through _Error, except imports, which use
''' DatabaseImportError. Changes are committed with AcceptChanges at load, create, save, optimize
''' and import, so Revert rolls back only to the latest of those points. OptimizeDatabaseIndexes
''' renumbers link ids and sets the Optimized flag, which makes Changed true until the next save.
''' </summary>
Public Class XmlDatabase

    ''' <summary>
    ''' Single in-memory store shared by every method and every worker thread; GetDataSet hands out
    ''' this same instance.
    ''' </summary>
    Private _Dataset As New DataSet
    Private _XmlFile As String
    Private _XmlSchemaFile As String

    ''' <summary>
    ''' Fields from here to _DatabaseFileToImport carry arguments from the public *Threading methods
    ''' to their workers; the worker reads the field when it runs, not when the wrapper is called.
    ''' </summary>
    Private _SiteID As Long
    Private _TableToRemoveFrom As Integer
    Private _SiteIDToRemove As Long
    Private _Expression As String
    ''' <summary>
    ''' Link-id thresholds used by OptimizeDatabaseIndexes to decide whether to renumber, and by
    ''' ImportDatabase as the first id for imported rows.
    ''' </summary>
    Private _ErrorsMaxLinkID As Long
    Private _LinksMaxLinkID As Long
    Private _DatabaseFileToImport As String

    'if optimized then database xml file was changed
    Private Optimized As Boolean

    ''' <summary>
    ''' True after an optimize even though the optimize leaves HasChanges false; Save resets the
    ''' flag.
    ''' </summary>
    Public ReadOnly Property Changed() As Boolean
        Get
            If Optimized Then
                Return True
            Else
                Return _Dataset.HasChanges()
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the live DataSet, so any edit made through it counts toward Changed and is written
    ''' by Save.
    ''' </summary>
    Public ReadOnly Property GetDataSet() As DataSet
        Get
            Return _Dataset
        End Get
    End Property

    ''' <summary>
    ''' Every event is raised on whichever thread ran the operation, usually a worker thread, so
    ''' handlers that touch UI must marshal back themselves.
    ''' </summary>
    Public Event Saved(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DatabaseImportError(ByVal sender As Object, ByVal e As XmlDatabaseErrorEventArgs)
    Public Event Loaded(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DatabaseImportDone(ByVal sender As Object, ByVal e As EventArgs)
    Public Event _Error(ByVal sender As Object, ByVal e As XmlDatabaseErrorEventArgs)
    Public Event OptimizeDone(ByVal sender As Object, ByVal e As EventArgs)
    Public Event RemoveSiteErrorsDone(ByVal sender As Object, ByVal e As EventArgs)
    Public Event RemoveAllDone(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Removed(ByVal sender As Object, ByVal e As EventArgs)
    Public Event RevertDone(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SearchDone(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Table and column names used to build and query the schema; ERROR_LEVEL is not referenced in
    ''' this class.
    ''' </summary>
    Private Const SITES As String = "sites"
    Private Const SITE_ADDRESS As String = "address"
    Private Const LINK_PATTERN_TO_FOLLOW As String = "linkpatterntofollow"
    Private Const LINK_PATTERN_TO_FIND As String = "linkpatterntofind"
    Private Const LEVELS_TO_SEEK As String = "levelstoseek"
    Private Const ERRORS As String = "errors"
    Private Const ERROR_MESSAGE As String = "message"
    Private Const ERROR_LEVEL As String = "levelstoseek"
    Private Const SEARCH As String = "search"
    Private Const _DATETIME As String = "datetime"
    Private Const LINKS As String = "links"
    Private Const _LINK As String = "link"
    Private Const PAGE As String = "page"
    Private Const _STATUS As String = "status"
    Private Const SITE_ID As String = "siteid"
    Private Const LINK_ID As String = "linkid"
    ''' <summary>
    ''' Sort order passed to Select so results come back by link text ascending.
    ''' </summary>
    Private Const ORDERBY As String = "link ASC"

    ''' <summary>
    ''' Only stores the two file paths; nothing is read until LoadThreading or CreateDatabaseFiles
    ''' runs.
    ''' </summary>
    Public Sub New(ByVal XmlFile As String, ByVal XmlSchemaFile As String)
        _XmlFile = XmlFile
        _XmlSchemaFile = XmlSchemaFile
    End Sub

    Public Sub RevertThreading()
        ' Starts Revert on a background thread; the caller returns at once and learns the result
        ' through RevertDone or _Error.
        Dim t As New Threading.Thread(AddressOf Revert)
        t.Priority = Threading.ThreadPriority.Lowest
        t.Start()
    End Sub

    Private Sub Revert()
        Try
            ' Rolls back to the state at the last AcceptChanges, which includes the one made by an
            ' optimize or import, so those operations cannot be undone here.
            _Dataset.RejectChanges()
            Dim e As New EventArgs
            RaiseEvent RevertDone(Me, e)
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try
    End Sub

    Public Sub LoadThreading()
        Dim t As New Threading.Thread(AddressOf Load)
        t.Priority = Threading.ThreadPriority.Lowest
        t.Start()
    End Sub

    Private Sub Load()
        Try
            ' The schema is read first so column types, keys and constraints exist before the data
            ' is loaded into them.
            _Dataset.ReadXmlSchema(_XmlSchemaFile)
            _Dataset.ReadXml(_XmlFile)
            ' Marks the loaded rows unchanged so Changed starts out false.
            _Dataset.AcceptChanges()
            Dim e As New EventArgs
            RaiseEvent Loaded(Me, e)
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try
    End Sub

    Public Sub SaveThreading()
        Dim t As New Threading.Thread(AddressOf Save)
        t.Priority = Threading.ThreadPriority.Lowest
        t.Start()
    End Sub

    Private Sub Save()
        Try
            ' Search results are never persisted: the table is emptied before writing.
            _Dataset.Tables(XmlDatabaseTables.Search).Clear()
            ' Commits pending edits, so rows marked deleted are dropped and do not appear in the
            ' written file.
            _Dataset.AcceptChanges()
            ' The schema is rewritten on every save, keeping the key, unique and foreign-key
            ' settings for the next Load.
            _Dataset.WriteXmlSchema(_XmlSchemaFile)
            _Dataset.WriteXml(_XmlFile)
            Optimized = False
            Dim e As New EventArgs
            RaiseEvent Saved(Me, e)
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the empty schema in _Dataset and then writes it through Save, producing both files;
    ''' Save runs even if building the tables failed.
    ''' </summary>
    Public Sub CreateDatabaseFiles()

        'create tables
        Try
            With _Dataset
                .Namespace = "wsdatabase"
                .DataSetName = "wsdatabase"

                ' Tables are added in the order sites, links, errors, search; the later lookups
                ' that use XmlDatabaseTables values address tables by position, so they depend on
                ' this order.
                .Tables.Add(SITES)
                .Tables(SITES).Columns.Add(SITE_ID, Type.GetType("System.Int64"))
                .Tables(SITES).Columns.Add(SITE_ADDRESS)
                .Tables(SITES).Columns.Add(LINK_PATTERN_TO_FOLLOW)
                .Tables(SITES).Columns.Add(LINK_PATTERN_TO_FIND)
                .Tables(SITES).Columns.Add(LEVELS_TO_SEEK, Type.GetType("System.Int32"))

                .Tables.Add(LINKS)
                .Tables(XmlDatabaseTables.Links).Columns.Add(SITE_ID, Type.GetType("System.Int64"))
                .Tables(XmlDatabaseTables.Links).Columns.Add(LINK_ID, Type.GetType("System.Int64"))
                .Tables(XmlDatabaseTables.Links).Columns.Add(_LINK)
                .Tables(XmlDatabaseTables.Links).Columns.Add(_DATETIME, Type.GetType("System.DateTime"))
                .Tables(XmlDatabaseTables.Links).Columns.Add(_STATUS)

                .Tables.Add(ERRORS)
                .Tables(XmlDatabaseTables.Errors).Columns.Add(SITE_ID, Type.GetType("System.Int64"))
                .Tables(XmlDatabaseTables.Errors).Columns.Add(LINK_ID, Type.GetType("System.Int64"))
                .Tables(XmlDatabaseTables.Errors).Columns.Add(PAGE)
                .Tables(XmlDatabaseTables.Errors).Columns.Add(_LINK)
                .Tables(XmlDatabaseTables.Errors).Columns.Add(ERROR_MESSAGE)
                .Tables(XmlDatabaseTables.Errors).Columns.Add(_DATETIME, Type.GetType("System.DateTime"))
                .Tables(XmlDatabaseTables.Errors).Columns.Add(LINK_PATTERN_TO_FOLLOW)
                .Tables(XmlDatabaseTables.Errors).Columns.Add(LINK_PATTERN_TO_FIND)
                .Tables(XmlDatabaseTables.Errors).Columns.Add(LEVELS_TO_SEEK, Type.GetType("System.Int32"))

                .Tables.Add(SEARCH)
                .Tables(XmlDatabaseTables.Search).Columns.Add(SITE_ID, Type.GetType("System.Int64"))
                .Tables(XmlDatabaseTables.Search).Columns.Add(LINK_ID, Type.GetType("System.Int64"))
                .Tables(XmlDatabaseTables.Search).Columns.Add(_LINK)
                .Tables(XmlDatabaseTables.Search).Columns.Add(_DATETIME, Type.GetType("System.DateTime"))
                .Tables(XmlDatabaseTables.Search).Columns.Add(_STATUS)

                'create primary keys
                Dim cols(0) As DataColumn 'array of columns
                ' Each table has a single-column key: sites by siteid and the other three by
                ' linkid; the same array is reused because the PrimaryKey setter takes the columns
                ' it is given.
                cols(0) = .Tables(SITES).Columns(SITE_ID)
                .Tables(SITES).PrimaryKey = cols

                cols(0) = .Tables(LINKS).Columns(LINK_ID)
                .Tables(LINKS).PrimaryKey = cols

                cols(0) = .Tables(ERRORS).Columns(LINK_ID)
                .Tables(ERRORS).PrimaryKey = cols

                cols(0) = .Tables(SEARCH).Columns(LINK_ID)
                .Tables(SEARCH).PrimaryKey = cols

                'create relations and foreign key constraints
                Dim fk As ForeignKeyConstraint

                ' ForeignKeyConstraint defaults to cascading deletes, so deleting a site also
                ' deletes its links and errors, and deleting a link also deletes its search row.
                fk = New ForeignKeyConstraint( _
                    "ConstFkSitesLinks", _
                    .Tables(SITES).Columns(SITE_ID), _
                    .Tables(LINKS).Columns(SITE_ID))
                .Tables(LINKS).Constraints.Add(fk)

                fk = New ForeignKeyConstraint( _
                    "ConstFkSitesErrors", _
                    .Tables(SITES).Columns(SITE_ID), _
                    .Tables(ERRORS).Columns(SITE_ID))
                .Tables(ERRORS).Constraints.Add(fk)

                ' Search rows must reference an existing linkid in links, which is why searches
                ' only copy rows taken from the links table.
                fk = New ForeignKeyConstraint( _
                    "ConstPriLinksSearch", _
                    .Tables(LINKS).Columns(LINK_ID), _
                    .Tables(SEARCH).Columns(LINK_ID))
                .Tables(SEARCH).Constraints.Add(fk)

                'auto increments
                .Tables(XmlDatabaseTables.Sites).Columns(XmlDatabaseTableSitesColumns.SiteID).AutoIncrement = True
                ' Search.linkid is not auto-incremented because its values always come from copied
                ' links rows.
                .Tables(XmlDatabaseTables.Links).Columns(XmlDatabaseTableLinksColumns.LinkID).AutoIncrement = True
                .Tables(XmlDatabaseTables.Errors).Columns(XmlDatabaseTableErrorsColumns.LinkID).AutoIncrement = True

                ' A unique link column makes adding the same URL twice throw ConstraintException,
                ' which AddLink, AddError and ImportDatabase treat as a duplicate to skip.
                .Tables(XmlDatabaseTables.Links).Columns(XmlDatabaseTableLinksColumns.Link).Unique = True
                .Tables(XmlDatabaseTables.Errors).Columns(XmlDatabaseTableErrorsColumns.Link).Unique = True
                .Tables(XmlDatabaseTables.Search).Columns(XmlDatabaseTableSearchColumns.Link).Unique = True

                'allownulls
                .Tables(SITES).Columns(SITE_ID).AllowDBNull = False
                .Tables(SITES).Columns(SITE_ADDRESS).AllowDBNull = False
                .Tables(SITES).Columns(LINK_PATTERN_TO_FOLLOW).AllowDBNull = False
                .Tables(SITES).Columns(LINK_PATTERN_TO_FIND).AllowDBNull = False
                .Tables(SITES).Columns(LEVELS_TO_SEEK).AllowDBNull = False

                .Tables(LINKS).Columns(SITE_ID).AllowDBNull = False
                .Tables(LINKS).Columns(LINK_ID).AllowDBNull = False
                .Tables(LINKS).Columns(_DATETIME).AllowDBNull = False
                .Tables(LINKS).Columns(_STATUS).AllowDBNull = False

                .Tables(ERRORS).Columns(SITE_ID).AllowDBNull = False
                .Tables(ERRORS).Columns(LINK_ID).AllowDBNull = False
                .Tables(ERRORS).Columns(PAGE).AllowDBNull = False
                ' The error message is the only errors column that may be null.
                .Tables(ERRORS).Columns(ERROR_MESSAGE).AllowDBNull = True
                .Tables(ERRORS).Columns(_DATETIME).AllowDBNull = False
                .Tables(ERRORS).Columns(LINK_PATTERN_TO_FOLLOW).AllowDBNull = False
                .Tables(ERRORS).Columns(LINK_PATTERN_TO_FIND).AllowDBNull = False
                .Tables(ERRORS).Columns(LEVELS_TO_SEEK).AllowDBNull = False

                .Tables(SEARCH).Columns(SITE_ID).AllowDBNull = False
                .Tables(SEARCH).Columns(LINK_ID).AllowDBNull = False
                .Tables(SEARCH).Columns(_LINK).AllowDBNull = False
                .Tables(SEARCH).Columns(_DATETIME).AllowDBNull = False
                .Tables(SEARCH).Columns(_STATUS).AllowDBNull = False

                ' Commits the schema-building step so the new database begins with no pending
                ' changes.
                .AcceptChanges()
            End With
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try

        ' Called directly, so CreateDatabaseFiles blocks until both files are written and raises
        ' Saved on the calling thread.
        Save()
    End Sub

    ''' <summary>
    ''' Adds a site with placeholder values the user is meant to edit; siteid is filled in by
    ''' auto-increment.
    ''' </summary>
    Public Sub AddEmptySite()
        Dim r As DataRow
        Try
            r = _Dataset.Tables(XmlDatabaseTables.Sites).NewRow
            With r
                .Item(XmlDatabaseTableSitesColumns.Address) = "http://"
                .Item(XmlDatabaseTableSitesColumns.LinkPatternToFollow) = "http://*"
                .Item(XmlDatabaseTableSitesColumns.LinkPatternToFind) = "*"
                .Item(XmlDatabaseTableSitesColumns.LevelsToSeek) = 1
            End With

            _Dataset.Tables(XmlDatabaseTables.Sites).Rows.Add(r)
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a found link with an auto-incremented linkid; SiteID must already exist in sites or
    ''' the foreign key throws.
    ''' </summary>
    Public Sub AddLink(ByVal SiteID As Long, ByVal Link As String, ByVal DateTime As DateTime, ByVal Status As String)
        Dim r As DataRow
        Try
            r = _Dataset.Tables(XmlDatabaseTables.Links).NewRow

            With r
                .Item(XmlDatabaseTableLinksColumns.SiteID) = SiteID
                .Item(XmlDatabaseTableLinksColumns.Link) = Link
                .Item(XmlDatabaseTableLinksColumns.DateTime) = DateTime
                .Item(XmlDatabaseTableLinksColumns.Status) = Status
            End With

            _Dataset.Tables(XmlDatabaseTables.Links).Rows.Add(r)
        Catch ex As ConstraintException
            'link already exists
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try
    End Sub

    ''' <summary>
    ''' Records a broken link together with the crawl settings in use; linkid comes from
    ''' auto-increment and duplicates of Link are skipped like in AddLink.
    ''' </summary>
    Public Sub AddError(ByVal SiteID As Long, ByVal Page As String, ByVal Link As String, _
                        ByVal ErrorMessage As String, ByVal DateTime As DateTime, _
                        ByVal LinkPatternToFollow As String, _
                        ByVal LinkPatternToFind As String, ByVal ErrorLevel As Integer)
        Dim r As DataRow
        Try
            r = _Dataset.Tables(XmlDatabaseTables.Errors).NewRow

            With r
                .Item(XmlDatabaseTableErrorsColumns.SiteID) = SiteID
                .Item(XmlDatabaseTableErrorsColumns.Page) = Page
                .Item(XmlDatabaseTableErrorsColumns.Link) = Link
                .Item(XmlDatabaseTableErrorsColumns.ErrorMessage) = ErrorMessage
                .Item(XmlDatabaseTableErrorsColumns.DateTime) = DateTime
                .Item(XmlDatabaseTableErrorsColumns.LinkPatternToFollow) = LinkPatternToFollow
                .Item(XmlDatabaseTableErrorsColumns.LinkPatternToFind) = LinkPatternToFind
                ' ErrorLevel is stored in the errors column selected by the ErrorLevel value.
                .Item(XmlDatabaseTableErrorsColumns.ErrorLevel) = ErrorLevel
            End With

            _Dataset.Tables(XmlDatabaseTables.Errors).Rows.Add(r)
        Catch ex As ConstraintException
            'link already exists
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try
    End Sub

    ''' <summary>
    ''' Removes from links every link currently listed in the search results, on a background
    ''' thread.
    ''' </summary>
    Public Sub RemoveAllThreading()
        Dim t As New Threading.Thread(AddressOf RemoveAll)
        t.Priority = Threading.ThreadPriority.Lowest
        t.Start()
    End Sub

    ''' <summary>
    ''' _SiteID is read by RemoveSiteErrors when the thread runs.
    ''' </summary>
    Public Sub RemoveSiteErrorsThreading(ByVal SiteID As Long)
        _SiteID = SiteID
        Dim t As New Threading.Thread(AddressOf RemoveSiteErrors)
        t.Priority = Threading.ThreadPriority.Lowest
        t.Start()
    End Sub

    Private Sub RemoveSiteErrors()
        Try
            ' Numeric filter, for example "siteid = 4", matching every error row of that site.
            Dim rs() As DataRow = _Dataset.Tables(XmlDatabaseTables.Errors).Select("siteid = " & _SiteID)
            'first is 0
            For i As Integer = 0 To rs.GetUpperBound(0)
                ' Delete only marks each row; it is removed from the file at the next Save, and
                ' RejectChanges can still bring it back.
                rs(i).Delete()
            Next
            Dim e As New EventArgs
            RaiseEvent RemoveSiteErrorsDone(Me, e)
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the search table with links matching a LIKE pattern; the pattern is handed over in
    ''' _Expression.
    ''' </summary>
    Public Sub SearchLinksThreading(ByVal Expression As String)
        _Expression = Expression
        Dim t As New Threading.Thread(AddressOf SearchLinks)
        t.Priority = Threading.ThreadPriority.Lowest
        t.Start()
    End Sub

    ''' <summary>
    ''' Narrows the current search results with a further LIKE pattern instead of searching all
    ''' links.
    ''' </summary>
    Public Sub SearchInsideLinksThreading(ByVal Expression As String)
        _Expression = Expression
        Dim t As New Threading.Thread(AddressOf SearchInsideLinks)
        t.Priority = Threading.ThreadPriority.Lowest
        t.Start()
    End Sub

    ''' <summary>
    ''' Runs on the caller's thread; looks up the row by primary key, so at most one row matches.
    ''' </summary>
    Public Sub UpdateStatus(ByVal TableToUpdate As Integer, _
                            ByVal LinkIDToUpdate As Long, ByVal Status As String)
        Try
            With _Dataset.Tables(TableToUpdate)
                Dim rs() As DataRow = .Select("linkid = " & LinkIDToUpdate)
                Select Case TableToUpdate
                    Case XmlDatabaseTables.Links
                        If rs.GetUpperBound(0) > -1 Then
                            rs(0).Item(XmlDatabaseTableLinksColumns.Status) = Status
                        End If
                    ' For the errors table no status is written, since the case has no statements.
                    Case XmlDatabaseTables.Errors
                    Case XmlDatabaseTables.Search
                        If rs.GetUpperBound(0) > -1 Then
                            rs(0).Item(XmlDatabaseTableSearchColumns.Status) = Status
                        End If
                End Select
            End With
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the row with this siteid from the given table on a background thread; on the sites
    ''' table the cascade also removes that site's links and errors.
    ''' </summary>
    Public Sub RemoveSiteThreading(ByVal TableToRemoveFrom As Integer, _
                                   ByVal SiteIDToRemove As Long)
        _TableToRemoveFrom = TableToRemoveFrom
        _SiteIDToRemove = SiteIDToRemove
        Dim t As New Threading.Thread(AddressOf RemoveSite)
        t.Priority = Threading.ThreadPriority.Lowest
        t.Start()
    End Sub

    Private Sub RemoveAll()
        ' Holds a copy of the search results, because each delete in links cascades into the live
        ' search table and removes rows from it during the loop.
        Dim ds As New DataSet

        Try
            'make a copy of the search table
            ds.Tables.Add(_Dataset.Tables(XmlDatabaseTables.Search).Copy)

            'find original table if link in copied table search table
            'and remove link
            Dim rs() As DataRow
            ' VB evaluates the loop bound once, so the count taken before any delete sets the
            ' number of passes, and rows are read from the unchanging copy.
            For i As Integer = 0 To _Dataset.Tables(XmlDatabaseTables.Search).Rows.Count - 1
                ' Links are found by linkid; rs(0) assumes each search row still has its links
                ' row, which the foreign key requires.
                rs = _Dataset.Tables(XmlDatabaseTables.Links).Select("linkid = '" & _
                                                    Convert.ToInt32(ds.Tables(0).Rows(i).Item(XmlDatabaseTableSearchColumns.LinkID)) & "'")
                rs(0).Delete()
            Next
            Dim e As New EventArgs
            RaiseEvent RemoveAllDone(Me, e)
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try
    End Sub

    Private Sub SearchLinks()
        Try
            _Dataset.Tables(XmlDatabaseTables.Search).Clear()  'clear previous search
            ' Single quotes are doubled so the pattern stays inside the string literal; DataTable
            ' LIKE accepts * or % as wildcards at the start or end, for example "*example*"
            ' matches any link containing example.
            Dim rs() As DataRow = _Dataset.Tables(XmlDatabaseTables.Links).Select("link LIKE '" & Replace(_Expression, "'", "''") & "'", ORDERBY)
            'first is 0
            For i As Integer = 0 To rs.GetUpperBound(0)
                ' ImportRow keeps each row's linkid and values, so every search row still points
                ' at its links row.
                _Dataset.Tables(XmlDatabaseTables.Search).ImportRow(rs(i))
            Next
            Dim e As New EventArgs
            RaiseEvent SearchDone(Me, e)
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try

    End Sub

    Public Sub SearchInsideLinks()
        Dim ds As New DataSet

        Try
            ' Filters the existing search rows, for example narrowing the results of "*example*"
            ' with "*.pdf" leaves only links containing example that end in .pdf.
            Dim rs() As DataRow = _Dataset.Tables(XmlDatabaseTables.Search).Select("link LIKE '" & Replace(_Expression, "'", "''") & "'", ORDERBY)

            'first is 0
            With ds
                ' Matches are copied out to a separate table of the same shape because the search
                ' table is cleared next.
                .Tables.Add(SEARCH)
                .Tables(0).Columns.Add(SITE_ID, Type.GetType("System.Int64"))
                .Tables(0).Columns.Add(LINK_ID, Type.GetType("System.Int64"))
                .Tables(0).Columns.Add(_LINK)
                .Tables(0).Columns.Add(_DATETIME, Type.GetType("System.DateTime"))
                .Tables(0).Columns.Add(_STATUS)
            End With
            For i As Integer = 0 To rs.GetUpperBound(0)
                ds.Tables(0).ImportRow(rs(i))
            Next

            'original table
            _Dataset.Tables(XmlDatabaseTables.Search).Rows.Clear()

            'first is 0
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                _Dataset.Tables(XmlDatabaseTables.Search).ImportRow(ds.Tables(0).Rows(i))
            Next
            ds = Nothing
            Dim e As New EventArgs
            RaiseEvent SearchDone(Me, e)
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try
    End Sub

    Private Sub RemoveSite()
        Try
            ' siteid is the sites primary key, so on that table at most one row matches; on other
            ' tables only the first match is deleted.
            Dim rs() As DataRow = _Dataset.Tables(_TableToRemoveFrom).Select("siteid = " & _
                                                                            _SiteIDToRemove.ToString() & "")
            If rs.GetUpperBound(0) > -1 Then
                rs(0).Delete()
            End If
            Dim e As New EventArgs
            RaiseEvent Removed(Me, e)
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try
    End Sub

    ''' <summary>
    ''' Synchronous delete of the row with this linkid in the given table, for example a single link
    ''' or a single error; no completion event is raised.
    ''' </summary>
    Public Sub RemoveItemByLinkID(ByVal TableToRemoveFrom As Integer, ByVal LinkIDToRemove As Long)
        Try
            Dim rs() As DataRow = _Dataset.Tables(TableToRemoveFrom).Select("linkid = " & LinkIDToRemove)
            If rs.GetUpperBound(0) > -1 Then
                rs(0).Delete()
            End If
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try
    End Sub

    ''' <summary>
    ''' The thresholds decide whether renumbering is needed: renumbering happens if any errors
    ''' linkid is at least ErrorsMaxLinkID or any links linkid is at least LinksMaxLinkID.
    ''' </summary>
    Public Sub OptimizeDatabaseIndexesThreading(ByVal ErrorsMaxLinkID As Long, ByVal LinksMaxLinkID As Long)
        _ErrorsMaxLinkID = ErrorsMaxLinkID
        _LinksMaxLinkID = LinksMaxLinkID
        Dim t As New Threading.Thread(AddressOf StartOptimizeDatabaseIndexes)
        t.Priority = Threading.ThreadPriority.Lowest
        t.Start()
    End Sub

    ''' <summary>
    ''' Wraps the private optimizer so its exceptions become _Error and success becomes
    ''' OptimizeDone.
    ''' </summary>
    Private Sub StartOptimizeDatabaseIndexes()
        Try
            OptimizeDatabaseIndexes()
            Dim e As New EventArgs
            RaiseEvent OptimizeDone(Me, e)
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent _Error(Me, ea)
        End Try
    End Sub

    ''' <summary>
    ''' Merges another database file into this one; the thresholds serve both the optimize run
    ''' before merging and the first ids given to imported rows.
    ''' </summary>
    Public Sub ImportDatabaseThreading(ByVal DatabaseFileToImport As String, _
                                       ByVal ErrorsMaxLinkID As Long, ByVal LinksMaxLinkID As Long)
        _ErrorsMaxLinkID = ErrorsMaxLinkID
        _LinksMaxLinkID = LinksMaxLinkID
        _DatabaseFileToImport = DatabaseFileToImport
        Dim t As New Threading.Thread(AddressOf ImportDatabase)
        t.Priority = Threading.ThreadPriority.Lowest
        t.Start()
    End Sub

    ''' <summary>
    ''' Public, so it can also run on the caller's thread; it then reads the fields set by the last
    ''' ImportDatabaseThreading call.
    ''' </summary>
    Public Sub ImportDatabase()


        Dim r As DataRow
        Dim rs() As DataRow
        Dim i As Integer
        Dim max As Long
        Dim dsTemp As New DataSet
        Dim oldSiteIDs(0) As Long
        Dim newSiteIDs(0) As Long

        Try

            'optimize existing database before import so search table is clear
            OptimizeDatabaseIndexes()

            with dstemp
            ' The imported file is read with this database's schema, so both share tables, column
            ' order and constraints; imported search results are discarded.
            .readXmlSchema(_XmlSchemaFile)
            .readXml(_DatabaseFileToImport)
            .Tables(XmlDatabaseTables.Search).clear
            .AcceptChanges()
            End with

            'find max id in existing database
            rs = _Dataset.Tables(XmlDatabaseTables.Sites).Select("siteid = MAX(siteid)")

            'if not empty
            If rs.GetUpperBound(0) > -1 Then max = Convert.ToInt64(rs(0).Item(XmlDatabaseTableSitesColumns.SiteID))

            'find sites
            rs = dsTemp.Tables(XmlDatabaseTables.Sites).Select("siteid > -1")

            ' With no existing sites, max stays 0 and the first imported site gets 1. Example:
            ' existing max 7 and file sites 3 and 5 become 8 and 9, with oldSiteIDs holding {3,
            ' 5} and newSiteIDs holding {8, 9}. Errors and links look up their old siteid in
            ' oldSiteIDs and take the new id at the same index. Sites go first so the foreign
            ' keys on links and errors find them. Every site in the file is added as a new
            ' row, even one whose address already exists.
            If rs.GetUpperBound(0) > -1 Then
                For i = 0 To rs.GetUpperBound(0)
                    'add site to existing database
                    r = _Dataset.Tables(XmlDatabaseTables.Sites).NewRow

                    ' Copying ItemArray brings every column across in order, which relies on both
                    ' datasets sharing one schema.
                    r.ItemArray = rs(i).ItemArray
                    ReDim Preserve oldSiteIDs(i)
                    ReDim Preserve newSiteIDs(i)
                    oldSiteIDs(i) = Convert.ToInt64(r.Item(XmlDatabaseTableSitesColumns.SiteID))
                    max += 1
                    newSiteIDs(i) = max
                    r.Item(XmlDatabaseTableSitesColumns.SiteID) = max

                    _Dataset.Tables(XmlDatabaseTables.Sites).Rows.Add(r)
                Next
            End If

            'find errors
            rs = dsTemp.Tables(XmlDatabaseTables.Errors).Select("linkid > -1", ORDERBY)

            If rs.GetUpperBound(0) > -1 Then
                For i = 0 To rs.GetUpperBound(0)
                    'add error to existing database
                    Try
                        r = _Dataset.Tables(XmlDatabaseTables.Errors).NewRow

                        r.ItemArray = rs(i).ItemArray

                        'get new corresponding id
                        r.Item(XmlDatabaseTableErrorsColumns.SiteID) = newSiteIDs(Array.IndexOf(oldSiteIDs, Convert.ToInt64(r.Item(XmlDatabaseTableErrorsColumns.SiteID))))

                        'get new unique linkid
                        'so that there are no conflicts
                        r.Item(XmlDatabaseTableErrorsColumns.LinkID) = _ErrorsMaxLinkID + i

                        _Dataset.Tables(XmlDatabaseTables.Errors).Rows.Add(r)
                    Catch ex As ConstraintException
                        'row already exists
                    End Try
                Next
            End If


            ' The temporary tables are emptied once read, since only _Dataset keeps the merged
            ' rows.
            dsTemp.Tables(XmlDatabaseTables.Errors).Clear()
            dsTemp.AcceptChanges()

            'find links
            rs = dsTemp.Tables(XmlDatabaseTables.Links).Select("linkid > -1", ORDERBY)

            If rs.GetUpperBound(0) > -1 Then
                For i = 0 To rs.GetUpperBound(0)
                    'add link to existing database
                    Try
                        r = _Dataset.Tables(XmlDatabaseTables.Links).NewRow

                        r.ItemArray = rs(i).ItemArray

                        'get new corresponding id
                        r.Item(XmlDatabaseTableLinksColumns.SiteID) = newSiteIDs(Array.IndexOf(oldSiteIDs, Convert.ToInt64(r.Item(XmlDatabaseTableLinksColumns.SiteID))))

                        'get new unique linkid
                        'so that there are no conflicts
                        r.Item(XmlDatabaseTableLinksColumns.LinkID) = _LinksMaxLinkID + i

                        _Dataset.Tables(XmlDatabaseTables.Links).Rows.Add(r)
                    Catch ex As ConstraintException
                        'row already exists
                    End Try
                Next
            End If

            dsTemp.Tables(XmlDatabaseTables.Links).Clear()
            dsTemp.AcceptChanges()

            'has changes clear search table
            _Dataset.AcceptChanges()

            'database import done
            Dim e As New EventArgs
            RaiseEvent DatabaseImportDone(Me, e)
        Catch ex As Exception
            Dim ea As New XmlDatabaseErrorEventArgs(ex.Message)
            RaiseEvent DatabaseImportError(Me, ea)
        End Try
    End Sub

    ''' <summary>
    ''' Renumbers linkid in errors and links to 0, 1, 2, ... in link text order, using a temporary
    ''' copy because primary keys cannot be rewritten in place without clashes.
    ''' </summary>
    Private Sub OptimizeDatabaseIndexes()
        Dim r As DataRow
        Dim i As Integer
        Dim rs() As DataRow
        Dim dsTemp As New DataSet
        Dim optimizeErrors, optimizeLinks As Boolean

        'check if data exists
        rs = _Dataset.Tables(XmlDatabaseTables.Errors).Select("linkid > " & _ErrorsMaxLinkID - 1)
        If rs.GetUpperBound(0) > -1 Then optimizeErrors = True

        rs = _Dataset.Tables(XmlDatabaseTables.Links).Select("linkid > " & _LinksMaxLinkID - 1)
        If rs.GetUpperBound(0) > -1 Then optimizeLinks = True

        If optimizeErrors OrElse optimizeLinks Then

            'create temporary table
            With dsTemp
                ' The temporary dataset mirrors positions sites, links, errors so the
                ' XmlDatabaseTables values index the same tables; sites stays empty and the
                ' temporary tables have no keys.
                .Tables.Add(SITES)
                .Tables.Add(LINKS)
                .Tables(XmlDatabaseTables.Links).Columns.Add(SITE_ID, Type.GetType("System.Int64"))
                .Tables(XmlDatabaseTables.Links).Columns.Add(LINK_ID, Type.GetType("System.Int64"))
                .Tables(XmlDatabaseTables.Links).Columns.Add(_LINK)
                .Tables(XmlDatabaseTables.Links).Columns.Add(_DATETIME, Type.GetType("System.DateTime"))
                .Tables(XmlDatabaseTables.Links).Columns.Add(_STATUS)
                .Tables.Add(ERRORS)
                .Tables(XmlDatabaseTables.Errors).Columns.Add(SITE_ID, Type.GetType("System.Int64"))
                .Tables(XmlDatabaseTables.Errors).Columns.Add(LINK_ID, Type.GetType("System.Int64"))
                .Tables(XmlDatabaseTables.Errors).Columns.Add(PAGE)
                .Tables(XmlDatabaseTables.Errors).Columns.Add(_LINK)
                .Tables(XmlDatabaseTables.Errors).Columns.Add(ERROR_MESSAGE)
                .Tables(XmlDatabaseTables.Errors).Columns.Add(_DATETIME, Type.GetType("System.DateTime"))
                .Tables(XmlDatabaseTables.Errors).Columns.Add(LINK_PATTERN_TO_FOLLOW)
                .Tables(XmlDatabaseTables.Errors).Columns.Add(LINK_PATTERN_TO_FIND)
                .Tables(XmlDatabaseTables.Errors).Columns.Add(LEVELS_TO_SEEK, Type.GetType("System.Int32"))
            End With

            'find errors data if errors table was modified
            If optimizeErrors Then
                'find non empty rows
                rs = _Dataset.Tables(XmlDatabaseTables.Errors).Select("linkid > -1", ORDERBY)

                If rs.GetUpperBound(0) > -1 Then
                    'add data to temporary table
                    For i = 0 To rs.GetUpperBound(0)
                        ' ImportRow appends, so the new row is at index i, and its id is
                        ' overwritten with i; for example rows with ids 7, 3 and 12 in link order
                        ' become 0, 1 and 2.
                        dsTemp.Tables(XmlDatabaseTables.Errors).ImportRow(rs(i))
                        'update temporary tables primary key so it's incrementable
                        dsTemp.Tables(XmlDatabaseTables.Errors).Rows(i).Item(XmlDatabaseTableErrorsColumns.LinkID) = i
                    Next
                End If

                'has changes so both tables in the same state
                dsTemp.AcceptChanges()

                'clear scheme and original data
                _Dataset.Tables(XmlDatabaseTables.Errors).Clear()

                'reset auto increment
                _Dataset.Tables(XmlDatabaseTables.Errors).Columns(XmlDatabaseTableErrorsColumns.LinkID).AutoIncrementSeed = 0

                'find non empty rows
                rs = dsTemp.Tables(XmlDatabaseTables.Errors).Select("linkid > -1", ORDERBY)

                'add data to original scheme row by row
                If rs.GetUpperBound(0) > -1 Then
                    For i = 0 To rs.GetUpperBound(0)
                        r = _Dataset.Tables(XmlDatabaseTables.Errors).NewRow
                        ' Rows are added back with their explicit new ids, in the same link order.
                        r.ItemArray = rs(i).ItemArray
                        _Dataset.Tables(XmlDatabaseTables.Errors).Rows.Add(r)
                    Next
                End If

                'clear temporary tables
                dsTemp.Tables(XmlDatabaseTables.Errors).Clear()
                dsTemp.AcceptChanges()
            End If

            'find links data if links table was modified
            If optimizeLinks Then
                'find non empty rows
                rs = _Dataset.Tables(XmlDatabaseTables.Links).Select("linkid > -1", ORDERBY)

                If rs.GetUpperBound(0) > -1 Then
                    'add data and temporary tables
                    For i = 0 To rs.GetUpperBound(0)
                        dsTemp.Tables(XmlDatabaseTables.Links).ImportRow(rs(i))
                        'update temporary tables primary key so it's incrementable
                        dsTemp.Tables(XmlDatabaseTables.Links).Rows(i).Item(XmlDatabaseTableLinksColumns.LinkID) = i
                    Next
                End If

                'has changes so both tables in the same state
                dsTemp.AcceptChanges()

                'clear scheme data and search data
                _Dataset.Tables(XmlDatabaseTables.Search).Clear()
                _Dataset.Tables(XmlDatabaseTables.Links).Clear()

                'reset auto increment
                _Dataset.Tables(XmlDatabaseTables.Links).Columns(XmlDatabaseTableLinksColumns.LinkID).AutoIncrementSeed = 0

                'find non empty rows
                rs = dsTemp.Tables(XmlDatabaseTables.Links).Select("linkid > -1", ORDERBY)

                'add data to original scheme row by row
                If rs.GetUpperBound(0) > -1 Then
                    For i = 0 To rs.GetUpperBound(0)
                        r = _Dataset.Tables(XmlDatabaseTables.Links).NewRow
                        r.ItemArray = rs(i).ItemArray
                        _Dataset.Tables(XmlDatabaseTables.Links).Rows.Add(r)
                    Next
                End If
            End If

            'clear temporary tables
            dsTemp.Tables(XmlDatabaseTables.Links).Clear()
            dsTemp.AcceptChanges()
        End If

        ' Commits the renumbering, which leaves HasChanges false; the Optimized flag set next is
        ' what keeps Changed true until a Save.
        _Dataset.AcceptChanges()

        Optimized = True

    End Sub

    Public Function ExportSearchResults() As DataTable

        Return _Dataset.Tables(XmlDatabaseTables.Search).Copy

    End Function

End Class
