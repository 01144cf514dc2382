Namespace BusinessLayer
Public Class CLS_Banco
    ''' <summary>
    ''' Determina si los dígitos verificadores de la
    ''' cuenta clabe especificada son correctos de
    ''' acuerdo al algoritmo RGSP
    ''' </summary>
    ''' <param name="CuentaClabe">Cadena de 18 dígitos que forma la cuenta clabe.</param>
    ''' <returns>True en caso de que los dígitos verificadores sean correctos,
    ''' False en caso de que estos dígitos sean incorrectos.</returns>
    ''' <remarks>Fecha de Creación: 23-Febrero-2009</remarks> 
    Public Function EsDigitoVerificadorClabeCorrecto(ByVal CuentaClabe As Char()) As Boolean
        If CuentaClabe Is Nothing OrElse CuentaClabe.Length <> 18 Then
            ' New String(Nothing) yields an empty string, so the message still builds when
            ' CuentaClabe is Nothing.
            Throw New System.ArgumentException(String.Format("La cuenta clave especificada [{0}] no es de 18 caracteres", New String(CuentaClabe)))
        End If

        ' Val on a non-digit character gives 0.
        Dim DigitoVerificadorOriginal As Integer = Val(CuentaClabe(17))
        Return DigitoVerificadorOriginal = DigitoVerificadorClabeRGSP(CuentaClabe)
    End Function
    ''' <summary>
    ''' Determina el dígito verificador que debe
    ''' llevar una cuenta clabe de acuerdo al
    ''' algoritmo RGSP
    ''' </summary>
    ''' <param name="CuentaClabe">Cadena de 18 dígitos que forma la cuenta clabe.</param>
    ''' <returns>El dígito verificador correcto, de acuerdo al algoritmo RGSP</returns>
    ''' <remarks>Fecha de Creación: 23-Febrero-2009</remarks> 
    Public Function DigitoVerificadorClabeRGSP(ByVal CuentaClabe As Char()) As Integer
        ' Only the first 17 characters are used, so the same routine serves both computing and
        ' checking the 18th digit.
        If CuentaClabe Is Nothing OrElse CuentaClabe.Length <> 18 Then
            Throw New System.ArgumentException(String.Format("La cuenta clave especificada [{0}] no es de 18 caracteres", New String(CuentaClabe)))
        End If

        ' The weights 3, 7 and 1 repeat across the 17 positions.
        Dim ponderadores As Char() = "37137137137137137".ToCharArray
        Dim productos As Char() = New Char(17) {}
        Dim index As Integer
        Dim suma As Integer

        For i As Integer = 0 To 16
            'Multiplico cada uno de los caracteres de la clabe, por el ponderador que ocupa su misma posición
            index = Val(CuentaClabe(i)) * Val(ponderadores(i))
            'Extraigo el dígito menos significativo
            productos(i) = CChar(Right(index.ToString, 1))
        Next
        suma = 0
        'Sumo todos los dígitos menos significativos
        For j As Integer = 0 To 16
            suma += Val(productos(j))
        Next

        'Obtengo el dígito verificador correcto, el cual completa la sumatoria anterior a la siguiente decena,
        'de esta manera se garantiza que los dígitos verificadores sean dígitos
        Return (10 - suma Mod 10) Mod 10
    End Function

    ''' <summary>
    ''' Keeps only the last four characters, so "4111111111111111" becomes "************1111".
    ''' Nothing, empty, or shorter input is returned unchanged.
    ''' </summary>
    Public Function HideCreditCardDigits(ByVal CreditCardNumber As String) As String
        Dim Result As String = CreditCardNumber
        If Not String.IsNullOrEmpty(CreditCardNumber) AndAlso CreditCardNumber.Length >= 4 Then
            Result = CreditCardNumber.Substring(CreditCardNumber.Length - 4).PadLeft(CreditCardNumber.Length, "*"c)
        End If
        Return Result
    End Function

End Class
End Namespace
