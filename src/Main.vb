Option Explicit On
Option Strict On

Imports System.Windows.Forms

Module Main
    Public Const MAX_DOWNLOADS As Integer = 10
    Public Const HELP_FILE_NAME As String = "help.chm"
    Public _ServicePointConfiguration As New ServicePointConfiguration

    Sub Main()
        Dim oApp As New App
        ' if already running then warn the user and close
        If oApp.PreviousInstance Then
            MessageBox.Show("The program is already running.", _
                Application.ProductName, _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Information)
            Exit Sub
        End If
        oApp = Nothing
        ' Blocks until the main form closes.
        Application.Run(New Form_Data)
    End Sub

    ''' <summary>
    ''' Hands an address or file to the desktop, which opens it with its program. Under Mono the
    ''' shell execute of Process.Start gives up before it tries xdg-open, so there the opener is
    ''' started by name, with a file path's "\" turned to "/" (an escaped address holds none).
    ''' </summary>
    Public Sub OpenWithDesktop(ByVal Target As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", """" & Target.Replace("\", "/") & """")
        Else
            Process.Start(Target)
        End If
    End Sub
End Module
