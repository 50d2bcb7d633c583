' Stand-in for the vendor's zalvilix.security library, which is not available here.
' The program only creates it (New); it has no members and no cipher.
Namespace zalvilix.security

    Public Class clsEncryption
    End Class

End Namespace
