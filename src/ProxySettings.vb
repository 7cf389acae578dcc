Imports System.Net

''' <summary>
''' Shared helpers that replace the default proxy for every web request this application creates
''' afterwards.
''' </summary>
Public Class ProxySettings
    Private Sub New()
        ' Declared to prevent class instance
    End Sub

    ''' <summary>
    ''' Uses the proxy without credentials.
    ''' </summary>
    Public Shared Sub SetProxy(ByVal proxyURI As Uri)
        ' Setup proxy
        Dim proxy As New WebProxy(proxyURI)

        ' Set this application to use that proxy for all web requests
        GlobalProxySelection.Select = proxy
    End Sub

    Public Shared Sub SetProxy(ByVal proxyURI As Uri, ByVal userName As [String], ByVal password As [String])
        ' Setup proxy
        Dim proxy As New WebProxy(proxyURI)
        ' Sent only when the proxy asks for authentication.
        proxy.Credentials = New NetworkCredential(userName, password)

        ' Set this application to use that proxy for all web requests
        GlobalProxySelection.Select = proxy
    End Sub

    Public Shared Sub SetProxy(ByVal proxyURI As Uri, ByVal userName As [String], ByVal password As [String], ByVal domain As [String])
        ' Setup proxy
        Dim proxy As New WebProxy(proxyURI)
        proxy.Credentials = New NetworkCredential(userName, password, domain)

        ' Set this application to use that proxy for all web requests
        GlobalProxySelection.Select = proxy
    End Sub

    ''' <summary>
    ''' Later requests connect directly and bypass any system-configured proxy.
    ''' </summary>
    Public Shared Sub SetEmptyProxy()
        ' Set this application to use no proxy for all web requests
        GlobalProxySelection.Select = GlobalProxySelection.GetEmptyWebProxy()
    End Sub
End Class
