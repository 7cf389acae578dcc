' Carries a downloader ID and a found-item count; PageDownloader passes its found array's upper
' bound, which equals the count because of that array's empty trailing slot.
Imports System.EventArgs

Public Class PageDownloaderFoundEventArgs
    Inherits EventArgs

    Private _DownloaderID As Integer
    Private _ItemsFound As Integer

    Public Sub New(ByVal DownloaderID As Integer, ByVal ItemsFound As Integer)
        _DownloaderID = DownloaderID
        _ItemsFound = ItemsFound
    End Sub

    Public ReadOnly Property GetDownloaderID() As Integer
        Get
            Return _DownloaderID
        End Get
    End Property

    Public ReadOnly Property ItemsFound() As Integer
        Get
            Return _ItemsFound
        End Get
    End Property
End Class
