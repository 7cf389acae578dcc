Imports System.EventArgs

Public Class PageDownloaderErrorEventArgs
    Inherits EventArgs

    Private _DownloaderID As Integer
    Private _Errors As Integer

    Public Sub New(ByVal DownloaderID As Integer, ByVal Errors As Integer)
        _DownloaderID = DownloaderID
        _Errors = Errors
    End Sub

    Public ReadOnly Property GetDownloaderID() As Integer
        Get
            Return _DownloaderID
        End Get
    End Property

    ''' <summary>
    ''' Returns the count as passed; PageDownloader sends the error array's upper bound after
    ''' storing the new error, which is the count of errors so far.
    ''' </summary>
    Public ReadOnly Property GetErrorCount() As Integer
        Get
            Return _Errors
        End Get
    End Property
End Class
