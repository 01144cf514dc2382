Imports System.Security.Cryptography
Imports System.Text

Namespace Components
    ''' <summary>
    ''' AES-256 (CBC, PKCS7) con clave e IV derivados (PBKDF2) de la clave y el salt dados. El resultado es Base64
    ''' y es determinista: el mismo texto con la misma clave da siempre el mismo cifrado.
    ''' </summary>
    Public Class CLS_AES256
        Public Shared Function Encrypt(ByVal plain_text As String, ByVal key As String, ByVal salt As String) As String
            If String.IsNullOrEmpty(plain_text) Then Return ""
            Dim derived = New Rfc2898DeriveBytes(key, SaltBytes(salt, "SHA256"), 1000).GetBytes(48)
            Return Convert.ToBase64String(Transform(Encoding.UTF8.GetBytes(plain_text), derived.Take(32).ToArray(), derived.Skip(32).ToArray(), True))
        End Function

        ''' <summary>
        ''' Devuelve "" para "" y para un texto que no se puede descifrar con esta clave.
        ''' </summary>
        Public Shared Function Decrypt(ByVal cipher_text As String, ByVal key As String, ByVal salt As String) As String
            If String.IsNullOrEmpty(cipher_text) Then Return ""
            Try
                Dim derived = New Rfc2898DeriveBytes(key, SaltBytes(salt, "SHA256"), 1000).GetBytes(48)
                Return Encoding.UTF8.GetString(Transform(Convert.FromBase64String(cipher_text), derived.Take(32).ToArray(), derived.Skip(32).ToArray(), False))
            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' El salt se pasa por el hash indicado, así cualquier texto (aun uno corto) sirve de salt.
        ''' </summary>
        Friend Shared Function SaltBytes(ByVal salt As String, ByVal hashName As String) As Byte()
            Using hash As HashAlgorithm = If(HashAlgorithm.Create(hashName), SHA256.Create())
                Return hash.ComputeHash(Encoding.UTF8.GetBytes(If(salt, "")))
            End Using
        End Function

        Friend Shared Function Transform(ByVal data As Byte(), ByVal key As Byte(), ByVal iv As Byte(), ByVal encrypt As Boolean) As Byte()
            Using aes As Aes = Aes.Create()
                aes.Mode = CipherMode.CBC : aes.Padding = PaddingMode.PKCS7
                Using t As ICryptoTransform = If(encrypt, aes.CreateEncryptor(key, iv), aes.CreateDecryptor(key, iv))
                    Return t.TransformFinalBlock(data, 0, data.Length)
                End Using
            End Using
        End Function
    End Class
End Namespace
