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
        If m.Msg = WM_CLOSE Then
            End
        End If
    End Function
End Class
