Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class MessageFilter
    Implements IMessageFilter

    Const WM_CLOSE As Integer = &H10

    Public Function PreFilterMessage(ByRef m As Message) As Boolean _
        Implements IMessageFilter.PreFilterMessage
        ' WM_CLOSE ends the process at once; other messages return False and dispatch normally.
        ' Under Mono the close box of every window arrives as such a message, so there it is left
        ' to the window, whose closing checks then run.
        If m.Msg = WM_CLOSE AndAlso Environment.OSVersion.Platform <> PlatformID.Unix Then
            End
        End If
    End Function
End Class
