' Hands a finished crawl's results to the Ready event: the found items, the errors, and the site
' ID and both link patterns the crawl used. The arrays are kept as the same references
' PageDownloader passes. Each ends in one empty slot, so its upper bound is its count of entries.
Imports System.EventArgs

Public Class PageDownloaderReadyEventArgs
    Private _FoundItems() As String
    Private _Errors() As _Error

    Private _DownloaderID As Integer

    Private _SiteID As Long
    Private _LinkPatternToFollow As String
    Private _LinkPatternToFind As String

    Public Sub New(ByVal DownloaderID As Integer, ByVal FoundItems() As String, ByVal Errors() As _Error, ByVal SiteID As Long, ByVal LinkPatternToFollow As String, ByVal LinkPatternToFind As String)
        MyBase.New()
        _FoundItems = FoundItems
        _Errors = Errors
        _DownloaderID = DownloaderID
        _SiteID = SiteID
        _LinkPatternToFollow = LinkPatternToFollow
        _LinkPatternToFind = LinkPatternToFind
    End Sub

    Public ReadOnly Property GetDownloaderID() As Integer
        Get
            Return _DownloaderID
        End Get
    End Property

    ''' <summary>
    ''' Returns the crawl's own array, so a change made through it shows to every other holder of
    ''' that array.
    ''' </summary>
    Public ReadOnly Property GetFoundItems() As String()
        Get
            Return _FoundItems
        End Get
    End Property

    Public ReadOnly Property GetErrors() As _Error()
        Get
            Return _Errors
        End Get
    End Property

    Public ReadOnly Property GetSiteID() As Long
        Get
            Return _SiteID
        End Get
    End Property

    Public ReadOnly Property GetLinkPatternToFollow() As String
        Get
            Return _LinkPatternToFollow
        End Get
    End Property

    Public ReadOnly Property GetLinkPatternToFind() As String
        Get
            Return _LinkPatternToFind
        End Get
    End Property
End Class
