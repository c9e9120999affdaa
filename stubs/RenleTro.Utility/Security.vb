' Stand-in for RenleTro.Utility's Security helpers.
Imports System.Security.Cryptography

Namespace RenleTro.Utility

    Public NotInheritable Class Security
        Private Sub New()
        End Sub

        ''' <summary>The SHA-256 hash of the text's UTF-8 bytes, as lower-case hex.</summary>
        Public Shared Function EncryptStringSHA256(Text As String) As String
            Using Hasher As SHA256 = SHA256.Create()
                Dim Hash As Byte() = Hasher.ComputeHash(System.Text.Encoding.UTF8.GetBytes(If(Text, "")))
                Return String.Concat(Hash.Select(Function(B) B.ToString("x2")))
            End Using
        End Function
    End Class

End Namespace
