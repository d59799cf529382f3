Imports System.Data.SqlClient
Imports System.Runtime.Remoting.Lifetime
Imports LORVAVEX.EVRERA.EntityObjects

Namespace BusinessLayer
    Public Class CLS_AlphaNumericCodes
        ''' <summary>
        ''' Works right to left. Z (35) carries: the position becomes 0 and the next one to the left
        ''' goes up. "123Y" gives "123Z" and "A0Z" gives "A10". A carry out of the first position adds
        ''' a position: "ZZZ" gives "1000". An empty input returns empty.
        ''' </summary>
        Public Shared Function GetNextCode36(ByVal ActualCode As String) As String
            ' Objetivo: Calcular el siguiente folio alfanumérico desde 0-9 A-Z, CON
            '           Incremento Secuencial
            '           Longitud de 4 caracteres
            '           No permite que el folio empiece con cero
            Dim NextCode As String = String.Empty
            Dim d As Integer
            Dim d1 As Integer
            'Solo validamos el largo en la primeria llamada
            ValidateLenght(ActualCode)

            For d = ActualCode.Length - 1 To 0 Step -1
                d1 = CharToDecimal(ActualCode(d)) + 1
                If d1 >= 36 Then
                    If d = 0 Then
                        NextCode = "10" & NextCode 'Le agregamos un 1 indicando que la cantidad de dígitos se alargó
                    Else
                        NextCode = "0" & NextCode 'Para continuar con el proceso, ya que el recorrido sigue
                        'Se obtendrá de otro ciclo del FOR. Y cada que entra se debe de encadenar
                    End If
                Else
                    NextCode = DecimalToChar(d1) & NextCode
                    NextCode = ActualCode.Substring(0, d) & NextCode
                    Exit For
                End If
            Next
            Return NextCode
        End Function
        ''' <summary>
        ''' Uses 1-based Mid and Left. Z and 9 both roll over to A and carry. Any other character
        ''' moves to the next character code, so "A9" gives "BA" and "ZZ" gives "AAA". An empty
        ''' string gives "A". No character validation is done here.
        ''' </summary>
        Public Shared Function GetNextLetter(ByVal Letter As String) As String
            Dim l As Long
            Dim Actual As String
            Dim p As Long
            l = Len(Letter)
            For p = l To 0 Step -1
                If p = 0 Then
                    Letter = "A" & Letter
                    Exit For
                End If
                Actual = Mid(Letter, p, 1)
                If Actual = "Z" OrElse Actual = "9" Then
                    Letter = Left(Letter, p - 1) & "A" & Mid(Letter, p + 1, l)
                Else
                    Letter = Left(Letter, p - 1) & Chr(Asc(Actual) + 1) & Mid(Letter, p + 1, l)
                    Exit For
                End If
            Next
            Return Letter
        End Function

        ''' <summary>
        ''' Maps 0-9 to 0-9 and A-Z to 10-35. It relies on ValidateDigit having rejected every other
        ''' character.
        ''' </summary>
        Private Shared Function CharToDecimal(ByVal C As Char) As Integer
            Dim D As Integer
            D = Asc(C)
            If (D >= 65 And D <= 90) Then
                Return D - 55
            Else
                Return D - 48
            End If
        End Function
        Private Shared Function DecimalToChar(ByVal C As Integer) As Char
            If (C >= 0 And C <= 9) Then
                Return Microsoft.VisualBasic.Chr((C + 48))
            Else
                Return Microsoft.VisualBasic.Chr((C + 55))
            End If
        End Function

        Private Shared Sub ValidateDigit(ByVal C As Char)
            Dim D As Integer
            D = Asc(C)
            ' And binds tighter than Or, so this accepts uppercase A-Z or digits 0-9. Lowercase
            ' letters are rejected.
            If Not (D >= 65 And D <= 90 Or D >= 48 And D <= 57) Then
                Throw New Exception("LA CADENA CONTIENE UN CARACTER NO VÁLIDO: " & C)
            End If
        End Sub

        Private Shared Sub ValidateLenght(ByVal ActualCode As String)
            Dim i As Integer
            ' Only the upper length bound is checked. Shorter codes, including empty, pass.
            If ActualCode.Length > 4 Then
                Throw New Exception("LA CADENA ES MAYOR A 4 CARACTERES")
            End If

            If ActualCode.Equals("0000") Then
                Throw New Exception("LA CADENA TIENE EL VALOR MINIMO PERMITIDO: ")
            End If

            For i = 0 To ActualCode.Length - 1
                ValidateDigit(ActualCode(i))
            Next
        End Sub
    End Class
End Namespace
