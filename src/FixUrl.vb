' Percent-encodes and decodes a fixed set of URL characters by replacing them one after another.
' Each character is paired with its escape by shared index. Escape writes lowercase hex, and both
' decoders match only lowercase, so "%3f" becomes "?" but "%3F" is left unchanged.
Imports System
Public Class FixUrl

    ''' <summary>
    ''' These two arrays are parallel, so they must keep the same length and order.
    ''' </summary>
    Private UnsafeChars As Char() = {"^"c, "&"c, "`"c, "{"c, "}"c, "|"c, "]"c, "["c, """"c, "<"c, ">"c, "\"c, "~"c, "#"c, "?"c}
    Private Escapes As String() = {"%5E", "%26", "%60", "%7B", "%7D", "%7C", "%5D", "%5B", "%22", "%3C", "%3E", "%5C", "%7E", "%23", "%3F"}

    Public Function Escape(ByVal Url As String) As String
        Dim I As Integer
        For I = 0 To UnsafeChars.GetUpperBound(0)
            Url = Url.Replace(UnsafeChars(I), Escapes(I).ToLower())
        Next
        Return Url
    End Function

    Public Function Unescape(ByVal Url As String) As String
        Dim I As Integer
        For I = 0 To Escapes.GetUpperBound(0)
            Url = Url.Replace(Escapes(I).ToLower(), UnsafeChars(I))
        Next
        Return Url
    End Function

    Public Function UnescapeSpecial(ByVal Url As String) As String
        ' These local arrays are also parallel. They are only decoded; no encoder exists for them.
        Dim Spaced As String() = {"%20", "%40", "%21", "%24", "%5F", "%2C", "%2E", "%2F", "%28", "%29", "%2B", "%2D", "%3A", "%3B", "%2A", "%27"}
        Dim Special As Char() = {" "c, "@"c, "!"c, "$"c, "_"c, ","c, "."c, "/"c, "("c, ")"c, "+"c, "-"c, ":"c, ";"c, "*"c, "'"c}
        Dim I As Integer
        For I = 0 To Spaced.GetUpperBound(0)
            Url = Url.Replace(Spaced(I).ToLower(), Special(I))
        Next
        Return Url
    End Function

End Class
