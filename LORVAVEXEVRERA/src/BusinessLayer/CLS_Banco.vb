Namespace BusinessLayer
    Public Class CLS_Banco
        ''' <summary>
        ''' Valida el dígito verificador de una CLABE de 18 dígitos que actualmente ha
        ''' implantado la Asociación de Bancos de México (Asobanc)
        ''' </summary>
        ''' <param name="CuentaClabe">Cuenta Clabe a validar</param>
        ''' <returns>TRUE: El dígito verificador de la CuentaClabe es el correcto
        ''' False: El dígito verificador de la CuentaClabe no es el correcto</returns>
        Public Function EsDigitoVerificadorClabeCorrecto(ByVal CuentaClabe() As Char) As Boolean
            If (CuentaClabe Is Nothing) OrElse (CuentaClabe.Length <> 18) Then
                Throw New ArgumentException(String.Format("El valor ""{0}"" de la Cuenta Clabe no es un argumento válido porque no tiene 18 dígitos.", If(CuentaClabe Is Nothing, String.Empty, New String(CuentaClabe))))
            End If
            ' Val of a non-digit character yields 0, so letters are not rejected but counted as
            ' zero.
            Return (Val(CuentaClabe(17)) = DigitoVerificadorClabeRGSP(CuentaClabe))
        End Function
        ''' <summary>
        ''' Calcula el dígito verificador de una CLABE de 18 dígitos que actualmente ha
        ''' implantado la Asociación de Bancos de México (Asobanc).
        ''' Fuente: Reglas Generales de los Sistemas de Pago, 13 noviembre 2006, Capitulo II
        ''' </summary>
        ''' <param name="CuentaClabe">Cuenta Clabe a validar, con cualquier digito de verificación</param>
        ''' <returns>Digito validador de la Cuenta de 18 dígitos</returns>
        Public Function DigitoVerificadorClabeRGSP(ByVal CuentaClabe() As Char) As Integer
            ' Capítulo II, Del Sistema de Pagos Electrónicos Interbancarios (SPEI)
            ' Reglas Generales de los Sistemas de Pago, 13 noviembre 2006
            Dim suma, i As Integer, producto() As Char, pond() As Char
            Dim producto2 As Integer

            If (CuentaClabe Is Nothing) OrElse (CuentaClabe.Length <> 18) Then
                Throw New ArgumentException(String.Format("El valor ""{0}"" de la Cuenta Clabe no es un argumento válido porque no tiene 18 dígitos.", If(CuentaClabe Is Nothing, String.Empty, New String(CuentaClabe))))
            End If
            'ponderadores
            pond = "37137137137137137".ToCharArray()
            ReDim producto(17)
            ' Weights 3, 7, 1 repeat over the first 17 characters. The eighteenth, the check digit
            ' itself, never enters the sum. Each product keeps only its last digit: 8 with weight 7
            ' gives 56, counted as 6.
            For i = 0 To 16
                ' multiplica cada dígito del ponderador con el dígito correspondiente
                ' de la clave primaria
                producto2 = Val(CuentaClabe(i)) * Val(pond(i))
                'Solo toma el último dígito del resultado anterior
                producto(i) = Strings.Right(producto2.ToString(), 1)
            Next i
            ' Realiza la suma
            For i = 0 To 16
                ' The sum is at most 17 × 9 = 153.
                suma = suma + Val(producto(i))
            Next i
            ' Devolver el complemento a 10 del último digito de la suma. Debe ser un número entre 0 y 9 y
            ' debe concordar con el último dígito de la clave primaria
            Return (10 - suma Mod 10) Mod 10
        End Function
        ''' <summary>
        ''' Oculta los primeros 12 dígitos de la tarjeta de crédito
        ''' </summary>
        ''' <param name="CreditCardNumber">Numero de la tarjeta de credito a ofuscar</param>
        ''' <returns>String con los dígitos ofuscados (*)</returns>
        Public Function HideCreditCardDigits(ByVal CreditCardNumber As String) As String
            Dim CardHiddenDigits As String = CreditCardNumber
            ' Every character but the last four becomes '*', and the original length is kept. A
            ' 16-digit number shows 12 stars, a 19-character one 15, and separators such as spaces
            ' are masked too. Nothing, empty, or fewer than four characters are returned
            ' unchanged, and exactly four shows no stars.
            If Not (String.IsNullOrEmpty(CreditCardNumber) OrElse CreditCardNumber.Length < 4) Then
                CardHiddenDigits = CreditCardNumber.Substring(CreditCardNumber.Length - 4).PadLeft(CreditCardNumber.Length, "*"c)
            End If
            Return CardHiddenDigits
        End Function
    End Class
End Namespace
