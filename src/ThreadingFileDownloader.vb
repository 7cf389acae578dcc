' Downloads one address into a file on disk and reports the outcome by event. The constructor
' removes any fragment and prepares an HttpWebRequest; DownloadFile reads the content type and
' charset from the response, streams the body into the file and raises Ready with the file index,
' content type and charset. A WebException is retried by calling DownloadFile again with a fresh
' request until the retry count is used up, and then _Error is raised; any other exception raises
' _Error at once.
Imports System.Threading
Imports System.Net

Public Class ThreadingFileDownloader
    Public Event Ready(ByVal sender As Object, ByVal e As ThreadingFileDownloaderReadyEventArgs)
    Public Event _Error(ByVal sender As Object, ByVal e As ThreadingFileDownloaderErrorEventArgs)

    Private _HttpWebRequest As HttpWebRequest

    Private _DownloaderID As Integer
    ''' <summary>
    ''' Counts retries already made and starts at 0, so a failing download is tried Retries + 1
    ''' times in all, e.g. 3 attempts when Retries is 2.
    ''' </summary>
    Private RetryCount As Integer
    Private _Retries As Integer
    Private _FileIndex As Integer
    ''' <summary>
    ''' ContentType and Charset start as Nothing, which VB's = treats as equal to "", so the first
    ''' attempt fills them and a retry keeps values already read.
    ''' </summary>
    Private ContentType As String
    Private Charset As String
    Private _ServicePoint As ServicePoint
    Private _Uri As Uri
    Private _FileName As String
    Private _AbortThread As Boolean

    '-----------------------------------------------------------------
    ' COMMENT: Initialize ThreadingFileDownloader.
    '-----------------------------------------------------------------
    Public Sub New(ByVal DownloaderID As Integer, ByVal Url As System.Uri, ByVal FileName As String, ByVal Retries As Integer, ByVal Timeout As Integer, ByVal UserAgent As String, ByVal FileIndex As Integer)
        If Url.Fragment = "" Then
            _Uri = New Uri(Url.AbsoluteUri)
        Else
            _Uri = New Uri(Url.AbsoluteUri.Replace(Url.Fragment, ""))
        End If
        _FileName = FileName
        _Retries = Retries
        _DownloaderID = DownloaderID
        _FileIndex = FileIndex

        _ServicePoint = ServicePointManager.FindServicePoint(_Uri)
        ' The request is reused by every GetResponse call of one attempt in DownloadFile; repeated
        ' GetResponse calls on one request return the same response. Each retry makes a new one.
        _HttpWebRequest = CType(WebRequest.Create(_Uri.AbsoluteUri), HttpWebRequest)
        ' Timeout is given in seconds; HttpWebRequest takes milliseconds.
        _HttpWebRequest.Timeout = Timeout * 1000
        _HttpWebRequest.UserAgent = UserAgent
    End Sub

    Public Property AbortThread() As Boolean
        Get
            ' The lock object is the Boolean type object, one object shared by every instance that
            ' locks on it.
            SyncLock _AbortThread.GetType()
                Return _AbortThread
            End SyncLock
        End Get
        Set(ByVal Value As Boolean)
            SyncLock _AbortThread.GetType()
                _AbortThread = Value
            End SyncLock
        End Set
    End Property

    '-----------------------------------------------------------------
    ' COMMENT: Download the file.
    '-----------------------------------------------------------------    
    Public Sub DownloadFile()
        Try
            ' With the abort flag already set nothing is requested or written, yet Ready is still
            ' raised below with whatever content type and charset are held, possibly Nothing.
            If Not _AbortThread Then
                If ContentType = "" Then
                    ContentType = _HttpWebRequest.GetResponse.ContentType
                End If

                If Charset = "" Then
                    Dim _HttpWebResponse As HttpWebResponse = CType(_HttpWebRequest.GetResponse, HttpWebResponse)
                    Charset = _HttpWebResponse.CharacterSet
                    ' With no charset from the response it is taken from the content type: in
                    ' "text/html; charset=utf-8" the text after "charset=" gives "utf-8", along
                    ' with anything after it; with no such parameter "iso-8859-1" is used.
                    If Charset = "" Then
                        Dim IdxOfCharSet As Integer = ContentType.ToLower.IndexOf("charset=")
                        If IdxOfCharSet > -1 Then
                            Charset = ContentType.Substring(IdxOfCharSet + "charset=".Length())
                        Else
                            Charset = "iso-8859-1"
                        End If
                    End If
                End If

                Dim _ReadStream As System.IO.Stream
                Dim _FileStream As System.IO.FileStream
                Dim _ReadBuffer(8192) As Byte
                Dim SizeOfDataRead As Integer
                Dim _WebResponse As WebResponse = _HttpWebRequest.GetResponse

                Try
                    _ReadStream = _WebResponse.GetResponseStream
                    ' FileMode.Create truncates an existing file, so a retry rewrites the file
                    ' from the start.
                    _FileStream = New System.IO.FileStream(_FileName, IO.FileMode.Create)
                    SizeOfDataRead = _ReadStream.Read(_ReadBuffer, 0, _ReadBuffer.Length)

                    Do While (SizeOfDataRead > 0)
                        _FileStream.Write(_ReadBuffer, 0, SizeOfDataRead)
                        SizeOfDataRead = _ReadStream.Read(_ReadBuffer, 0, _ReadBuffer.Length)
                    Loop
                    _FileStream.Flush()
                Finally
                    ' Closed after a failure too, so that a retry can open the file again.
                    If Not _FileStream Is Nothing Then _FileStream.Close()
                    If Not _ReadStream Is Nothing Then _ReadStream.Close()
                    _WebResponse.Close()
                End Try
                _HttpWebRequest = Nothing
                _ServicePoint = Nothing
            End If

            Dim myThreadingFileDownloaderReadyEventArgs As ThreadingFileDownloaderReadyEventArgs = New ThreadingFileDownloaderReadyEventArgs(_FileIndex, ContentType, Charset)
            RaiseEvent Ready(Me, myThreadingFileDownloaderReadyEventArgs)
        Catch _WebException As WebException
            ' Only WebExceptions are retried; once RetryCount reaches Retries the request is
            ' dropped and _Error reports the file index, the message and the fragment-free
            ' address.
            If RetryCount = _Retries Then
                _HttpWebRequest = Nothing
                _ServicePoint = Nothing
                Dim myThreadingFileDownloaderErrorEventArgs As ThreadingFileDownloaderErrorEventArgs = New ThreadingFileDownloaderErrorEventArgs(_FileIndex, _WebException.Message, _Uri.AbsoluteUri)
                RaiseEvent _Error(Me, myThreadingFileDownloaderErrorEventArgs)
            Else
                RetryCount += 1
                ' A failed request keeps its error, so the retry sends a new one with its settings.
                Dim _FailedRequest As HttpWebRequest = _HttpWebRequest
                _HttpWebRequest = CType(WebRequest.Create(_Uri.AbsoluteUri), HttpWebRequest)
                _HttpWebRequest.Timeout = _FailedRequest.Timeout
                _HttpWebRequest.UserAgent = _FailedRequest.UserAgent
                ' The recursive call raises Ready or _Error itself, so this frame just returns
                ' afterwards.
                DownloadFile()
            End If
        Catch e As Exception
            ' Any other exception, including a file or stream error, ends the download at once
            ' without a retry.
            Dim myThreadingFileDownloaderErrorEventArgs As ThreadingFileDownloaderErrorEventArgs
            _HttpWebRequest = Nothing
            _ServicePoint = Nothing
            myThreadingFileDownloaderErrorEventArgs = New ThreadingFileDownloaderErrorEventArgs(_FileIndex, e.Message, _Uri.AbsoluteUri)
            RaiseEvent _Error(Me, myThreadingFileDownloaderErrorEventArgs)
        End Try
    End Sub
End Class
