' Stand-in for solroTec.Basis, the password cipher: Entschluessel encrypts and Verschluessel
' decrypts (the names are the library's), AES with a key derived from the given key.
Imports System.Security.Cryptography
Imports System.Text

Namespace solroTec

    Public Class Basis

        Private Shared Function NeuesAes(ByVal schluessel As String) As Aes
            Dim a As Aes = System.Security.Cryptography.Aes.Create()
            Using sha As SHA256 = SHA256.Create()
                a.Key = sha.ComputeHash(Encoding.UTF8.GetBytes(schluessel))
            End Using
            Return a
        End Function

        Public Shared Function Entschluessel(ByVal text As String, ByVal schluessel As String) As String
            Using a As Aes = NeuesAes(schluessel)
                a.GenerateIV()
                Dim daten As Byte() = Encoding.UTF8.GetBytes(text)
                Dim verschluesselt As Byte() = a.CreateEncryptor().TransformFinalBlock(daten, 0, daten.Length)
                Return Convert.ToBase64String(a.IV.Concat(verschluesselt).ToArray())
            End Using
        End Function

        Public Shared Function Verschluessel(ByVal text As String, ByVal schluessel As String) As String
            Dim daten As Byte() = Convert.FromBase64String(text)
            Using a As Aes = NeuesAes(schluessel)
                a.IV = daten.Take(16).ToArray()
                Return Encoding.UTF8.GetString(a.CreateDecryptor().TransformFinalBlock(daten, 16, daten.Length - 16))
            End Using
        End Function

    End Class

End Namespace
