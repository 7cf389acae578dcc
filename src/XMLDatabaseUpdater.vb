''' <summary>
''' Copies one page download's results into the shared XML database: each found link is added with
''' status "New" and the current time, and each error is added with its message, level and the run's
''' link patterns. After both are written, Ready is raised.
''' </summary>
Public Class XmlDatabaseUpdater

    Private _XmlDatabase As XmlDatabase
    Private _Args As PageDownloaderReadyEventArgs

    Public Event Ready(ByVal sender As Object, ByVal e As XmlDatabaseUpdaterReadyEventArgs)

    Public Sub New(ByVal XmlDatabase As XmlDatabase, ByVal Args As PageDownloaderReadyEventArgs)
        _XmlDatabase = XmlDatabase
        _Args = Args
    End Sub

    Public Sub Update()
        Dim fu As New FixUrl
        ' Locking the shared database object keeps concurrent updaters from interleaving their
        ' additions.
        SyncLock _XmlDatabase
            Dim i As Integer
            For i = 0 To _Args.GetFoundItems.GetUpperBound(0) - 1
                _XmlDatabase.AddLink(_Args.GetSiteID, fu.UnescapeSpecial(fu.Unescape(_Args.GetFoundItems(i))), Now, "New")
            Next
            For i = 0 To _Args.GetErrors.GetUpperBound(0) - 1
                _XmlDatabase.AddError(_Args.GetSiteID, fu.UnescapeSpecial(fu.Unescape(_Args.GetErrors(i).Page)), fu.UnescapeSpecial(fu.Unescape(_Args.GetErrors(i).CurrentLink)), _Args.GetErrors(i).ErrorMessage, Now, _Args.GetLinkPatternToFollow, _Args.GetLinkPatternToFind, _Args.GetErrors(i).Level)
            Next
        End SyncLock
        Dim ea As New XmlDatabaseUpdaterReadyEventArgs(_Args.GetDownloaderID)
        ' Raised after the lock is released and all additions are done, carrying the downloader's
        ' ID.
        RaiseEvent Ready(Me, ea)
    End Sub


End Class
