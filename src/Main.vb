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
End Module
