' Fetches one HTML page, pulls candidate links out of its markup and reports them by event. The
' caller constructs the object with patterns and the hit tables of addresses already known, then
' calls Start, which prepares a request and runs DownloadPage. DownloadPage reads the page when it
' is HTML within the size window and hands the text to FindLinks, which cuts out each href=, src=
' or javascript:openwindow(' value and passes it to FixAndStoreLink or its regex variant. Those
' resolve the link against the page address and append it to UrlArray (links to follow) or
' FoundItems (matching items). Message then delivers both arrays, or _Error reports the failure.
Imports System.Threading
Imports System.Net
Imports System.IO
Imports System.Text.RegularExpressions
Public Class ThreadingPageDownloader
    Public Event Message(ByVal sender As Object, ByVal e As ThreadingPageDownloaderMessageEventArgs)
    Public Event _Error(ByVal sender As Object, ByVal e As ThreadingPageDownloaderErrorEventArgs)

    ' HitTable
    Private _DownloaderId As Integer
    ''' <summary>
    ''' Page is not used for the download; it is only passed back in the error event.
    ''' </summary>
    Private _Page As String
    Private _BaseUrl As Uri
    Private _LinkPatternToFind As String
    Private _LinkPatternToFollow As String
    Private _Retries As Integer
    Private _SaveUrlArray As Boolean
    ''' <summary>
    ''' Size limits are in kilobytes; DownloadPage multiplies them by 1024 before comparing them
    ''' with the response length.
    ''' </summary>
    Private _MinimumFileSize As Long
    Private _MaximumFileSize As Long
    Private _Timeout As Integer
    Private _UserAgent As String
    Private _HitTableUrlArray() As String = New String(0) {}
    Private _HitTableFoundItems() As String = New String(0) {}
    ''' <summary>
    ''' RedirectedAddress, ContentType and FileSize are read once from the response and kept, so a
    ''' retry skips reading those already set; Nothing strings compare equal to "", and a Nothing
    ''' Long is 0.
    ''' </summary>
    Private RedirectedAddress As String
    Private ContentType As String
    ''' <summary>
    ''' Set only when BaseUrl parses as a URI; otherwise Start does nothing and no event is raised.
    ''' </summary>
    Private UriCheck As Boolean
    Private RetryCount As Integer
    ''' <summary>
    ''' Results of this page. Each array starts with one unset slot; a store writes into the last
    ''' slot and then grows the array by one, so the last element is always unset: after two links
    ''' UrlArray has three elements, the third Nothing.
    ''' </summary>
    Private FoundItems() As String = New String(0) {}
    Private UrlArray() As String = New String(0) {}

    Private _HttpWebRequest As HttpWebRequest
    Private _ServicePoint As ServicePoint
    ''' <summary>
    ''' Chooses regular-expression matching for both patterns instead of VB Like wildcards.
    ''' </summary>
    Private _IsRegex As Boolean
    Private FileSize As Long
    Private _AbortThread As Boolean

    '-----------------------------------------------------------------
    ' COMMENT: Initialize ThreadingPageDownloader object
    '-----------------------------------------------------------------  
    Public Sub New(ByVal DownloaderID As Integer, ByVal Page As String, ByVal BaseUrl As String, ByVal LinkPatternToFind As String, ByVal LinkPatternToFollow As String, ByVal Retries As Integer, ByVal SaveUrlArray As Boolean, ByVal MinimumFileSize As Integer, ByVal MaximumFileSize As Integer, ByVal Timeout As Integer, ByVal HitTableUrlArray() As String, ByVal HitTableFoundItems() As String, ByVal UserAgent As String, ByVal IsRegex As Boolean)
        MyBase.New()

        _DownloaderId = DownloaderID
        _Page = Page
        _LinkPatternToFind = LinkPatternToFind
        _LinkPatternToFollow = LinkPatternToFollow
        _Retries = Retries
        _SaveUrlArray = SaveUrlArray
        _MinimumFileSize = MinimumFileSize
        _MaximumFileSize = MaximumFileSize
        _Timeout = Timeout
        _UserAgent = UserAgent

        ' Create a Uri from BaseUrl
        Try
            _BaseUrl = New Uri(BaseUrl)
            UriCheck = True
        Catch ex As Exception
            ' Do nothing
        End Try

        ' ReDim sizes a new array, but the assignment that follows replaces it with the caller's
        ' array, so the hit tables are the caller's own arrays and are only read here; a Nothing
        ' argument makes GetUpperBound throw from the constructor.
        ReDim _HitTableUrlArray(HitTableUrlArray.GetUpperBound(0))
        _HitTableUrlArray = HitTableUrlArray

        ReDim _HitTableFoundItems(HitTableFoundItems.GetUpperBound(0))
        _HitTableFoundItems = HitTableFoundItems

        _IsRegex = IsRegex
    End Sub

    Public Sub Start()
        If UriCheck = True Then
            ' HttpWebRequest setup
            _ServicePoint = ServicePointManager.FindServicePoint(_BaseUrl)
            ' This request serves every GetResponse call of the first attempt in DownloadPage.
            ' Each retry makes a new one.
            _HttpWebRequest = CType(WebRequest.Create(_BaseUrl.AbsoluteUri), HttpWebRequest)
            ' Timeout is in seconds; HttpWebRequest takes milliseconds.
            _HttpWebRequest.Timeout = _Timeout * 1000
            _HttpWebRequest.UserAgent = _UserAgent

            ' Start download of page
            DownloadPage(_BaseUrl.AbsoluteUri)
        End If
    End Sub

    Public Property AbortThread() As Boolean
        Get
            ' Locks on the Boolean type object, which the file downloader also locks on, so all
            ' instances of both classes share this lock.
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
    ' COMMENT: Download the webpage
    '-----------------------------------------------------------------
    Private Sub DownloadPage(ByVal UrlToDownload As String)
        Try
            If Not _AbortThread Then
                If RedirectedAddress = "" Then
                    ' The first GetResponse sends the request. ResponseUri is the address reached
                    ' after any redirects, and when it differs the page address becomes that
                    ' target, so relative links resolve against it and later retries request it.
                    RedirectedAddress = _HttpWebRequest.GetResponse.ResponseUri.AbsoluteUri
                    If RedirectedAddress <> _BaseUrl.AbsoluteUri AndAlso RedirectedAddress <> "" Then
                        _BaseUrl = New Uri(RedirectedAddress)
                    End If
                End If

                If ContentType = "" Then
                    ContentType = _HttpWebRequest.GetResponse.ContentType
                End If
                ' For a Long, Nothing means 0, so the length is read while it is 0; ContentLength
                ' is -1 when the server gives no length.
                If FileSize = Nothing Then
                    FileSize = _HttpWebRequest.GetResponse.ContentLength
                End If
                ' Like with a trailing * also accepts parameters, e.g. "text/html; charset=utf-8";
                ' any other type has its response closed and is still reported as "OK" with empty
                ' results.
                If ContentType.ToLower Like "text/html*" Then
                    ' With Minimum 10 and Maximum 500, a page of 10240 to 512000 bytes is read; an
                    ' unknown length of -1 is read whatever the limits.
                    If (FileSize >= _MinimumFileSize * 1024 AndAlso FileSize <= _MaximumFileSize * 1024) OrElse FileSize = -1 Then
                        Dim _Response As WebResponse = _HttpWebRequest.GetResponse
                        Dim _ReadStream As Stream = _Response.GetResponseStream
                        Dim Download As String
                        Try
                            ' The body is decoded as UTF-8 whatever charset the response names.
                            Dim _ReadStreamReader As StreamReader = New StreamReader(_ReadStream, System.Text.Encoding.UTF8)
                            Download = _ReadStreamReader.ReadToEnd
                        Finally
                            _ReadStream.Close()
                            _Response.Close()
                        End Try

                        If Download <> "" Then
                            FindLinks(Download)
                            Download = ""
                        End If
                    Else
                        _HttpWebRequest.GetResponse.Close()
                    End If
                Else
                    _HttpWebRequest.GetResponse.Close()
                End If
            Else
                ' With the abort flag set, the request is still sent and its response closed, and
                ' then Message is raised with "OK" and whatever the arrays hold.
                _HttpWebRequest.GetResponse.Close()
                _HttpWebRequest = Nothing
                _ServicePoint = Nothing
            End If

            ' Send event object.
            Dim myThreadingPageDownloaderMessageEventArgs As ThreadingPageDownloaderMessageEventArgs = New ThreadingPageDownloaderMessageEventArgs("OK", _BaseUrl.AbsoluteUri, UrlArray, FoundItems)
            RaiseEvent Message(Me, myThreadingPageDownloaderMessageEventArgs)
        Catch _WebException As WebException

            ' Only WebExceptions are retried. With Retries 2, up to three attempts are made, each
            ' retry calling DownloadPage recursively with a new request for the current page
            ' address; the nested call raises its own event.
            If RetryCount = _Retries Then
                _HttpWebRequest = Nothing
                _ServicePoint = Nothing

                ' The error names UrlToDownload, the address Start passed in before any redirect,
                ' not the redirect target.
                Dim myThreadingPageDownloaderErrorEventArgs As ThreadingPageDownloaderErrorEventArgs = New ThreadingPageDownloaderErrorEventArgs(_WebException.Message, UrlToDownload, _Page)
                RaiseEvent _Error(Me, myThreadingPageDownloaderErrorEventArgs)
            Else
                RetryCount += 1
                ' A failed request keeps its error, so the retry sends a new one.
                _HttpWebRequest = CType(WebRequest.Create(_BaseUrl.AbsoluteUri), HttpWebRequest)
                _HttpWebRequest.Timeout = _Timeout * 1000
                _HttpWebRequest.UserAgent = _UserAgent
                DownloadPage(UrlToDownload)
            End If
        Catch e As Exception
            ' Any other exception, including one from an invalid find pattern in the regex store
            ' method, ends the page at once with _Error and no Message.
            _HttpWebRequest = Nothing
            _ServicePoint = Nothing

            Dim myThreadingPageDownloaderErrorEventArgs As ThreadingPageDownloaderErrorEventArgs
            myThreadingPageDownloaderErrorEventArgs = New ThreadingPageDownloaderErrorEventArgs(e.Message, UrlToDownload, _Page)
            RaiseEvent _Error(Me, myThreadingPageDownloaderErrorEventArgs)
        End Try
    End Sub

    '-----------------------------------------------------------------
    ' COMMENT: Find all anchor, area and javascript link and store
    '          them in the HitTable and UrlArray.
    '-----------------------------------------------------------------
    Private Sub FindLinks(ByVal Download As String)
        If Download.Length > 0 Then
            ' Find all the anchor links on a page.

            '***************************************
            ' Loop while there is either anchor, area 
            ' or Javascript left in the code.
            '***************************************
            Dim IdxOfHREF As Integer
            ' The three marker indexes start at 0, so the loop body runs at least once. Each pass
            ' recomputes them on what is left of the text, and the loop ends once none of href=,
            ' src= or javascript:openwindow(' remains.
            Dim IdxOfSRC As Integer
            Dim IdxOfJavascriptWindow As Integer

            Do While IdxOfHREF > -1 OrElse IdxOfSRC > -1 OrElse IdxOfJavascriptWindow > -1
                Dim RetStr As String = ""
                Dim IdxOfLastStartTag As Integer
                Dim IdxOfGreaterThan As Integer

                ' Get the first anchor link index.
                IdxOfHREF = Download.ToLower.IndexOf("href=")
                ' Get the first area link index.
                IdxOfSRC = Download.ToLower.IndexOf("src=")
                ' Get the first Javascript link index.
                IdxOfJavascriptWindow = Download.ToLower.IndexOf("javascript:openwindow('")

                ' Get the first script link index
                Dim ScriptIdx As Integer = Download.ToLower.IndexOf("<script")
                ' The earliest of the four markers decides the branch, and searches run on a
                ' lower-cased copy, so markers match in any case. A <script block that comes first
                ' is cut away up to and past its </script>, or past the "<script" text when no end
                ' tag follows, so markup inside scripts is not read as links.
                If ScriptIdx > -1 AndAlso (ScriptIdx < IdxOfHREF OrElse IdxOfHREF = -1) AndAlso (ScriptIdx < IdxOfSRC OrElse IdxOfSRC = -1) AndAlso (ScriptIdx < IdxOfJavascriptWindow OrElse IdxOfJavascriptWindow = -1) Then
                    ' Remove any script code so it doesn't get mixed up when matching html tags
                    Download = Download.Substring(ScriptIdx)
                    ScriptIdx = Download.ToLower.IndexOf("</script>")
                    If ScriptIdx > -1 Then
                        ' Remove script up to and including the </script> tag
                        Download = Download.Substring(ScriptIdx + "</script>".Length)
                    Else
                        ScriptIdx = Download.ToLower.IndexOf("<script")
                        ' Remove script up to and including the first occurence of '<script'
                        Download = Download.Substring(ScriptIdx + "<script".Length)
                    End If

                ElseIf IdxOfHREF > -1 AndAlso (IdxOfHREF < IdxOfSRC OrElse IdxOfSRC < 0) AndAlso (IdxOfHREF < IdxOfJavascriptWindow OrElse IdxOfJavascriptWindow < 0) Then
                    ' Download.Substring with HREF as start index.

                    '//////////////////////////////////////////////////////////
                    ' Anchor Link
                    '//////////////////////////////////////////////////////////
                    IdxOfLastStartTag = Download.Substring(0, IdxOfHREF).LastIndexOf("<")
                    ' The href= counts only inside a tag, that is, when the last "<" before it
                    ' comes after the last ">"; otherwise the text is cut just past the first ">"
                    ' and the next pass looks again.
                    IdxOfGreaterThan = Download.Substring(0, IdxOfHREF).LastIndexOf(">")
                    If IdxOfLastStartTag <> -1 AndAlso IdxOfGreaterThan < IdxOfLastStartTag Then
                        ' Remove everything from the start to the first anchor link.
                        Download = Download.Substring(IdxOfHREF)
                        ' Remove HREF
                        Download = Download.Substring("href=".Length)

                        ' Get the first occurence of '>'
                        IdxOfGreaterThan = Download.IndexOf(">")

                        ' A value in double or single quotes ends at the closing quote, provided
                        ' that quote comes before the next ">"; e.g. href="a.htm"> yields a.htm.
                        If Download.IndexOf("""") = 0 Then
                            ' Remove opening quote
                            Download = Download.Substring(1)
                            ' Retrieve link
                            If Download.IndexOf("""") > -1 AndAlso Download.IndexOf("""") < IdxOfGreaterThan Then
                                RetStr = Download.Substring(0, Download.IndexOf(""""))
                            Else
                                RetStr = ""
                            End If
                        ElseIf Download.IndexOf("'") = 0 Then
                            ' Remove opening quote
                            Download = Download.Substring(1, Download.Length - 1)
                            ' Retrieve link
                            If Download.IndexOf("'") > -1 AndAlso Download.IndexOf("'") < IdxOfGreaterThan Then
                                RetStr = Download.Substring(0, Download.IndexOf("'"))
                            Else
                                RetStr = ""
                            End If
                        Else
                            ' An unquoted value ends at whichever comes first of a space and ">":
                            ' href=page.htm class=x> yields page.htm; with no ">" left, no link is
                            ' taken.
                            Dim IndexOfSpace, IndexOfBracket As Integer
                            IndexOfBracket = Download.IndexOf(Chr(62)) ' >
                            IndexOfSpace = Download.IndexOf(Chr(32)) ' space

                            If IndexOfBracket > -1 OrElse IndexOfSpace > -1 Then
                                If IndexOfBracket > -1 Then
                                    If IndexOfBracket > IndexOfSpace AndAlso IndexOfSpace > -1 Then
                                        RetStr = Download.Substring(0, IndexOfSpace)
                                    Else
                                        RetStr = Download.Substring(0, IndexOfBracket)
                                    End If
                                Else
                                    RetStr = ""
                                End If
                            Else
                                RetStr = ""
                            End If
                        End If
                    ElseIf IdxOfGreaterThan > IdxOfLastStartTag OrElse IdxOfGreaterThan = IdxOfLastStartTag Then
                        If Download.IndexOf(">") > -1 Then
                            Download = Download.Substring(Download.IndexOf(">") + 1)
                        Else
                            Download = ""
                        End If
                    Else
                        Download = ""
                    End If
                    '//////////////////////////////////////////////////////////
                    ' End Anchor Link
                    '//////////////////////////////////////////////////////////

                ElseIf IdxOfSRC > -1 AndAlso (IdxOfSRC < IdxOfJavascriptWindow OrElse IdxOfJavascriptWindow < 0) Then
                    ' Download.Substring with AREA as start index.

                    '//////////////////////////////////////////////////////////
                    ' Area Link
                    '//////////////////////////////////////////////////////////
                    IdxOfLastStartTag = Download.Substring(0, IdxOfSRC).LastIndexOf("<")
                    ' src= is handled like href=, but only quoted values are taken; an unquoted
                    ' one leaves RetStr empty and scanning goes on from just past src=.
                    IdxOfGreaterThan = Download.Substring(0, IdxOfSRC).LastIndexOf(">")

                    If IdxOfLastStartTag <> -1 AndAlso IdxOfGreaterThan < IdxOfLastStartTag Then
                        ' Remove everything from the start of webpage to the first area link.
                        Download = Download.Substring(IdxOfSRC)
                        ' Remove SRC
                        Download = Download.Substring("src=".Length)

                        ' Get the first occurence of '>'
                        IdxOfGreaterThan = Download.IndexOf(">")

                        If Download.IndexOf("""") = 0 Then
                            ' Remove opening quote
                            Download = Download.Substring(1)
                            ' Retrieve link
                            If Download.IndexOf("""") > -1 AndAlso Download.IndexOf("""") < IdxOfGreaterThan Then
                                RetStr = Download.Substring(0, Download.IndexOf(""""))
                            Else
                                RetStr = ""
                            End If
                        ElseIf Download.IndexOf("'") = 0 Then
                            ' Remove opening quote
                            Download = Download.Substring(1)
                            ' Retrieve link
                            If Download.IndexOf("'") > -1 AndAlso Download.IndexOf("'") < IdxOfGreaterThan Then
                                RetStr = Download.Substring(0, Download.IndexOf("'"))
                            Else
                                RetStr = ""
                            End If
                        End If
                    ElseIf IdxOfGreaterThan > IdxOfLastStartTag OrElse IdxOfGreaterThan = IdxOfLastStartTag Then
                        If Download.IndexOf(">") > -1 Then
                            Download = Download.Substring(Download.IndexOf(">") + 1)
                        Else
                            Download = ""
                        End If
                    Else
                        Download = ""
                    End If
                    '//////////////////////////////////////////////////////////
                    ' End Area Link
                    '//////////////////////////////////////////////////////////

                ElseIf IdxOfJavascriptWindow > -1 Then
                    ' Download.Substring with JAVASCRIPT as start index.
                    '//////////////////////////////////////////////////////////
                    ' Javascript Link
                    '//////////////////////////////////////////////////////////
                    IdxOfLastStartTag = Download.Substring(0, IdxOfJavascriptWindow).LastIndexOf("<")
                    IdxOfGreaterThan = Download.Substring(0, IdxOfJavascriptWindow).LastIndexOf(">")

                    ' Unlike the other markers, a javascript:openwindow(' with no "<" before it is
                    ' also taken. The link is the text up to the next single quote if that quote
                    ' comes before the next ">", e.g. openwindow('pics/1.jpg','w')"> yields
                    ' pics/1.jpg.
                    If IdxOfLastStartTag = -1 OrElse IdxOfGreaterThan < IdxOfLastStartTag Then
                        ' Remove everything from the start to the first Javascript window.
                        Download = Download.Substring(IdxOfJavascriptWindow)
                        ' Remove javascript:openwindow('
                        Download = Download.Substring("javascript:openwindow('".Length)

                        ' Get the first occurence of '>'
                        IdxOfGreaterThan = Download.IndexOf(">")
                        If Download.ToLower.IndexOf("'"c) > -1 AndAlso Download.ToLower.IndexOf("'"c) < IdxOfGreaterThan Then
                            ' Retrieve link
                            RetStr = Download.Substring(0, Download.ToLower.IndexOf("'"c))
                        Else
                            RetStr = ""
                        End If
                    ElseIf IdxOfGreaterThan > IdxOfLastStartTag Then
                        If Download.Length >= Download.IndexOf(">") + 1 Then
                            Download = Download.Substring(Download.IndexOf(">") + 1)
                        Else
                            Download = ""
                        End If
                    Else
                        Download = ""
                    End If
                    '//////////////////////////////////////////////////////////
                    ' End Javascript Link
                    '//////////////////////////////////////////////////////////
                End If

                ' If there is a link store it.
                If RetStr <> "" Then
                    If (IdxOfHREF > -1 OrElse IdxOfSRC > -1 OrElse IdxOfJavascriptWindow > -1) Then
                        ' IsRegex picks the store method; both clean and resolve the link the same
                        ' way and differ only in how the patterns are matched.
                        If _IsRegex Then
                            ' Store link
                            FixAndStoreLinkRegex(RetStr) ' Regex
                        Else
                            ' Store link
                            FixAndStoreLink(RetStr) ' Standard
                        End If
                    End If
                End If
            Loop
        End If
    End Sub

    '-----------------------------------------------------------------
    ' COMMENT: The function check if the current Url is ok; if it's
    '          ok, store it in the Hittable and UrlArray.
    '-----------------------------------------------------------------
    Private Sub FixAndStoreLink(ByVal Link As String)
        ' Remove line breaks from link (Fix for .zip files
        ' which contain enters in links)
        Link = Link.Replace(Chr(10), "")
        ' Carriage returns and line feeds are removed anywhere in the link, not only at its ends.
        Link = Link.Replace(Chr(13), "")
        ' Replace ampersand
        Link = Link.Replace("&amp;", "&")
        ' Trim link (Fix for pages which have whitespace 
        '            in link paths
        Link = Trim(Link)

        ' After cleanup, " a.html?x=1&amp;y=2 " becomes "a.html?x=1&y=2".
        Dim myUri As Uri
        Try
            myUri = New Uri(_BaseUrl, Link)

            If myUri.Fragment = "" Then
                Link = myUri.AbsoluteUri
            Else
                Link = myUri.AbsoluteUri.Replace(myUri.Fragment, "")
            End If

            Link = myUri.AbsoluteUri
            If Link.ToLower Like "http://*" AndAlso Link.ToLower Like _LinkPatternToFollow.ToLower AndAlso _SaveUrlArray AndAlso (Array.IndexOf(_HitTableUrlArray, Link) = -1) AndAlso Array.IndexOf(UrlArray, Link) = -1 Then
                UrlArray(UrlArray.GetUpperBound(0)) = Link

                ' Add 1 to Redim Preserve(Array)
                ReDim Preserve UrlArray(UrlArray.GetUpperBound(0) + 1)
            End If
        Catch ex As Exception
            ' Do nothing.
        End Try

        If Link.ToLower Like _LinkPatternToFind.ToLower AndAlso (Array.IndexOf(_HitTableFoundItems, Link) = -1) AndAlso Array.IndexOf(FoundItems, Link) = -1 Then
            FoundItems(FoundItems.GetUpperBound(0)) = Link

            ' Add 1 to Redim Preserve(Array)
            ReDim Preserve FoundItems(FoundItems.GetUpperBound(0) + 1)
        End If
    End Sub

    '-----------------------------------------------------------------
    ' COMMENT: The function check if the current Url is ok; if it's
    '          ok, store it in the Hittable and UrlArray.
    '-----------------------------------------------------------------
    Private Sub FixAndStoreLinkRegex(ByVal Link As String)
        ' Remove line breaks from link (Fix for .zip files
        ' which contain enters in links)
        Link = Link.Replace(Chr(10), "")
        Link = Link.Replace(Chr(13), "")
        ' Replace ampersand
        Link = Link.Replace("&amp;", "&")
        ' Trim link (Fix for pages which have whitespace 
        '            in link paths
        Link = Trim(Link)

        Dim myUri As Uri
        Dim myRegex As Regex
        Try
            myUri = New Uri(_BaseUrl, Link)

            If myUri.Fragment = "" Then
                Link = myUri.AbsoluteUri
            Else
                Link = myUri.AbsoluteUri.Replace(myUri.Fragment, "")
            End If

            Link = myUri.AbsoluteUri

            ' The regex is built again on every call. IgnoreCase replaces lower-casing, and
            ' IsMatch succeeds on a match anywhere in the link unless the pattern anchors itself.
            ' A follow pattern that does not parse throws inside the Try, so no link is followed.
            myRegex = New Regex(_LinkPatternToFollow, RegexOptions.IgnoreCase Or RegexOptions.Singleline)

            If Link.ToLower Like "http://*" AndAlso myRegex.IsMatch(Link) AndAlso _SaveUrlArray AndAlso (Array.IndexOf(_HitTableUrlArray, Link) = -1) AndAlso Array.IndexOf(UrlArray, Link) = -1 Then
                UrlArray(UrlArray.GetUpperBound(0)) = Link

                ' Add 1 to Redim Preserve(Array)
                ReDim Preserve UrlArray(UrlArray.GetUpperBound(0) + 1)
            End If
        Catch ex As Exception
            ' Do nothing.
        End Try

        ' Built outside the Try, so a find pattern that does not parse throws out through
        ' FindLinks to DownloadPage, which raises _Error.
        myRegex = New Regex(_LinkPatternToFind, RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        If myRegex.IsMatch(Link) AndAlso (Array.IndexOf(_HitTableFoundItems, Link) = -1) AndAlso Array.IndexOf(FoundItems, Link) = -1 Then
            FoundItems(FoundItems.GetUpperBound(0)) = Link

            ' Add 1 to Redim Preserve(Array)
            ReDim Preserve FoundItems(FoundItems.GetUpperBound(0) + 1)
        End If
    End Sub
End Class
