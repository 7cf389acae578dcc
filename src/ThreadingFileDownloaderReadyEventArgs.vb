''' <summary>
''' Carries a finished file download to Ready handlers: the file index, the response content type,
''' and the charset taken from the response, from its content type, or "iso-8859-1". Both strings
''' can be Nothing when the abort flag skipped the download. The properties return the stored values
''' unchanged.
''' </summary>
Public Class ThreadingFileDownloaderReadyEventArgs
    Inherits EventArgs
    Private _FileIndex As Integer
    Private _ContentType As String
    Private _Charset As String

    '-----------------------------------------------------------------
    ' COMMENT: Instantiate the class
    '-----------------------------------------------------------------
    Public Sub New(ByVal FileIndex As Integer, ByVal ContentType As String, ByVal Charset As String)
        MyBase.New()

        _FileIndex = FileIndex
        _ContentType = ContentType
        _Charset = Charset
    End Sub

    Public ReadOnly Property FileIndex() As Integer
        Get
            FileIndex = _FileIndex
        End Get
    End Property

    Public ReadOnly Property ContentType() As String
        Get
            ContentType = _ContentType
        End Get
    End Property

    Public ReadOnly Property Charset() As String
        Get
            Charset = _Charset
        End Get
    End Property
End Class
