''' <summary>
''' Carries the result of one page scan to Message handlers: the status text, the page address
''' (updated to the redirect target when one was followed), the links to follow and the items found.
''' The arrays are kept as the references passed in, not copied. As the downloader fills them, each
''' ends with one unset slot, so an empty result is a one-element array holding Nothing.
''' </summary>
Public Class ThreadingPageDownloaderMessageEventArgs
    Inherits EventArgs
    Private _Message As String
    Private _CurrentPage As String
    Private _UrlArray() As String
    Private _FoundUrlArray() As String

    '-----------------------------------------------------------------
    ' COMMENT: Instantiate the class
    '-----------------------------------------------------------------
    Public Sub New(ByVal Message As String, ByVal CurrentPage As String, ByVal UrlArray() As String, ByVal FoundUrlArray() As String)
        MyBase.New()

        _Message = Message
        _CurrentPage = CurrentPage
        _UrlArray = UrlArray
        _FoundUrlArray = FoundUrlArray
    End Sub

    Public ReadOnly Property Message() As String
        Get
            Message = _Message
        End Get
    End Property

    Public ReadOnly Property GetCurrentPage() As String
        Get
            GetCurrentPage = _CurrentPage
        End Get
    End Property

    Public ReadOnly Property GetUrlList() As String()
        Get
            GetUrlList = _UrlArray
        End Get
    End Property

    Public ReadOnly Property GetFoundUrlList() As String()
        Get
            GetFoundUrlList = _FoundUrlArray
        End Get
    End Property
End Class
