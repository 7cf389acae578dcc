Imports System.Net

''' <summary>
''' Each method sends a full GET with a fresh request, so both can be called on one instance. An
''' invalid or relative Url throws UriFormatException.
''' </summary>
Public Class WebPageRequest
    Private _Url As String
    Private _Timeout As Integer
    Private _ServicePoint As ServicePoint
    Private _HttpWebRequest As HttpWebRequest

    Sub New(ByVal Url As String, ByVal Timeout As Integer)
        MyBase.New()

        _Url = Url
        _Timeout = Timeout
    End Sub

    '-----------------------------------------------------------------
    ' COMMENT: Perform HttpWebRequest on webpage to get Redirected
    '          Address
    ' RETURNS: RedirectedAddress    - A string containing information
    '                                 about the redirected address of 
    '                                 the webpage.
    '-----------------------------------------------------------------
    Public Function GetRedirectedAddress() As String
        Dim _Uri As New Uri(_Url)
        _ServicePoint = ServicePointManager.FindServicePoint(_Uri)
        _HttpWebRequest = CType(WebRequest.Create(_Uri.AbsoluteUri), HttpWebRequest)
        ' Timeout is in seconds and is converted to milliseconds.
        _HttpWebRequest.Timeout = _Timeout * 1000

        ' Redirects are followed by default, so ResponseUri is the final address, e.g. the target
        ' of a 301 rather than the requested URL.
        Dim RedirectedAddress As String = _HttpWebRequest.GetResponse.ResponseUri.AbsoluteUri
        ' A second GetResponse returns the same response, so this closes the one read above and
        ' frees the connection.
        _HttpWebRequest.GetResponse.Close()

        _HttpWebRequest = Nothing
        _ServicePoint = Nothing

        Return RedirectedAddress
    End Function

    '-----------------------------------------------------------------
    ' COMMENT: Perform HttpWebRequest on webpage to get the length
    '          of the webpage content.
    ' RETURNS: ContentLength     - A long containing information
    '                              about the length of the webpage.
    '-----------------------------------------------------------------
    Public Function GetContentLength() As Long
        Dim _Uri As New Uri(_Url)
        _ServicePoint = ServicePointManager.FindServicePoint(_Uri)
        _HttpWebRequest = CType(WebRequest.Create(_Uri.AbsoluteUri), HttpWebRequest)
        _HttpWebRequest.Timeout = _Timeout * 1000

        ' Is -1 when the server sends no Content-Length header.
        Dim ContentLength As Long = _HttpWebRequest.GetResponse.ContentLength
        _HttpWebRequest.GetResponse.Close()

        _HttpWebRequest = Nothing
        _ServicePoint = Nothing

        Return ContentLength
    End Function
End Class
