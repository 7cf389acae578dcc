''' <summary>
''' Event data for a finished update, carrying the ID of the downloader whose results were written.
''' </summary>
Public Class XmlDatabaseUpdaterReadyEventArgs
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
