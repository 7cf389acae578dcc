' Carries only the downloader ID for the Aborted event, raised when a crawl stops without an
' update.
Option Strict On
Option Explicit On
Imports System.EventArgs


Public Class PageDownloaderAbortedEventArgs

    Private _DownloaderID As Integer

    Public Sub New(ByVal DownloaderID As Integer)
        _DownloaderID = DownloaderID
    End Sub

    Public ReadOnly Property GetDownloaderID() As Integer
        Get
            Return _DownloaderID
        End Get
    End Property
End Class
