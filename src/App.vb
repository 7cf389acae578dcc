Option Explicit On
Option Strict On

Imports System.IO

''' <summary>
''' Tells whether another copy of the program is running. The first copy locks a file in the
''' temporary folder and holds that lock as long as its process lives; a later copy cannot take
''' it. A file lock is used because it is seen across processes, also under Mono.
''' </summary>
Public Class App
    Private Const LOCK_FILE_NAME As String = "WhereSpider.lock"

    ' Shared, so the lock outlives the App object that took it.
    Private Shared _LockStream As FileStream
    Private _PreviousInstance As Boolean

    Public Sub New()
        If _LockStream IsNot Nothing Then Exit Sub
        Dim LockStream As New FileStream(Path.Combine(Path.GetTempPath(), LOCK_FILE_NAME), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
        Try
            LockStream.Lock(0, 1)
            _LockStream = LockStream
        Catch ex As IOException
            LockStream.Close()
            _PreviousInstance = True
        End Try
    End Sub

    Public ReadOnly Property PreviousInstance() As Boolean
        Get
            Return _PreviousInstance
        End Get
    End Property
End Class
