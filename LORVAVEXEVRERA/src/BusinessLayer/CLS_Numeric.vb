' Numeric helpers: Num2Text spells a Long out in Spanish words by recursing on its parts,
' GetFormatStringTable lists four numeric format codes with sample patterns, Justnum and JustnumC
' keep only numeric input, and RoundToUp rounds one decimal place at a time. The methods share no
' state and can be called in any order. Each method catches any failure and throws a new Exception
' carrying the original message, and Num2Text and GetFormatStringTable also write that message to
' the console.
Imports LORVAVEX.EVRERA.Data.GeneralTables

Namespace BusinessLayer
Public Class CLS_Numeric
    ''' <summary>
    ''' Builds the words recursively: each Case splits the value into a leading part and a remainder
    ''' and spells both, so 2500000 gives "dos" plus " millones", then the remainder 500000 gives
    ''' "quinientos mil", for "dos millones quinientos mil". Negative values recurse on the absolute
    ''' value; Math.Abs throws OverflowException for Long.MinValue, which the Catch below wraps.
    ''' </summary>
    Public Shared Function Num2Text(ByVal value As Long) As String
        Try
            If value < 0 Then
                Return "menos " & Num2Text(Math.Abs(value))
            End If

            ' Select Case takes the first matching Case from the top, so exact values such as 20,
            ' 100 or 1000 must stay above the Is < ranges that would otherwise catch them, and
            ' each range only sees values not matched above it.
            Select Case value
                Case 0 : Return "cero"
                Case 1 : Return "uno"
                Case 2 : Return "dos"
                Case 3 : Return "tres"
                Case 4 : Return "cuatro"
                Case 5 : Return "cinco"
                Case 6 : Return "seis"
                Case 7 : Return "siete"
                Case 8 : Return "ocho"
                Case 9 : Return "nueve"
                Case 10 : Return "diez"
                Case 11 : Return "once"
                Case 12 : Return "doce"
                Case 13 : Return "trece"
                Case 14 : Return "catorce"
                Case 15 : Return "quince"
                ' 16 to 19 are joined into one word: 17 gives "diecisiete".
                Case Is < 20 : Return "dieci" & Num2Text(value - 10)
                Case 20 : Return "veinte"
                Case Is < 30 : Return "veinti" & Num2Text(value - 20)
                Case 30 : Return "treinta"
                Case 40 : Return "cuarenta"
                Case 50 : Return "cincuenta"
                Case 60 : Return "sesenta"
                Case 70 : Return "setenta"
                Case 80 : Return "ochenta"
                Case 90 : Return "noventa"
                ' Tens and units joined by "y": 45 gives Int(45 \ 10) * 10 = 40, "cuarenta", then
                ' " y " and Num2Text(5), for "cuarenta y cinco".
                Case Is < 100 : Return Num2Text(Int(value \ 10) * 10) & " y " & Num2Text(value Mod 10)
                Case 100 : Return "cien"
                Case Is < 200 : Return "ciento " & Num2Text(value - 100)
                ' Hundreds with regular forms add "cientos" to the digit word with no space: 300
                ' gives "trescientos"; 500, 700 and 900 have their own words below.
                Case 200, 300, 400, 600, 800 : Return Num2Text(Int(value \ 100)) & "cientos"
                Case 500 : Return "quinientos"
                Case 700 : Return "setecientos"
                Case 900 : Return "novecientos"
                ' 250 gives Num2Text(200), "doscientos", then a space and Num2Text(50),
                ' "cincuenta".
                Case Is < 1000 : Return Num2Text(Int(value \ 100) * 100) & " " & Num2Text(value Mod 100)
                Case 1000 : Return "mil"
                Case Is < 2000 : Return "mil " & Num2Text(value Mod 1000)
                Case Is < 1000000
                    ' This branch and the million and billion branches assign the function name
                    ' instead of returning, so control leaves the Select and the assigned text is
                    ' returned at End Function; 5300 gives "cinco mil", then 5300 Mod 1000 = 300
                    ' appends " trescientos".
                    Num2Text = Num2Text(Int(value \ 1000)) & " mil"
                    ' A Long used as the If condition counts as True when nonzero, so exact
                    ' thousands such as 7000 stop at "siete mil".
                    If value Mod 1000 Then Num2Text = Num2Text & " " & Num2Text(value Mod 1000)
                Case 1000000 : Return "un millón"
                Case Is < 2000000 : Return "un millón " & Num2Text(value Mod 1000000)
                Case Is < 1000000000000
                    ' Here the value is divided with / and truncated with Int rather than integer
                    ' division, and the remainder is rebuilt as the value minus the truncated
                    ' quotient times 1000000.
                    Num2Text = Num2Text(CLng(Int(value / 1000000))) & " millones"
                    If (value - Int(value / 1000000) * 1000000) Then _
                       Num2Text = Num2Text & " " & Num2Text(CLng(value - Int(value / 1000000) * 1000000))
                Case 1000000000000 : Return "un billón"
                Case Is < 2000000000000 : Return "un billón " & Num2Text(CLng(value - Int(value / 1000000000000) * 1000000000000))
                Case Else
                    Num2Text = Num2Text(CLng(Int(value / 1000000000000))) & " billones"
                    If (value - Int(value / 1000000000000) * 1000000000000) Then _
                       Num2Text = Num2Text & " " & Num2Text(CLng(value - Int(value / 1000000000000) * 1000000000000))

            End Select
        Catch ex As Exception

            Dim sError As String = "Error transformando el número a su valor en letras: " & ex.Message
            Console.WriteLine(sError)
            Throw New Exception(sError)

        End Try
    End Function

    ''' <summary>
    ''' Returns a new table of four rows in a fixed order; each Value is a standard .NET numeric
    ''' format string and each Description is a sample pattern shown for it.
    ''' </summary>
    Public Shared Function GetFormatStringTable() As ValueDescriptionDataTableDataTable
        Try

            Dim FormatStringTable As New ValueDescriptionDataTableDataTable
            Dim Row As ValueDescriptionDataTableRow

            Row = FormatStringTable.NewValueDescriptionDataTableRow
            Row.Value = "N0"
            Row.Description = "### ### ###"
            FormatStringTable.Rows.Add(Row)

            Row = FormatStringTable.NewValueDescriptionDataTableRow
            Row.Value = "N1"
            Row.Description = "###,###,###.#"
            FormatStringTable.Rows.Add(Row)

            Row = FormatStringTable.NewValueDescriptionDataTableRow
            Row.Value = "N2"
            Row.Description = "###,###,###.##"
            FormatStringTable.Rows.Add(Row)

            Row = FormatStringTable.NewValueDescriptionDataTableRow
            Row.Value = "P0"
            Row.Description = "##,###%"
            FormatStringTable.Rows.Add(Row)

            Return FormatStringTable

        Catch ex As Exception

            Dim sError As String = String.Format("Error obteniendo string de formatos. El mensaje del error fué : {0}", ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)

        End Try
    End Function

    ''' <summary>
    ''' Returns the character as a one-character string when IsNumeric accepts it, as for "7", and
    ''' an empty string otherwise, as for "a".
    ''' </summary>
    Public Shared Function Justnum(ByVal Chars As Char) As String
        Try
            If IsNumeric(Chars) Then
                Return CType(Chars, String)
            Else
                Return String.Empty
            End If
        Catch ex As Exception

            Throw New Exception(ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Returns the whole string unchanged when IsNumeric accepts it, as for "12.5", or when it is
    ''' exactly ".", and an empty string otherwise.
    ''' </summary>
    Public Shared Function JustnumC(ByVal Chars As String) As String
        Try
            If IsNumeric(Chars) Then
                Return Chars
            ElseIf String.Compare(Chars, ".") = 0 Then
                Return Chars
            Else
                Return String.Empty
            End If
        Catch ex As Exception

            Throw New Exception(ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Rounds once per decimal place from Decimals down to Round, each pass using mode, so midpoint
    ''' carries build up: 1.2345 with Decimals 4, Round 2 and AwayFromZero goes 1.2345, 1.235, 1.24,
    ''' where a single round to 2 places gives 1.23. When Decimals is less than Round the loop never
    ''' runs and Value comes back unchanged; Math.Round throws for places outside 0 to 28.
    ''' </summary>
    Public Shared Function RoundToUp(ByVal Value As Decimal, ByVal Decimals As Integer, ByVal Round As Integer, ByVal mode As System.MidpointRounding) As Decimal
        Try

            Dim Final As Decimal = Value
            Dim min As Integer = Decimals
            Dim max As Integer = Round

            While min >= max
                Final = Math.Round(Final, min, mode)
                min -= 1
            End While

            Return Final

        Catch ex As Exception

            Throw New Exception(ex.Message)

        End Try

    End Function
End Class
End Namespace
