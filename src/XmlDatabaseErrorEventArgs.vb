''' <summary>
''' Event data that carries one error message, exposed read-only through GetErrorMessage.
''' </summary>
Public Class XmlDatabaseErrorEventArgs
    Private _ErrorMessage As String

    Public Sub New(ByVal ErrorMessage As String)
        _ErrorMessage = ErrorMessage
    End Sub

    Public ReadOnly Property GetErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
    End Property
End Class
