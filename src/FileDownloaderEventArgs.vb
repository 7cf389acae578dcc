' Event-argument types that report the state of a file downloader identified by an integer ID:
' ready, aborted, progress and error. Each class copies its constructor values into private fields
' and exposes them only through read-only properties, so an instance cannot change after it is
' built. The error arguments carry a message and a link but no downloader ID.
Imports System
Public Class FileDownloaderReadyEventArgs
    Inherits EventArgs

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

''' <summary>
''' Holds the same data as the ready arguments, so a handler can tell the two apart only by type.
''' </summary>
Public Class FileDownloaderAbortedEventArgs
    Inherits EventArgs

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

Public Class FileDownloaderProgressEventArgs
    Inherits EventArgs

    Private _DownloaderID As Integer
    ''' <summary>
    ''' The link being processed when the progress event was raised.
    ''' </summary>
    Private _CurrentLink As String
    Private _Errors As Integer
    Private _TotalFiles As Integer
    Private _CurrentFile As Integer

    ''' <summary>
    ''' Errors comes last here, although its field is declared before the file counts.
    ''' </summary>
    Public Sub New(ByVal DownloaderID As Integer, ByVal CurrentLink As String, ByVal TotalFiles As Integer, ByVal CurrentFile As Integer, ByVal Errors As Integer)
        _DownloaderID = DownloaderID
        _CurrentLink = CurrentLink
        ' Both file values are stored one higher than passed, so zero-based indices become
        ' one-based counts. For example, a last index of 4 and a current index of 0 give
        ' TotalFiles 5 and CurrentFile 1.
        _TotalFiles = TotalFiles + 1
        _CurrentFile = CurrentFile + 1
        _Errors = Errors
    End Sub

    Public ReadOnly Property GetDownloaderID() As Integer
        Get
            Return _DownloaderID
        End Get
    End Property

    Public ReadOnly Property CurrentLink() As String
        Get
            Return _CurrentLink
        End Get
    End Property

    Public ReadOnly Property CurrentFile() As Integer
        Get
            Return _CurrentFile
        End Get
    End Property

    Public ReadOnly Property TotalFiles() As Integer
        Get
            Return _TotalFiles
        End Get
    End Property

    Public ReadOnly Property GetErrors() As Integer
        Get
            Return _Errors
        End Get
    End Property

End Class

Public Class FileDownloaderErrorEventArgs
    Inherits EventArgs

    Private _ErrorMessage As String
    Private _CurrentLink As String

    Public Sub New(ByVal ErrorMessage As String, ByVal CurrentLink As String)
        _ErrorMessage = ErrorMessage
        _CurrentLink = CurrentLink

    End Sub

    Public ReadOnly Property GetErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
    End Property

    Public ReadOnly Property GetCurrentLink() As String
        Get
            Return _CurrentLink
        End Get
    End Property

End Class
