' Crawls a site level by level, starting from one base url, on a background controller thread. The
' controller hands each url to a ThreadingPageDownloader, each on its own worker thread, with at
' most NumberOfThreads workers at once. Workers report back through Message and _Error events.
' Their handlers merge new links into the url list, collect found items and errors, and re-raise
' Progress, Found and _Error. The shared arrays have their own locks because the handlers can run
' while the controller reads them. After construction, Start runs the crawl, which ends by raising
' Ready, or Aborted when stopped without update.
Option Explicit On
Option Strict On


Partial Public Class PageDownloader
    Public Event Progress(ByVal sender As Object, ByVal e As PageDownloaderProgressEventArgs)
    Public Event Ready(ByVal sender As Object, ByVal e As PageDownloaderReadyEventArgs)
    Public Event _Error(ByVal sender As Object, ByVal e As PageDownloaderErrorEventArgs)
    Public Event Aborted(ByVal sender As Object, ByVal e As PageDownloaderAbortedEventArgs)
    Public Event Found(ByVal sender As Object, ByVal e As PageDownloaderFoundEventArgs)

    ' String arrays to store raw data from threaded downloader
    Private UrlArray(0) As String
    ''' <summary>
    ''' FoundItems keeps one empty slot at its end: an item is written into the last slot and then
    ''' the array grows, so its upper bound equals the number of distinct items.
    ''' </summary>
    Private FoundItems(0) As String

    ''' <summary>
    ''' Errors uses the same trailing empty slot, so each error fills the last entry before the
    ''' array grows.
    ''' </summary>
    Private Errors(0) As _Error

    ''' <summary>
    ''' Hit tables record urls and found items seen more than once; index 0 stays empty and each
    ''' repeat is added once, so an upper bound is the count of distinct repeats.
    ''' </summary>
    Private HitTableUrlArray(0) As String
    Private HitTableFoundItems(0) As String

    ' Page each url was found on
    Private Pages(0) As String

    ' Locks for arraylists
    Private lockErrors As New Object()
    ''' <summary>
    ''' lockUrlArray guards UrlArray, Pages and HitTableUrlArray together, since Pages must stay
    ''' index-parallel to UrlArray; lockFoundItems guards FoundItems and HitTableFoundItems.
    ''' </summary>
    Private lockUrlArray As New Object()
    Private lockFoundItems As New Object()

    ' Values passed in by user
    Private _DownloaderID As Integer
    Private _SiteID As Long
    Private _TotalLevels As Integer
    Private _LinkPatternToFind As String
    Private _LinkPatternToFollow As String
    Private _NumberOfThreads As Integer
    Private _Retries As Integer
    Private _MinimumFileSize As Integer
    Private _MaximumFileSize As Integer
    Private _Timeout As Integer
    Private _UserAgent As String

    ' Throughout the progress of download, update these
    Private CurrentLevel As Integer
    ''' <summary>
    ''' Inclusive bounds of the current level's slice of UrlArray; both start at 0, so level 0 is
    ''' only the base url.
    ''' </summary>
    Private LevelLastIndex As Integer
    Private PriorLevelLastIndex As Integer
    ''' <summary>
    ''' Pages finished in the current level; reset at the start of each level and sent with
    ''' Progress.
    ''' </summary>
    Private DownloadCounter As Integer
    Private _AbortThreads, _AbortThreadsAndUpdate, _IsRegex As Boolean

    ' Thread and array of new threaded objects
    Private PDThread As Threading.Thread
    ''' <summary>
    ''' Holds the downloader running in each ThreadArray slot at the same index, so an abort can
    ''' reach every running object.
    ''' </summary>
    Private _ThreadingPageDownloader() As ThreadingPageDownloader

    ' Property handlers for the UI to abort the download
    Public Property AbortThreads() As Boolean
        Get
            ' Both abort properties lock the System.Boolean type object, so reads and writes of
            ' either flag share one lock while PDThread polls AbortThreads.
            SyncLock (Me._AbortThreads.GetType())
                Return _AbortThreads
            End SyncLock
        End Get
        Set(ByVal Value As Boolean)
            SyncLock (Me._AbortThreads.GetType())
                _AbortThreads = Value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Only AbortThreads stops the crawl; this flag chooses, once stopped, whether the results so
    ''' far go out through Ready instead of Aborted.
    ''' </summary>
    Public Property AbortThreadsAndUpdate() As Boolean
        Get
            SyncLock (Me._AbortThreadsAndUpdate.GetType())
                Return _AbortThreadsAndUpdate
            End SyncLock
        End Get
        Set(ByVal Value As Boolean)
            SyncLock (Me._AbortThreadsAndUpdate.GetType())
                _AbortThreadsAndUpdate = Value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Constructor-- the page defaults to the base url
    ''' </summary>
    Public Sub New(ByVal DownloaderID As Integer, _
        ByVal SiteID As Long, _
        ByVal BaseUrl As String, _
        ByVal LinkPatternToFollow As String, _
        ByVal LinkPatternToFind As String, _
        ByVal TotalLevels As Integer, _
        ByVal NumberOfThreads As Integer, _
        ByVal Retries As Integer, _
        ByVal MinimumFileSize As Integer, _
        ByVal MaximumFileSize As Integer, _
        ByVal Timeout As Integer, _
        ByVal UserAgent As String, _
        ByVal IsRegex As Boolean)
        _DownloaderID = DownloaderID
        _SiteID = SiteID
        ' The base url becomes UrlArray(0), the single url of level 0.
        UrlArray(0) = BaseUrl
        ' With no page given, the base url is also recorded as the page it was found on.
        Pages(0) = BaseUrl
        _LinkPatternToFollow = LinkPatternToFollow
        _LinkPatternToFind = LinkPatternToFind
        _TotalLevels = TotalLevels
        _NumberOfThreads = NumberOfThreads
        _Retries = Retries
        _MinimumFileSize = MinimumFileSize
        _MaximumFileSize = MaximumFileSize
        _Timeout = Timeout
        _UserAgent = UserAgent
        _IsRegex = IsRegex
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(ByVal DownloaderID As Integer, _
        ByVal SiteID As Long, _
        ByVal BaseUrl As String, _
        ByVal Page As String, _
        ByVal LinkPatternToFollow As String, _
        ByVal LinkPatternToFind As String, _
        ByVal TotalLevels As Integer, _
        ByVal NumberOfThreads As Integer, _
        ByVal Retries As Integer, _
        ByVal MinimumFileSize As Integer, _
        ByVal MaximumFileSize As Integer, _
        ByVal Timeout As Integer, _
        ByVal UserAgent As String, _
        ByVal IsRegex As Boolean)
        _DownloaderID = DownloaderID
        _SiteID = SiteID
        UrlArray(0) = BaseUrl
        ' Here the caller names the page that the base url is reported against.
        Pages(0) = Page
        _LinkPatternToFollow = LinkPatternToFollow
        _LinkPatternToFind = LinkPatternToFind
        _TotalLevels = TotalLevels
        _NumberOfThreads = NumberOfThreads
        _Retries = Retries
        _MinimumFileSize = MinimumFileSize
        _MaximumFileSize = MaximumFileSize
        _Timeout = Timeout
        _UserAgent = UserAgent
        _IsRegex = IsRegex
    End Sub

    ''' <summary>
    ''' Spawns new thread to start isolated thread process for crawling controller
    ''' </summary>
    Public Sub Start()
        ' Spawn off threading method as its own thread so the UI can continue
        ' running seperately from the downloader method
        PDThread = New Threading.Thread(AddressOf StartThreadingDownload)
        PDThread.Priority = Threading.ThreadPriority.Lowest
        PDThread.Start()
    End Sub

    ''' <summary>
    ''' Crawl controller: runs on PDThread and fetches the site level by level. Each level is the
    ''' slice UrlArray(PriorLevelLastIndex) to UrlArray(LevelLastIndex); the links to follow that
    ''' ThreadMessageHandler appends during a level make up the next one.
    ''' </summary>
    Private Sub StartThreadingDownload()
        ' One slot per allowed worker; a slot is reused once its thread has ended.
        Dim ThreadArray(_NumberOfThreads - 1) As Threading.Thread
        Dim i, x As Integer
        ReDim _ThreadingPageDownloader(_NumberOfThreads - 1)

        Do While CurrentLevel < _TotalLevels AndAlso Not AbortThreads
            ' Counted from 0 per level; the handlers add one for each Message or _Error event.
            DownloadCounter = 0
            For i = PriorLevelLastIndex To LevelLastIndex
                If AbortThreads Then Exit For
                ' Wait for a slot that is empty or holds a finished thread, as FileDownloader does.
                Do
                    For x = 0 To ThreadArray.GetUpperBound(0)
                        ' Exit Do leaves both loops with x at the free slot, which the lines below
                        ' fill; otherwise the scan repeats every millisecond.
                        If ThreadArray(x) Is Nothing OrElse Not ThreadArray(x).IsAlive Then Exit Do
                    Next
                    Threading.Thread.Sleep(1)
                Loop
                Dim Url, Page As String
                Dim HitUrls(), HitFoundItems() As String
                ' The url, its page and the hit tables are read under their locks because the
                ' handlers may be growing these arrays at the same moment; ReDim Preserve puts a
                ' new array in place, so HitUrls keeps the table as it is now.
                SyncLock lockUrlArray
                    Url = UrlArray(i)
                    Page = Pages(i)
                    HitUrls = HitTableUrlArray
                End SyncLock
                SyncLock lockFoundItems
                    HitFoundItems = HitTableFoundItems
                End SyncLock
                ' Links to follow are collected only when another level comes after this one.
                Dim Downloader As New ThreadingPageDownloader(_DownloaderID, Page, Url, _LinkPatternToFind, _LinkPatternToFollow, _Retries, CurrentLevel < _TotalLevels - 1, _MinimumFileSize, _MaximumFileSize, _Timeout, HitUrls, HitFoundItems, _UserAgent, _IsRegex)
                AddHandler Downloader.Message, AddressOf ThreadMessageHandler
                AddHandler Downloader._Error, AddressOf ThreadErrorHandler
                ' Stored at the slot's index so the abort loop below can set its AbortThread.
                _ThreadingPageDownloader(x) = Downloader
                ThreadArray(x) = New Threading.Thread(AddressOf Downloader.Start)
                ThreadArray(x).Priority = Threading.ThreadPriority.Lowest
                ThreadArray(x).Start()
            Next
            If AbortThreads Then
                For x = 0 To _ThreadingPageDownloader.GetUpperBound(0)
                    ' Workers still running are told to stop; the Join below then waits for them.
                    If Not _ThreadingPageDownloader(x) Is Nothing Then _ThreadingPageDownloader(x).AbortThread = True
                Next
            End If
            ' The whole level is done before the next one starts, or before the end.
            For x = 0 To ThreadArray.GetUpperBound(0)
                ' Joining every worker means all urls the level's pages added are in place before
                ' the slice is moved.
                If Not ThreadArray(x) Is Nothing Then ThreadArray(x).Join()
            Next
            SyncLock lockUrlArray
                ' A level that added no url ends the crawl.
                If UrlArray.GetUpperBound(0) = LevelLastIndex Then Exit Do
                ' The next slice starts after this one and runs to the newest url: if level 0 was
                ' 0 to 0 and its page added four urls, level 1 is 1 to 4.
                PriorLevelLastIndex = LevelLastIndex + 1
                LevelLastIndex = UrlArray.GetUpperBound(0)
            End SyncLock
            ' Exit Do above skips this, so CurrentLevel stays at the last level crawled.
            CurrentLevel += 1
        Loop

        ' Ready goes out both for a finished crawl and for an abort with update; Ready and Aborted
        ' are raised on PDThread, not on the thread that called Start.
        If AbortThreads AndAlso Not AbortThreadsAndUpdate Then
            RaiseEvent Aborted(Me, New PageDownloaderAbortedEventArgs(_DownloaderID))
        Else
            ' FoundItems and Errors are passed as they stand, each with its empty trailing slot.
            RaiseEvent Ready(Me, New PageDownloaderReadyEventArgs(_DownloaderID, FoundItems, Errors, _SiteID, _LinkPatternToFollow, _LinkPatternToFind))
        End If
    End Sub

    Public Sub PauseDownload()
        If Not PDThread Is Nothing Then
            Try
                ' Only the controller thread is suspended: workers already started keep running
                ' and raising events, while no new ones start.
                PDThread.Suspend()
            Catch ex As Threading.ThreadStateException
                ' ignore
            End Try
        End If
    End Sub

    Public Sub ResumeDownload()
        If Not PDThread Is Nothing Then
            Try
                ' Resume throws ThreadStateException when the thread is not suspended, so a resume
                ' without a pause does nothing.
                PDThread.Resume()
            Catch ex As Threading.ThreadStateException
                ' ignore
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Handles message events from the inner threading object
    ''' </summary>
    Private Sub ThreadMessageHandler(ByVal sender As Object, ByVal e As ThreadingPageDownloaderMessageEventArgs)
        Dim x As Integer
        Dim HitCount As Long
        Dim FoundArgs As PageDownloaderFoundEventArgs

        ' Add what needs to be added
        SyncLock (lockUrlArray)
            ' The loop stops before each incoming list's last entry, so that entry is never read.
            For x = 0 To (e.GetUrlList.GetUpperBound(0) - 1)
                ' A url not yet in UrlArray is appended with its page, which puts it past
                ' LevelLastIndex and so into the next level's slice; a known url goes once into
                ' the hit table.
                If Array.IndexOf(UrlArray, e.GetUrlList(x)) = -1 Then
                    ' Both arrays grow together so Pages(i) stays the page of UrlArray(i).
                    ReDim Preserve UrlArray(UrlArray.GetUpperBound(0) + 1)
                    ReDim Preserve Pages(Pages.GetUpperBound(0) + 1)
                    UrlArray(UrlArray.GetUpperBound(0)) = e.GetUrlList(x)
                    Pages(Pages.GetUpperBound(0)) = e.GetCurrentPage
                Else
                    If Array.IndexOf(HitTableUrlArray, e.GetUrlList(x)) = -1 Then
                        ReDim Preserve HitTableUrlArray(HitTableUrlArray.GetUpperBound(0) + 1)
                        HitTableUrlArray(HitTableUrlArray.GetUpperBound(0)) = e.GetUrlList(x)
                    End If
                End If
            Next x
        End SyncLock

        SyncLock (lockFoundItems)
            ' Same rule as for urls: stop before the last entry, store new items, and note repeats
            ' once in the hit table.
            For x = 0 To (e.GetFoundUrlList.GetUpperBound(0) - 1)
                If Array.IndexOf(FoundItems, e.GetFoundUrlList(x)) = -1 Then
                    FoundItems(FoundItems.GetUpperBound(0)) = e.GetFoundUrlList(x)
                    ReDim Preserve FoundItems(FoundItems.GetUpperBound(0) + 1)
                Else
                    If Array.IndexOf(HitTableFoundItems, e.GetFoundUrlList(x)) = -1 Then
                        ReDim Preserve HitTableFoundItems(HitTableFoundItems.GetUpperBound(0) + 1)
                        HitTableFoundItems(HitTableFoundItems.GetUpperBound(0)) = e.GetFoundUrlList(x)
                    End If
                End If
            Next x
        End SyncLock

        ' increment download counter
        System.Threading.Interlocked.Increment(DownloadCounter)
        SyncLock (lockUrlArray)
            ' HitCount is the sum of both hit tables' upper bounds, that is, distinct repeated
            ' urls plus distinct repeated found items, each read under its own lock.
            HitCount = HitTableUrlArray.GetUpperBound(0)
        End SyncLock
        SyncLock (lockFoundItems)
            HitCount = HitCount + HitTableFoundItems.GetUpperBound(0)
        End SyncLock

        ' Sends pages done, the slice width, the zero-based level and the hit count; for slice 1
        ' to 4 with two pages done it sends 2 and 3, which the event args show as 2 of 4.
        RaiseEvent Progress(Me, New PageDownloaderProgressEventArgs(_DownloaderID, DownloadCounter, LevelLastIndex - PriorLevelLastIndex, CurrentLevel, _TotalLevels, HitCount))

        SyncLock (lockFoundItems)
            ' The count is read under the lock, but Found is raised outside it, so its handlers
            ' run without holding lockFoundItems.
            FoundArgs = New PageDownloaderFoundEventArgs(_DownloaderID, FoundItems.GetUpperBound(0))
        End SyncLock
        RaiseEvent Found(Me, FoundArgs)
    End Sub

    Private Sub ThreadErrorHandler(ByVal sender As Object, ByVal e As ThreadingPageDownloaderErrorEventArgs)
        Dim ErrorArgs As PageDownloaderErrorEventArgs
        Dim HitCount As Long

        SyncLock (lockErrors)
            ' Each error stores a level counted down from TotalLevels: with 3 levels, an error in
            ' level 0 is stored as 3 and one in level 2 as 1.
            Errors(Errors.GetUpperBound(0)).ErrorMessage = e.GetErrorMessage
            Errors(Errors.GetUpperBound(0)).CurrentLink = e.GetCurrentLink
            Errors(Errors.GetUpperBound(0)).Level = _TotalLevels - CurrentLevel
            Errors(Errors.GetUpperBound(0)).Page = e.GetCurrentPage
            ReDim Preserve Errors(Errors.GetUpperBound(0) + 1)
            ' The count sent is taken after this error is stored, so it includes the current error.
            ErrorArgs = New PageDownloaderErrorEventArgs(_DownloaderID, Errors.GetUpperBound(0))
        End SyncLock
        ' Raised outside lockErrors, as Found is.
        RaiseEvent _Error(Me, ErrorArgs)

        ' A failed page counts as done too, so failures advance progress just as successes do.
        System.Threading.Interlocked.Increment(DownloadCounter)
        SyncLock (lockUrlArray)
            HitCount = HitTableUrlArray.GetUpperBound(0)
        End SyncLock
        SyncLock (lockFoundItems)
            HitCount = HitCount + HitTableFoundItems.GetUpperBound(0)
        End SyncLock

        RaiseEvent Progress(Me, New PageDownloaderProgressEventArgs(_DownloaderID, DownloadCounter, LevelLastIndex - PriorLevelLastIndex, CurrentLevel, _TotalLevels, HitCount))
    End Sub

End Class
