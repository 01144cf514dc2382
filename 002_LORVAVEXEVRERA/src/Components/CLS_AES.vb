Namespace Components
    ''' <summary>
    ''' AES-256 con una clave fija de la librería (para archivos .sys y datos del registro).
    ''' </summary>
    Public Class CLS_AES
        Private Const AES_KEY As String = "AES_KEY_PLACEHOLDER"
        Private Const AES_SALT As String = "AES_SALT_PLACEHOLDER"

        Public Shared Function Encrypt(ByVal plain_text As String) As String
            Return CLS_AES256.Encrypt(plain_text, AES_KEY, AES_SALT)
        End Function

        ''' <summary>
        ''' Devuelve "" para "" y para un texto que no se puede descifrar.
        ''' </summary>
        Public Shared Function Decrypt(ByVal cipher_text As String) As String
            Return CLS_AES256.Decrypt(cipher_text, AES_KEY, AES_SALT)
        End Function
    End Class
End Namespace
