' Packs crawl progress for the Progress event, turning the zero-based values that PageDownloader
' passes into counts and one-based numbers for display.
Imports System.EventArgs

Public Class PageDownloaderProgressEventArgs
    Inherits EventArgs

    Private _DownloaderID As Integer
    Private _TotalUrls As Integer
    Private _CurrentUrl As Integer
    Private _CurrentLevel As Integer
    Private _TotalLevels As Integer
    Private _HitCount As Long

    Public Sub New(ByVal DownloaderID As Integer, ByVal CurrentUrl As Integer, ByVal TotalUrls As Integer, ByVal CurrentLevel As Integer, ByVal TotalLevels As Integer, ByVal HitCount As Long)
        _DownloaderID = DownloaderID
        _CurrentUrl = CurrentUrl
        ' TotalUrls arrives as LevelLastIndex minus PriorLevelLastIndex, an inclusive slice, so
        ' one is added: a slice 1 to 4 gives 4.
        _TotalUrls = TotalUrls + 1
        ' Level 0 is shown as level 1 of TotalLevels.
        _CurrentLevel = CurrentLevel + 1
        _TotalLevels = TotalLevels
        _HitCount = HitCount
    End Sub

    Public ReadOnly Property GetDownloaderID() As Integer
        Get
            Return _DownloaderID
        End Get
    End Property

    Public ReadOnly Property TotalUrls() As Integer
        Get
            Return _TotalUrls
        End Get
    End Property

    Public ReadOnly Property CurrentUrl() As Integer
        Get
            Return _CurrentUrl
        End Get
    End Property

    Public ReadOnly Property CurrentLevel() As Integer
        Get
            Return _CurrentLevel
        End Get
    End Property

    Public ReadOnly Property TotalLevels() As Integer
        Get
            Return _TotalLevels
        End Get
    End Property

    Public ReadOnly Property HitCount() As Long
        Get
            Return _HitCount
        End Get
    End Property
End Class
