Imports System.Security.Cryptography
Imports System.Text

Namespace Components
    ''' <summary>
    ''' Rijndael (bloque de 128 bits = AES, CBC, PKCS7): la clave de keySize bits se deriva (PBKDF2) de la frase,
    ''' el salt (pasado por el hash hashAlgorithm) y las iteraciones; el IV se toma del vector inicial (16 bytes,
    ''' o su MD5 si tiene otra longitud). El resultado es Base64.
    ''' </summary>
    Public Class CLS_RIJNDAEL
        Public Shared Function Encrypt(ByVal plainText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
            If String.IsNullOrEmpty(plainText) Then Return ""
            Return Convert.ToBase64String(CLS_AES256.Transform(Encoding.UTF8.GetBytes(plainText), KeyBytes(passPhrase, saltValue, hashAlgorithm, passwordIterations, keySize), IVBytes(initVector), True))
        End Function

        ''' <summary>
        ''' Devuelve "" para "" y para un texto que no se puede descifrar con esta clave.
        ''' </summary>
        Public Shared Function Decrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
            If String.IsNullOrEmpty(cipherText) Then Return ""
            Try
                Return Encoding.UTF8.GetString(CLS_AES256.Transform(Convert.FromBase64String(cipherText), KeyBytes(passPhrase, saltValue, hashAlgorithm, passwordIterations, keySize), IVBytes(initVector), False))
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Private Shared Function KeyBytes(ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal keySize As Integer) As Byte()
            Return New Rfc2898DeriveBytes(passPhrase, CLS_AES256.SaltBytes(saltValue, hashAlgorithm), Math.Max(1, passwordIterations)).GetBytes(keySize \ 8)
        End Function

        Private Shared Function IVBytes(ByVal initVector As String) As Byte()
            Dim iv = Encoding.ASCII.GetBytes(If(initVector, ""))
            If iv.Length = 16 Then Return iv
            Using md5 As MD5 = MD5.Create()
                Return md5.ComputeHash(iv)
            End Using
        End Function
    End Class
End Namespace
