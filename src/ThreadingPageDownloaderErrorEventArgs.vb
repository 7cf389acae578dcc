''' <summary>
''' Carries a failed page download to _Error handlers: the exception message, the address the
''' download started from, and the Page value given to the downloader's constructor. The values are
''' stored as passed and returned unchanged by the read-only properties.
''' </summary>
Public Class ThreadingPageDownloaderErrorEventArgs
    Inherits EventArgs
    Private _ErrorMessage As String
    Private _CurrentLink As String
    Private _CurrentPage As String

    '-----------------------------------------------------------------
    ' COMMENT: Instantiate the class
    '-----------------------------------------------------------------
    Public Sub New(ByVal ErrorMessage As String, ByVal CurrentLink As String, ByVal CurrentPage As String)
        MyBase.New()

        _ErrorMessage = ErrorMessage
        _CurrentLink = CurrentLink
        _CurrentPage = CurrentPage
    End Sub

    Public ReadOnly Property GetErrorMessage() As String
        Get
            GetErrorMessage = _ErrorMessage
        End Get
    End Property

    Public ReadOnly Property GetCurrentLink() As String
        Get
            GetCurrentLink = _CurrentLink
        End Get
    End Property

    Public ReadOnly Property GetCurrentPage() As String
        Get
            GetCurrentPage = _CurrentPage
        End Get
    End Property
End Class
