''' <summary>
''' One download error: message, page, link being processed and level.
''' </summary>
Public Structure _Error
    Dim ErrorMessage As String
    Dim CurrentLink As String
    Dim Level As Integer
    Dim Page As String
End Structure
