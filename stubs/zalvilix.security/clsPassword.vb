' Stand-in for the vendor's zalvilix.security library, which is not available here.
' Makes a random password of the asked length.
Imports System.Security.Cryptography

Namespace zalvilix.security

    Public Class clsPassword

        Private Const Characters As String = "ABCDEFGHJKLMNPQRSTUVWXYZabcdefghijkmnpqrstuvwxyz23456789"

        Public Shared Function Create(length As Integer) As String
            Dim bytes(length - 1) As Byte
            Using rng As New RNGCryptoServiceProvider()
                rng.GetBytes(bytes)
            End Using
            Return New String(bytes.Select(Function(b) Characters(b Mod Characters.Length)).ToArray())
        End Function

    End Class

End Namespace
