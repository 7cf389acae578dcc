''' <summary>
''' Carries the details of a failed file download to _Error handlers: the file index given to the
''' downloader, the exception message, and the requested address with its fragment removed. The
''' constructor stores the three values unchanged, and the read-only properties return them with no
''' check.
''' </summary>
Public Class ThreadingFileDownloaderErrorEventArgs
    Inherits EventArgs
    Private _ErrorMessage As String
    Private _CurrentLink As String
    Private _FileIndex As Integer

    '-----------------------------------------------------------------
    ' COMMENT: Instantiate the class
    '-----------------------------------------------------------------
    Public Sub New(ByVal FileIndex As Integer, ByVal ErrorMessage As String, ByVal CurrentLink As String)
        MyBase.New()

        _ErrorMessage = ErrorMessage
        _CurrentLink = CurrentLink
        _FileIndex = FileIndex
    End Sub

    Public ReadOnly Property GetErrorMessage() As String
        Get
            GetErrorMessage = _ErrorMessage
        End Get
    End Property

    Public ReadOnly Property FileIndex() As Integer
        Get
            FileIndex = _FileIndex
        End Get
    End Property

    Public ReadOnly Property GetCurrentLink() As String
        Get
            GetCurrentLink = _CurrentLink
        End Get
    End Property
End Class
