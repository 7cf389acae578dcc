' Downloads the links listed in a DataTable into a folder for this downloader, using a bounded
' pool of worker threads, then gives the temporary files their final names and rewrites the links
' inside downloaded HTML pages so they point at the local copies. Start runs
' StartThreadingDownload on a background thread. That method filters the links by scheme, probes
' each one for its redirect target and length, builds a local path, and hands each accepted link
' to a ThreadingFileDownloader in a free slot. Workers report back through ErrorEventHandler and
' _ReadyEventHandler, which fill the per-link arrays at the link's index. Once the worker threads
' are joined, RenameTempFiles runs before ParseLinks because link rewriting needs the final names,
' and then Ready or Aborted is raised.
Imports System.Text
Imports System.IO
Imports System.Threading

Public Class FileDownloader
    ''' <summary>
    ''' Progress, Ready and Aborted are raised on the thread created by Start rather than on the
    ''' caller's thread, so a handler that updates a user interface has to marshal back to that
    ''' interface's thread.
    ''' </summary>
    Public Event Progress(ByVal sender As Object, ByVal e As FileDownloaderProgressEventArgs)
    Public Event Ready(ByVal sender As Object, ByVal e As FileDownloaderReadyEventArgs)
    ''' <summary>
    ''' Raised when a link fails while it is probed or fetched, and also when a finished file fails
    ''' to rename or parse. The second argument is the link in the first case and the local path in
    ''' the second.
    ''' </summary>
    Public Event _Error(ByVal sender As Object, ByVal e As FileDownloaderErrorEventArgs)
    Public Event Aborted(ByVal sender As Object, ByVal e As FileDownloaderAbortedEventArgs)
    Private _DownloaderID As Integer
    Private _DownloadDir As String
    ''' <summary>
    ''' Count of failed links, incremented with Interlocked both from the dispatch loop and from
    ''' worker error callbacks. Every Progress event carries its current value.
    ''' </summary>
    Private _Errors As Integer
    ''' <summary>
    ''' Holds the caller's table only until the link list has been read, after which
    ''' StartThreadingDownload sets it to Nothing.
    ''' </summary>
    Private _Dataset As New DataSet()
    ''' <summary>
    ''' Full local path of each link's downloaded file, ending in the temporary suffix until
    ''' RenameTempFiles runs. It stays empty for links that were skipped or that share another
    ''' link's download.
    ''' </summary>
    Private FileArray(0) As String
    ''' <summary>
    ''' These arrays run parallel to FileArray: index m in each one describes the m-th accepted
    ''' link. RedirectedArray is set only when the final address differs from the link, ContentType
    ''' and Charset come from the worker, and LocalFileName is the bare file name used when
    ''' rewriting links.
    ''' </summary>
    Private LinkArray(0), RedirectedArray(0), ContentType(0), Charset(0), LocalFileName(0) As String
    ''' <summary>
    ''' Set at index m when the link fails. Entries marked here are not renamed and are treated as
    ''' external when links are rewritten.
    ''' </summary>
    Private ErrorArray(0) As Boolean
    ''' <summary>
    ''' The file-size bounds are in kilobytes and are multiplied by 1024 before comparison. _Retries
    ''' is the number of attempts per probe, so a value of 0 or less makes no attempt at all.
    ''' </summary>
    Private _NumberOfThreads, _Retries, _Timeout, _MinimumFileSize, _MaximumFileSize As Integer, _UserAgent As String
    ''' <summary>
    ''' Folder name prefix under the download directory. For downloader ID 3 the folder is
    ''' "download3".
    ''' </summary>
    Private Const DOWNLOADER As String = "download"
    ''' <summary>
    ''' Compared with Like and a trailing "*", so a value such as "text/html; charset=utf-8" still
    ''' counts as HTML.
    ''' </summary>
    Private Const CONTENT_TYPE_TEXT_HTML As String = "text/html"
    ''' <summary>
    ''' Files are written with a ".N.temp" suffix, where N is the link index, and RenameTempFiles
    ''' later strips it.
    ''' </summary>
    Private Const _TEMP As String = ".temp", HTML As String = ".html"
    Private _AbortThreads As Boolean, FDThread As Threading.Thread 'Starts new thread for high performance download/thread
    ''' <summary>
    ''' Worker in slot x runs on the thread in the same slot of StartThreadingDownload's thread
    ''' array. The references are kept so that an abort can flag every worker.
    ''' </summary>
    Private _ThreadingFileDownloader() As ThreadingFileDownloader 'Declare new array of ThreadingFileDownloader Objects

    ''' <summary>
    ''' Stores the settings only; nothing is downloaded until Start is called. A table that already
    ''' belongs to another DataSet cannot be added to this one, and the Add call throws in that
    ''' case.
    ''' </summary>
    Public Sub New(ByVal DownloaderID As Integer, ByVal SearchTable As DataTable, ByVal DownloadDir As String, ByVal NumberOfThreads As Integer, _
                   ByVal Retries As Integer, ByVal Timeout As Integer, ByVal MinimumFileSize As Integer, ByVal MaximumFileSize As Integer, ByVal UserAgent As String)
        'Create new dataset using searchtable parameter
        _Dataset.Tables.Add(SearchTable)
        ' Commits the pending row states of the added table.
        _Dataset.AcceptChanges()

        _DownloaderID = DownloaderID
        _DownloadDir = DownloadDir
        _NumberOfThreads = NumberOfThreads
        _Retries = Retries
        _Timeout = Timeout
        _MinimumFileSize = MinimumFileSize
        _MaximumFileSize = MaximumFileSize
        _UserAgent = UserAgent

    End Sub

    ''' <summary>
    ''' Reads and writes are serialised by locking on the Boolean type object, which is shared by
    ''' every instance. Setting the property to True stops dispatching at the next link and flags
    ''' every running worker.
    ''' </summary>
    Public Property AbortThreads() As Boolean
        Get
            SyncLock Me._AbortThreads.GetType()
                Return Me._AbortThreads
            End SyncLock
        End Get
        Set(ByVal value As Boolean)
            SyncLock Me._AbortThreads.GetType()
                Me._AbortThreads = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Returns at once; all results arrive through the events. The download thread runs at the
    ''' lowest priority.
    ''' </summary>
    Public Sub Start()
        'Start downloading links from database in another thread
        FDThread = New Thread(AddressOf Me.StartThreadingDownload)
        FDThread.Priority() = ThreadPriority.Lowest
        FDThread.Start()
    End Sub

    ''' <summary>
    ''' Suspends only the dispatching thread, so workers that have already started keep running. A
    ''' ThreadStateException, such as one thrown when the thread has already ended, is ignored.
    ''' </summary>
    Public Sub PauseDownload()
        If Not FDThread Is Nothing Then
            Try
                FDThread.Suspend()
            Catch ex As System.Threading.ThreadStateException
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A ThreadStateException, such as one thrown when the thread is not suspended, is ignored.
    ''' </summary>
    Public Sub ResumeDownload()
        If Not FDThread Is Nothing Then
            Try
                FDThread.Resume()
            Catch ex As System.Threading.ThreadStateException
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Main pass with four stages: collect the links, probe and dispatch each one, join the
    ''' workers, then rename and rewrite the files.
    ''' </summary>
    Private Sub StartThreadingDownload()
        ' UniqueArray holds the fragment-free address of each dispatched link, and
        ' UrlMatchIndexArray holds that link's index in LinkArray at the same position. Like
        ' LinkArray, both keep one spare slot at the end.
        Dim UniqueArray(0) As String, UrlMatchIndexArray(0) As Integer 'Matching indexes for unique files returned to send progress(downloadercontainer progressbar) and error messages(downloadercontainer listview)
        Dim IsDone As Boolean, IsUnique As Boolean, LinkSegment, Dir, FileName, Host, Segment As String, LinkURL As System.Uri, ContentLength As Long, x As Integer, Retries As Integer = 0, y As Integer, _ThreadArray() As Threading.Thread, _Uri As System.Uri
        'Seperate links to check if they still exist
        For RowIndex = 0 To _Dataset.Tables.Item(0).Rows.Count - 1
            ' A row whose Link value is not an absolute URI makes the Uri constructor throw, and
            ' that row is skipped without any report.
            Try
                _Uri = New System.Uri(Convert.ToString(_Dataset.Tables.Item(0).Rows(RowIndex).Item(XmlDatabaseTableSearchColumns.Link))) 'Check if link is http, https or file link
                If _Uri.Scheme = "http" OrElse _Uri.Scheme = "https" OrElse _Uri.Scheme = "file" Then
                    ' Fills the spare last slot and then grows the array, so one empty slot always
                    ' remains at the end.
                    LinkArray(LinkArray.GetUpperBound(0)) = Convert.ToString(_Dataset.Tables.Item(0).Rows(RowIndex).Item(XmlDatabaseTableSearchColumns.Link))
                    ReDim Preserve LinkArray(LinkArray.GetUpperBound(0) + 1)
                End If
            Catch ex As Exception
            End Try
        Next
        ' Drops the spare slot. With three accepted links the upper bound goes from 3 to 2. With
        ' none it goes from 0 to -1, leaving an empty array so the dispatch loop does not run.
        ReDim Preserve LinkArray(LinkArray.GetUpperBound(0) - 1)
        ' The parallel arrays are sized to LinkArray and cleared.
        ReDim ContentType(LinkArray.GetUpperBound(0))
        ReDim Charset(LinkArray.GetUpperBound(0))
        ReDim FileArray(LinkArray.GetUpperBound(0))
        ReDim LocalFileName(LinkArray.GetUpperBound(0))
        ReDim RedirectedArray(LinkArray.GetUpperBound(0))
        ReDim ErrorArray(LinkArray.GetUpperBound(0))
        _Dataset = Nothing 'Free up memory
        ReDim _ThreadArray(_NumberOfThreads - 1)
        ReDim _ThreadingFileDownloader(_NumberOfThreads - 1)
        For m = 0 To LinkArray.GetUpperBound(0)
            ' The abort flag is checked before each link, so an abort takes effect between links.
            If AbortThreads = False Then
                Try
                    Dim WebPageRequest As New WebPageRequest(LinkArray(m), _Timeout)
                    ' A link whose address or length cannot be read must not take the previous
                    ' link's; an unread length counts as unknown (-1).
                    LinkSegment = "" : ContentLength = -1
                    ' Retries the redirect probe until it succeeds or _Retries attempts have
                    ' failed. If every attempt fails, LinkSegment stays empty and the original
                    ' link is used.
                    Do While Retries < _Retries AndAlso IsDone = False
                        Try
                            LinkSegment = WebPageRequest.GetRedirectedAddress()
                            IsDone = True
                        Catch ex As Exception
                            Retries += 1
                        End Try
                    Loop
                    ' IsDone and Retries are shared by both probe loops, so they must be reset
                    ' before the second loop runs.
                    IsDone = False : Retries = 0
                    ' A redirect is recorded only when the final address differs from the link.
                    ' FindAndReplaceLinks then uses the recorded address both as the base for
                    ' relative links and as the target's real location.
                    If LinkSegment <> "" AndAlso LinkSegment <> LinkArray(m) Then
                        LinkURL = New System.Uri(LinkSegment)
                        RedirectedArray(m) = LinkSegment
                    Else
                        LinkURL = New System.Uri(LinkArray(m))
                    End If
                    Do While Retries < _Retries AndAlso IsDone = False
                        Try
                            ContentLength = WebPageRequest.GetContentLength()
                            IsDone = True
                        Catch ex As Exception
                            Retries += 1
                        End Try
                    Loop
                    IsDone = False : Retries = 0
                    ' And binds tighter than Or, so a file passes when it lies within the bounds
                    ' or when its length is unknown (-1). With a minimum of 10 and a maximum of
                    ' 500, a file passes from 10240 through 512000 bytes. A file outside the
                    ' bounds is reported as progress and is not downloaded.
                    If ContentLength >= _MinimumFileSize * 1024 AndAlso ContentLength <= _MaximumFileSize * 1024 OrElse ContentLength = -1 Then
                        ' Links that differ only by fragment share one download. For example,
                        ' page.html#b finds page.html#a's entry once the fragment is removed from
                        ' both.
                        If LinkURL.Fragment <> "" Then
                            x = Array.IndexOf(UniqueArray, LinkURL.AbsoluteUri.Replace(LinkURL.Fragment, ""))
                            If x > -1 Then
                                ' Takes the first copy's name up to ".temp" and adds ".html". For
                                ' example, "page.html.2.temp" becomes "page.html.2.html". No
                                ' FileArray entry is set here, so this index is never renamed or
                                ' parsed.
                                LocalFileName(m) = LocalFileName(UrlMatchIndexArray(x)).Substring(0, LocalFileName(UrlMatchIndexArray(x)).IndexOf(_TEMP)) & HTML 'Set filename of link for find-n-replace function
                                Dim _FileDownloaderProgressEventArgs As New FileDownloaderProgressEventArgs(_DownloaderID, LinkURL.AbsoluteUri, LinkArray.GetUpperBound(0), m, _Errors)
                                RaiseEvent Progress(Me, _FileDownloaderProgressEventArgs)
                                IsUnique = False
                            Else
                                UniqueArray(UniqueArray.GetUpperBound(0)) = LinkURL.AbsoluteUri.Replace(LinkURL.Fragment, "")
                                UrlMatchIndexArray(UrlMatchIndexArray.GetUpperBound(0)) = m
                                ReDim Preserve UniqueArray(UniqueArray.GetUpperBound(0) + 1)
                                ReDim Preserve UrlMatchIndexArray(UrlMatchIndexArray.GetUpperBound(0) + 1)
                                IsUnique = True
                            End If
                        Else
                            ' Links without a fragment are not looked up, so a link that repeats
                            ' exactly is fetched again under its own index and file name.
                            UniqueArray(UniqueArray.GetUpperBound(0)) = LinkURL.AbsoluteUri
                            UrlMatchIndexArray(UrlMatchIndexArray.GetUpperBound(0)) = m
                            ReDim Preserve UniqueArray(UniqueArray.GetUpperBound(0) + 1)
                            ReDim Preserve UrlMatchIndexArray(UrlMatchIndexArray.GetUpperBound(0) + 1)
                            IsUnique = True
                        End If
                        If LinkURL.Segments.GetUpperBound(0) > -1 AndAlso IsUnique = True Then
                            Dir = LinkURL.LocalPath
                            FileName = Uri.UnescapeDataString(LinkURL.Segments(LinkURL.Segments.GetUpperBound(0)))
                            Host = LinkURL.Host : x = Dir.LastIndexOf(FileName)
                            If x > -1 AndAlso FileName.Substring(FileName.Length - 1, 1) <> "/" Then : Dir = Dir.Substring(0, x) : End If
                            Dir = Replace(Dir, "/", "\")
                            If FileName.Substring(FileName.Length - 1, 1) = "/" Then
                                FileName = "default.html" & "." & m & _TEMP
                            Else
                                FileName &= "." & m & _TEMP
                            End If
                            'Set filename of link for find-n-replace function
                            LocalFileName(m) = FileName
                            ' Files are laid out as <download dir>\download<ID>\<host><path>,
                            ' which mirrors the site's folder structure under one folder per
                            ' downloader.
                            Dir = _DownloadDir & "\" & DOWNLOADER & _DownloaderID.ToString & "\" & Host & Dir
                            If IO.Directory.Exists(Dir) = False Then
                                IO.Directory.CreateDirectory(Dir)
                            End If
                            If Dir.EndsWith("\") = False Then
                                FileArray(m) = Dir & "\" & FileName
                            Else
                                FileArray(m) = Dir & FileName
                            End If
                            Dim _FileDownloaderProgressEventArgs As New FileDownloaderProgressEventArgs(_DownloaderID, LinkURL.AbsoluteUri, LinkArray.GetUpperBound(0), m, _Errors)
                            RaiseEvent Progress(Me, _FileDownloaderProgressEventArgs)
' Polls every millisecond until a slot is empty or holds a finished thread. Exit For leaves x on
' that slot, and the lines below use that value of x.
INITLOOP:
                            Dim IsSlotFree As Boolean = False
                            For x = 0 To _ThreadArray.GetUpperBound(0)
                                If Not _ThreadArray(x) Is Nothing Then
                                    If _ThreadArray(x).IsAlive = False Then IsSlotFree = True : Exit For
                                Else
                                    IsSlotFree = True
                                    Exit For
                                End If
                            Next
                            If IsSlotFree = False Then Threading.Thread.Sleep(1) 'Sleep until a thread becomes available
                            If IsSlotFree = False Then GoTo INITLOOP
                            IsSlotFree = False
                            ' The worker's file index is m, so its error and ready callbacks write
                            ' to this link's entries in the parallel arrays.
                            Dim Worker As New ThreadingFileDownloader(_DownloaderID, LinkURL, Dir & "\" & FileName, _Retries, _Timeout, _UserAgent, m)
                            Dim _Thread As New System.Threading.Thread(AddressOf Worker.DownloadFile)
                            ' Both handlers are attached before the thread starts, so no callback
                            ' from the worker can be missed.
                            AddHandler Worker._Error, AddressOf ErrorEventHandler 'Add ErrorEvent handler
                            AddHandler Worker.Ready, AddressOf _ReadyEventHandler
                            ' Overwrites the finished thread and worker that previously held slot
                            ' x.
                            _ThreadArray(x) = _Thread 'Add thread to array
                            Me._ThreadingFileDownloader(x) = Worker
                            _Thread.Priority() = ThreadPriority.Lowest : _Thread.Start()
                        End If
                    Else
                        ' Reported as progress so the count of handled links still advances for a
                        ' file outside the size bounds.
                        Dim _FileDownloaderProgressEventArgs As New FileDownloaderProgressEventArgs(_DownloaderID, LinkURL.AbsoluteUri, LinkArray.GetUpperBound(0), m, _Errors)
                        RaiseEvent Progress(Me, _FileDownloaderProgressEventArgs)
                    End If
                Catch ex As Exception
                    ' Any failure while probing, naming or dispatching this link counts as an
                    ' error and marks the index, so later stages skip it.
                    Threading.Interlocked.Increment(_Errors)
                    SyncLock ErrorArray.SyncRoot() : ErrorArray(m) = True : End SyncLock
                    Dim _FileDownloaderErrorEventArgs As New FileDownloaderErrorEventArgs(ex.Message, LinkArray(m))
                    RaiseEvent _Error(Me, _FileDownloaderErrorEventArgs) 'Send error msg to downloader container
                End Try
            Else
                ' Flags every worker that has been started so it can stop, then Exit For leaves
                ' the link loop without dispatching further links.
                For x = 0 To _ThreadingFileDownloader.GetUpperBound(0)
                    If Not _ThreadingFileDownloader(x) Is Nothing Then
                        _ThreadingFileDownloader(x).AbortThread = True
                    End If
                Next : Exit For
            End If
        Next
        ' Waits for each slot's thread and then sleeps one second per slot whether or not it
        ' waited. With 4 slots this adds 4 seconds before the files are renamed.
        For x = 0 To _ThreadArray.GetUpperBound(0) 'Join threads in cases where the thread is still alive and halt processing until thread ends
            If Not _ThreadArray(x) Is Nothing Then If _ThreadArray(x).IsAlive Then _ThreadArray(x).Join()
            Threading.Thread.Sleep(1000) 'Sleep for 1 sec
        Next
        ' Renaming must come first, because ParseLinks opens FileArray paths and rewrites links
        ' using the final LocalFileName values.
        RenameTempFiles()
        ParseLinks()
        ' The field is read directly here. When an abort caused the stop, the flag is cleared
        ' before Aborted is raised.
        If _AbortThreads = False Then
            Dim _FileDownloaderReadyEventArgs As New FileDownloaderReadyEventArgs(_DownloaderID)
            RaiseEvent Ready(Me, _FileDownloaderReadyEventArgs)
        Else
            _AbortThreads = False
            Dim _FileDownloaderAbortedEventArgs As New FileDownloaderAbortedEventArgs(_DownloaderID)
            RaiseEvent Aborted(Me, _FileDownloaderAbortedEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Strips the ".N.temp" suffix and, for a file that is not HTML, appends the original extension
    ''' again. For example, "page.htm.7.temp" becomes "page.htm.7" and then "page.htm.7.htm", while
    ''' a page served as text/html becomes "page.htm.7.html". FileArray and LocalFileName are
    ''' changed together so that they stay matched.
    ''' </summary>
    Private Sub RenameTempFiles()
        Dim x, t, y As Integer, _File As String, _FileStem, _LocalStem As String, _FileDownloaderErrorEventArgs As FileDownloaderErrorEventArgs
        For m = 0 To FileArray.GetUpperBound(0)
            ' Skips failed links, links never downloaded, and fragment duplicates that have no
            ' FileArray entry. A link whose worker never reported a content type has ContentType
            ' Nothing, which Like treats as empty, so it is handled as a file that is not HTML.
            If ErrorArray(m) = False AndAlso FileArray(m) <> "" AndAlso LocalFileName(m) <> "" Then
                Try
                    _File = FileArray(m)
                    FileArray(m) = FileArray(m).Substring(0, FileArray(m).LastIndexOf(_TEMP))
                    LocalFileName(m) = LocalFileName(m).Substring(0, LocalFileName(m).LastIndexOf(_TEMP))
                    If ContentType(m) Like CONTENT_TYPE_TEXT_HTML & "*" Then
                        FileArray(m) = FileArray(m) & HTML : LocalFileName(m) = LocalFileName(m) & HTML
                    Else
                        x = FileArray(m).LastIndexOf(".")
                        y = LocalFileName(m).LastIndexOf(".")
                        If x > -1 Then _FileStem = FileArray(m).Substring(0, x)
                        If y > -1 Then _LocalStem = LocalFileName(m).Substring(0, y)
                        ' The original extension is the part after the last dot of the stem. The t
                        ' check keeps a dot in a folder name, such as the one in the host
                        ' "ex.com", from being taken as an extension when the file itself has
                        ' none.
                        x = _FileStem.LastIndexOf(".")
                        t = FileArray(m).LastIndexOf("\")
                        If x > -1 AndAlso t < x Then FileArray(m) = FileArray(m) & _FileStem.Substring(x) 'Add extension to filename(if none)
                        y = _LocalStem.LastIndexOf(".")
                        t = LocalFileName(m).LastIndexOf("\")
                        If y > -1 AndAlso t < y Then LocalFileName(m) = LocalFileName(m) & _LocalStem.Substring(y)
                    End If
                    ' FileArray(m) already holds the new name at this point, so when the rename
                    ' fails ParseLinks later fails to open that path and reports it.
                    Rename(_File, FileArray(m))
                Catch ex As Exception
                    ' Failures are reported only when the run was not aborted.
                    If Me._AbortThreads = False Then
                        _FileDownloaderErrorEventArgs = New FileDownloaderErrorEventArgs(ex.Message, FileArray(m))
                        RaiseEvent _Error(Me, _FileDownloaderErrorEventArgs)
                    End If
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Called when a worker raises its error event. Marking ErrorArray at the worker's index keeps
    ''' that file from being renamed and makes links to it stay external.
    ''' </summary>
    Private Sub ErrorEventHandler(ByVal sender As Object, ByVal e As ThreadingFileDownloaderErrorEventArgs)
        Threading.Interlocked.Increment(_Errors) : SyncLock ErrorArray.SyncRoot() : ErrorArray(e.FileIndex) = True : End SyncLock
        Dim _MyFileDownloaderErrorEventArgs As New FileDownloaderErrorEventArgs(e.GetErrorMessage, e.GetCurrentLink)
        RaiseEvent _Error(Me, _MyFileDownloaderErrorEventArgs)
    End Sub

    ''' <summary>
    ''' Stores the content type and charset that decide whether RenameTempFiles and ParseLinks treat
    ''' this index as HTML. Each array is locked on its own SyncRoot.
    ''' </summary>
    Private Sub _ReadyEventHandler(ByVal sender As Object, ByVal e As ThreadingFileDownloaderReadyEventArgs)
        SyncLock ContentType.SyncRoot() : ContentType(e.FileIndex) = e.ContentType : End SyncLock
        SyncLock Charset.SyncRoot() : Charset(e.FileIndex) = e.Charset : End SyncLock
    End Sub

    ''' <summary>
    ''' Rewrites every HTML file in place. It decodes each file with the charset the worker
    ''' reported, changes the page's declared charset to utf-8, replaces its links, and writes the
    ''' result back with StreamWriter, whose default encoding is UTF-8. The new declaration
    ''' therefore matches the bytes on disk.
    ''' </summary>
    Private Sub ParseLinks()
        Dim _StrmRdr As IO.StreamReader, _StrmWr As IO.StreamWriter, _FileDownloaderErrorEventArgs As FileDownloaderErrorEventArgs, _TextFileInput As String
        For m = 0 To FileArray.GetUpperBound(0)
            If ContentType(m) Like CONTENT_TYPE_TEXT_HTML & "*" Then
                Try
                    Try
                        _StrmRdr = New StreamReader(FileArray(m), System.Text.Encoding.GetEncoding(Charset(m)))
                    Catch ex As System.ArgumentException
                        ' A missing or unknown charset throws ArgumentException. Any other failure
                        ' goes to the outer catch, which reports the page and leaves it unrewritten.
                        _StrmRdr = New StreamReader(FileArray(m)) 'Get Default encoding if charset is not found
                    End Try
                    _TextFileInput = _StrmRdr.ReadToEnd() : _StrmRdr.Close()
                    ' An empty file is left as it is.
                    If _TextFileInput <> "" Then
                        _TextFileInput = SetUTF8Encoding(_TextFileInput)
                        _TextFileInput = FindAndReplaceLinks(_TextFileInput, m) 'Parse all links in _TextFileInput
                        _StrmWr = New StreamWriter(FileArray(m)) : _StrmWr.Write(_TextFileInput) : _StrmWr.Flush() : _StrmWr.Close() 'overwrite original text file
                        _TextFileInput = ""
                    End If
                Catch ex As Exception
                    'Send error msg to downloader container
                    _FileDownloaderErrorEventArgs = New FileDownloaderErrorEventArgs(ex.Message, FileArray(m))
                    RaiseEvent _Error(Me, _FileDownloaderErrorEventArgs)
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Changes the charset value inside a meta tag with http-equiv="content-type", matched without
    ''' regard to case but only with double quotes. The change is made only when a "&lt;meta"
    ''' appears before that attribute, the tag's '&gt;' comes before the next '&lt;', and the first
    ''' "charset=" in the whole text falls inside the tag. For example, charset=iso-8859-1" becomes
    ''' charset=utf-8". Any other text is returned unchanged.
    ''' </summary>
    Private Function SetUTF8Encoding(ByVal TextFile As String) As String
        Dim _Contents As Integer = TextFile.ToLower.IndexOf("<meta"), SegmentIndex, SegmentEndIndex, CharsetIndex As Integer, HtmlCut, HtmlRemainder As String
        If _Contents > -1 Then 'Check if html page has Meta Tags
            SegmentIndex = TextFile.ToLower.IndexOf("http-equiv=" & Chr(34) & "content-type" & Chr(34))
            SegmentEndIndex = TextFile.IndexOf(">"c, SegmentIndex + ("http-equiv=" & Chr(34) & "content-type" & Chr(34)).Length)
            ' When no '<' follows the tag, the last IndexOf returns -1 and the test fails, so a
            ' declaration with nothing after it is left unchanged.
            If _Contents < SegmentIndex AndAlso SegmentIndex <> -1 AndAlso SegmentEndIndex <> -1 AndAlso SegmentEndIndex < TextFile.IndexOf("<"c, SegmentIndex + ("http-equiv=" & Chr(34) & "content-type" & Chr(34)).Length) Then
                CharsetIndex = TextFile.ToLower.IndexOf("charset=")
                If CharsetIndex > -1 AndAlso CharsetIndex < SegmentEndIndex AndAlso CharsetIndex > SegmentIndex Then
                    HtmlRemainder = TextFile.Substring(CharsetIndex + "charset=".Length)
                    HtmlCut = TextFile.Substring(0, CharsetIndex + "charset=".Length) 'get cut part of html text
                    HtmlCut = HtmlCut & "utf-8" & HtmlRemainder.Substring(HtmlRemainder.IndexOf("""")) 'join cut part and new encoding
                End If
            End If
        Else
            Return TextFile
        End If
        If HtmlCut Is Nothing Then Return TextFile
        Return HtmlCut
    End Function

    ''' <summary>
    ''' Works in two phases. The scan consumes a copy of the text and records pairs of find and
    ''' replace strings in document order. The rebuild then applies those pairs one by one to the
    ''' original text. A link to a downloaded file becomes a path relative to this page's local
    ''' copy, and any other link becomes an absolute URI.
    ''' </summary>
    Private Function FindAndReplaceLinks(ByVal TextFile As String, ByVal FileIndex As Integer) As String
        Dim newHTML, tempHTML, Link, RootLinkAttribute, RelLink, _FindArray(0), _ReplaceArray(0), Ref, LinkFragment, LocalLink, AbsLink As String, PathParts() As String, LinkEndIndex, LinkIndexHRef, LinkIndexScr, LinkIndexJavascript, _ScriptStart, _ArrayIndex, _SpaceIndex, _FindIndex, x, LastStartTagIndex As Integer, AbsUri, OriginUri As System.Uri
        tempHTML = TextFile
        ' The three indexes start at 0, so the loop always runs at least once. It ends when the
        ' text is used up or none of the three markers remain.
        Do While TextFile.Length > 0 AndAlso (LinkIndexHRef > -1 OrElse LinkIndexScr > -1 OrElse LinkIndexJavascript > -1)
            ' Every marker is searched for in lowercased text, so matches ignore case.
            Link = "" : LinkIndexHRef = TextFile.ToLower.IndexOf("href=") : LinkIndexScr = TextFile.ToLower.IndexOf("src=") : LinkIndexJavascript = TextFile.ToLower.IndexOf("javascript:openwindow('") : _ScriptStart = TextFile.ToLower.IndexOf("<script")
            ' A script block that starts before every marker is skipped whole, so href= or src=
            ' inside script code is never taken for a link. If there is no closing tag, only
            ' "<script" itself is skipped.
            If _ScriptStart > -1 AndAlso (_ScriptStart < LinkIndexHRef OrElse LinkIndexHRef = -1) AndAlso (_ScriptStart < LinkIndexScr OrElse LinkIndexScr = -1) AndAlso (_ScriptStart < LinkIndexJavascript OrElse LinkIndexJavascript = -1) Then 'Skip javascript code to avoid confusing javascript code with Scr tags
                TextFile = TextFile.Substring(_ScriptStart) : _ScriptStart = TextFile.ToLower.IndexOf("</script>")
                If _ScriptStart > -1 Then TextFile = TextFile.Substring(_ScriptStart + "</script>".Length) : GoTo CheckCtrl
                _ScriptStart = TextFile.ToLower.IndexOf("<script") : TextFile = TextFile.Substring(_ScriptStart + "<script".Length) : GoTo CheckCtrl
            End If
            If LinkIndexHRef > -1 AndAlso (LinkIndexHRef < LinkIndexScr OrElse LinkIndexScr < 0) AndAlso (LinkIndexHRef < LinkIndexJavascript OrElse LinkIndexJavascript < 0) Then
                ' The marker counts as an attribute only if the last '<' before it comes after the
                ' last '>', which means it lies inside an open tag.
                LastStartTagIndex = TextFile.Substring(0, LinkIndexHRef).LastIndexOf("<"c) : LinkEndIndex = TextFile.Substring(0, LinkIndexHRef).LastIndexOf(">"c)
                If LastStartTagIndex <> -1 AndAlso LinkEndIndex < LastStartTagIndex Then
                    ' The text is advanced just past "href=", so the next pass finds the next
                    ' marker. LinkEndIndex is the end of this tag, and a quoted value must close
                    ' before it.
                    TextFile = TextFile.Substring(LinkIndexHRef) : TextFile = TextFile.Substring("href=".Length) : LinkEndIndex = TextFile.IndexOf(">"c)
                    If TextFile.IndexOf("""") = 0 Then
                        TextFile = TextFile.Substring(1)
                        If TextFile.IndexOf("""") > -1 AndAlso TextFile.IndexOf("""") < LinkEndIndex Then
                            Link = TextFile.Substring(0, TextFile.IndexOf(""""))
                            ' A bare "/" would match the first slash anywhere in the page. The
                            ' whole attribute text is recorded instead, so the rebuild replaces
                            ' that attribute and nothing else.
                            If Link = "/" Then RootLinkAttribute = "href=" & Chr(34) & "/" & Chr(34) : GoTo CheckCtrl
                        Else
                            Link = ""
                            GoTo CheckCtrl
                        End If
                    ElseIf TextFile.IndexOf("'") = 0 Then
                        TextFile = TextFile.Substring(1, TextFile.Length - 1)
                        If TextFile.IndexOf("'") > -1 AndAlso TextFile.IndexOf("'") < LinkEndIndex Then
                            Link = TextFile.Substring(0, TextFile.IndexOf("'"))
                            If Link = "/" Then RootLinkAttribute = "href=" & Chr(39) & "/" & Chr(39) : GoTo CheckCtrl
                        Else
                            Link = ""
                            GoTo CheckCtrl
                        End If
                    Else
                        ' An unquoted value ends at whichever comes first, the next space or the
                        ' tag's '>'.
                        _SpaceIndex = TextFile.IndexOf(" "c)
                        If LinkEndIndex > -1 OrElse _SpaceIndex > -1 Then
                            If LinkEndIndex > -1 Then
                                If LinkEndIndex > _SpaceIndex AndAlso _SpaceIndex > -1 Then
                                    Link = TextFile.Substring(0, _SpaceIndex)
                                    If Link = "/" Then RootLinkAttribute = "href=" & "/"
                                    GoTo CheckCtrl
                                Else
                                    Link = TextFile.Substring(0, LinkEndIndex)
                                    If Link = "/" Then RootLinkAttribute = "href=" & "/"
                                    GoTo CheckCtrl
                                End If
                            End If
                        End If
                        Link = ""
                    End If
                ElseIf LinkEndIndex > LastStartTagIndex OrElse LinkEndIndex = LastStartTagIndex Then
                    If TextFile.IndexOf(">"c) > -1 Then
                        TextFile = TextFile.Substring(TextFile.IndexOf(">"c) + 1)
                    Else
                        TextFile = ""
                    End If
                Else
                    TextFile = ""
                End If
            ElseIf LinkIndexScr > -1 AndAlso (LinkIndexScr < LinkIndexJavascript OrElse LinkIndexJavascript < 0) Then
                LastStartTagIndex = TextFile.Substring(0, LinkIndexScr).LastIndexOf("<"c) : LinkEndIndex = TextFile.Substring(0, LinkIndexScr).LastIndexOf(">"c)
                If LastStartTagIndex <> -1 AndAlso LinkEndIndex < LastStartTagIndex Then : TextFile = TextFile.Substring(LinkIndexScr) : TextFile = TextFile.Substring("src=".Length) : LinkEndIndex = TextFile.IndexOf(">"c)
                    If TextFile.IndexOf("""") = 0 Then
                        TextFile = TextFile.Substring(1)
                        If TextFile.IndexOf("""") > -1 AndAlso TextFile.IndexOf("""") < LinkEndIndex Then
                            Link = TextFile.Substring(0, TextFile.IndexOf(""""))
                        Else
                            Link = ""
                        End If
                    ElseIf TextFile.IndexOf("'") = 0 Then
                        TextFile = TextFile.Substring(1)
                        If TextFile.IndexOf("'") > -1 AndAlso TextFile.IndexOf("'") < LinkEndIndex Then
                            Link = TextFile.Substring(0, TextFile.IndexOf("'"))
                        Else
                            Link = ""
                        End If
                    End If
                ElseIf LinkEndIndex > LastStartTagIndex OrElse LinkEndIndex = LastStartTagIndex Then
                    If TextFile.IndexOf(">"c) > -1 Then
                        TextFile = TextFile.Substring(TextFile.IndexOf(">"c) + 1)
                    Else
                        TextFile = ""
                    End If
                Else
                    TextFile = ""
                End If
            ElseIf LinkIndexJavascript > -1 Then
                LastStartTagIndex = TextFile.Substring(0, LinkIndexJavascript).LastIndexOf("<"c) : LinkEndIndex = TextFile.Substring(0, LinkIndexJavascript).LastIndexOf(">"c)
                ' Unlike href and src, this marker is also accepted when no '<' comes before it.
                ' The link is the text up to the next single quote, provided that quote comes
                ' before the next '>'.
                If LastStartTagIndex = -1 OrElse LinkEndIndex < LastStartTagIndex Then : TextFile = TextFile.Substring(LinkIndexJavascript) : TextFile = TextFile.Substring("javascript:openwindow('".Length) : LinkEndIndex = TextFile.IndexOf(">"c)
                    If TextFile.ToLower.IndexOf("'"c) > -1 AndAlso TextFile.ToLower.IndexOf("'"c) < LinkEndIndex Then Link = TextFile.Substring(0, TextFile.ToLower.IndexOf("'"c)) Else Link = ""
                ElseIf LinkEndIndex > LastStartTagIndex Then
                    If TextFile.Length >= TextFile.IndexOf(">"c) + 1 Then
                        TextFile = TextFile.Substring(TextFile.IndexOf(">"c) + 1)
                    Else
                        TextFile = ""
                    End If
                Else
                    TextFile = ""
                End If
            End If
CheckCtrl:
            If Link <> "" Then 'Only files with links process them
                If (LinkIndexHRef > -1 OrElse LinkIndexScr > -1 OrElse LinkIndexJavascript > -1) Then
                    ' Continue Do skips a value that is itself a script call without recording a
                    ' pair.
                    If Link.ToLower Like "javascript:openwindow('*" Then Continue Do 'Skip javascript links
                    ' Relative links resolve against the page's final address, so links on a
                    ' redirected page resolve as the browser would resolve them.
                    If RedirectedArray(FileIndex) <> "" Then
                        OriginUri = New System.Uri(RedirectedArray(FileIndex))
                    Else
                        OriginUri = New System.Uri(LinkArray(FileIndex))
                    End If
                    AbsUri = New System.Uri(OriginUri, Link)
                    ' This is an exact string match against the stored link text, which is kept as
                    ' typed rather than normalised. A link that only differs in form from its
                    ' stored text is treated as external, as is one whose file was skipped or failed.
                    _ArrayIndex = Array.IndexOf(LinkArray, AbsUri.AbsoluteUri)
                    ' The link is made local only if its target was downloaded under a name and
                    ' did not fail.
                    If _ArrayIndex > -1 AndAlso LocalFileName(_ArrayIndex) <> "" AndAlso ErrorArray(_ArrayIndex) = False Then
                        If RedirectedArray(_ArrayIndex) <> "" Then
                            AbsUri = New System.Uri(RedirectedArray(_ArrayIndex))
                        End If
                        Ref = AbsUri.Segments(AbsUri.Segments.GetUpperBound(0)) : AbsLink = AbsUri.AbsoluteUri
                        ' The query and fragment are removed first so the local address ends with
                        ' the file name. The fragment is kept aside and added back to the relative
                        ' link.
                        If AbsUri.Query <> "" Then AbsLink = AbsLink.Replace(AbsUri.Query, "")
                        If AbsUri.Fragment <> "" Then
                            LinkFragment = AbsUri.Fragment : AbsLink = AbsLink.Replace(AbsUri.Fragment, "")
                        Else : LinkFragment = ""
                        End If
                        If Ref.Substring(Ref.Length - 1, 1) = "/" Then
                            LocalLink = AbsLink & LocalFileName(_ArrayIndex)
                        Else
                            LocalLink = AbsLink.Substring(0, AbsUri.AbsoluteUri.LastIndexOf(Ref)) & LocalFileName(_ArrayIndex)
                        End If
                        AbsUri = New System.Uri(LocalLink)
                            RelLink = OriginUri.MakeRelative(AbsUri)
                            If RelLink = "" Then
                                RelLink = Link
                            Else
                                RelLink &= LinkFragment
                            End If
                        ' MakeRelative returns the full address when the target is on another
                        ' host. The scheme is then removed and one "..\" is added per folder below
                        ' the downloader folder. For a page at ex.com\a\index.html with a target
                        ' on other.com, the result is "..\..\other.com/b/file.htm.9.htm".
                        If RelLink.ToLower Like "http://*" Then
                            RelLink = RelLink.Substring("http://".Length) : Ref = FileArray(FileIndex).Replace(_DownloadDir & "\" & DOWNLOADER & _DownloaderID.ToString & "\", "")
                            PathParts = Ref.Split("\"c)
                            For x = 0 To PathParts.GetUpperBound(0) - 1
                                RelLink = "..\" & RelLink
                            Next
                        ElseIf RelLink.ToLower Like "https://*" Then
                            RelLink = RelLink.Substring("https://".Length) : Ref = FileArray(FileIndex).Replace(_DownloadDir & "\" & DOWNLOADER & _DownloaderID.ToString & "\", "")
                            PathParts = Ref.Split("\"c)
                            For x = 0 To PathParts.GetUpperBound(0) - 1
                                RelLink = "..\" & RelLink
                            Next
                        ElseIf RelLink.ToLower Like "file://*" Then
                            RelLink = RelLink.Substring("file://".Length) : Ref = FileArray(FileIndex).Replace(_DownloadDir & "\" & DOWNLOADER & _DownloaderID.ToString & "\", "")
                            PathParts = Ref.Split("\"c)
                            For x = 0 To PathParts.GetUpperBound(0) - 1
                                RelLink = "..\" & RelLink
                            Next
                        End If
                        ' Each pair goes into the spare last slot, and both arrays then grow by
                        ' one, so the upper bound always points at an unused slot.
                        _ReplaceArray(_ReplaceArray.GetUpperBound(0)) = RelLink
                        If RootLinkAttribute = "" Then
                            _FindArray(_FindArray.GetUpperBound(0)) = Link
                        Else
                            _FindArray(_FindArray.GetUpperBound(0)) = RootLinkAttribute
                            _ReplaceArray(_ReplaceArray.GetUpperBound(0)) = RootLinkAttribute.Replace("/", RelLink)
                            RootLinkAttribute = ""
                        End If
                        ReDim Preserve _ReplaceArray(_ReplaceArray.GetUpperBound(0) + 1)
                        ReDim Preserve _FindArray(_FindArray.GetUpperBound(0) + 1)
                    Else
                        ' A link that stays external is replaced by its resolved absolute URI, so
                        ' a relative link still reaches the remote resource when the local copy is
                        ' opened.
                        _ReplaceArray(_ReplaceArray.GetUpperBound(0)) = AbsUri.AbsoluteUri
                        If RootLinkAttribute = "" Then
                            _FindArray(_FindArray.GetUpperBound(0)) = Link
                        Else
                            _FindArray(_FindArray.GetUpperBound(0)) = RootLinkAttribute
                            _ReplaceArray(_ReplaceArray.GetUpperBound(0)) = RootLinkAttribute.Replace("/", AbsUri.AbsoluteUri)
                            RootLinkAttribute = ""
                        End If
                        ReDim Preserve _ReplaceArray(_ReplaceArray.GetUpperBound(0) + 1)
                        ReDim Preserve _FindArray(_FindArray.GetUpperBound(0) + 1)
                    End If
                End If
            End If
        Loop
        ' The rebuild starts from the original text. Each find string is searched for only after
        ' the previous replacement because the pairs were recorded in document order. With no
        ' pairs, newHTML begins as Nothing and the text is returned unchanged.
        TextFile = tempHTML : tempHTML = ""
        For x = 0 To _ReplaceArray.GetUpperBound(0) - 1
            _FindIndex = TextFile.IndexOf(_FindArray(x))
            newHTML &= TextFile.Substring(0, _FindIndex)
            TextFile = TextFile.Substring(_FindIndex + _FindArray(x).Length)
            newHTML &= _ReplaceArray(x)
        Next : newHTML &= TextFile
        Return newHTML
    End Function

End Class
