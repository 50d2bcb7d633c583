' Stand-in for the vendor's zalvilix.security library, which is not available here.
' It holds key/value pairs and writes them as plain query-string text (key=value&key=value).
' It has no cipher and no decoder: text that is not in that plain form gives no keys.
Imports System.Web

Namespace zalvilix.security

    Public Class clsEncryptedQueryString

        Private ReadOnly _values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            If String.IsNullOrEmpty(text) Then Exit Sub
            For Each pair As String In text.Split("&"c)
                Dim at As Integer = pair.IndexOf("="c)
                If at > 0 Then _values(HttpUtility.UrlDecode(pair.Substring(0, at))) = HttpUtility.UrlDecode(pair.Substring(at + 1))
            Next
        End Sub

        Default Public ReadOnly Property Item(key As String) As String
            Get
                Dim value As String = Nothing
                _values.TryGetValue(key, value)
                Return value
            End Get
        End Property

        Public Sub Add(key As String, value As String)
            _values(key) = value
        End Sub

        Public Overrides Function ToString() As String
            Return String.Join("&", _values.Select(Function(kv) HttpUtility.UrlEncode(kv.Key) & "=" & HttpUtility.UrlEncode(kv.Value)))
        End Function

    End Class

End Namespace
