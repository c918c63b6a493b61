' Stand-in for the maker's Encryption library (password of the DB-settings data). The maker's
' scheme is not known; this stand-in's own scheme is Base64 of the UTF-8 bytes, so an encrypted
' password is made with:  printf '%s' 'secret' | base64
Namespace Encryption

    Public Class Encryption
        ''' <summary>The password whose Base64 (of UTF-8) form is text.</summary>
        Public Function Decrypt(ByVal text As String) As String
            Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(text))
        End Function
    End Class

End Namespace
