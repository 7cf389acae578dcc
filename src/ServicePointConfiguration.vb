Imports System.Net

''' <summary>
''' Constructing an instance is what applies these process-wide settings. They affect service points
''' created afterwards.
''' </summary>
Public Class ServicePointConfiguration
    '-----------------------------------------------------------------
    ' COMMENT: Configure Service Point for my application.
    '-----------------------------------------------------------------
    Sub New()
        MyBase.New()
        ' Set idle-time to 3 minutes and connection-limit to biggest
        ' number possible for service point.
        ServicePointManager.MaxServicePointIdleTime = 180000
        ' Lifts the default limit of two concurrent connections per host, so parallel downloads
        ' are not queued.
        ServicePointManager.DefaultConnectionLimit = Int32.MaxValue
    End Sub
End Class
