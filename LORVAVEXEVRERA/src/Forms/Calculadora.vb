' A modal calculator dialog that builds a result from digit, operator, function and memory buttons
' and hands it back to its caller. Calcula_ opens the form with ShowDialog and, once OK or Cancel
' disposes it, copies RunningTotal into a passed TextBox only if OK was pressed, then returns
' RunningTotal in both cases. Digit and decimal buttons build text in txtDisplay, operator buttons
' fold the shown value into Num1 through OperacionPendiente, and the equals button computes Num1
' op Num2 and stores it in RunningTotal. NuevoNumero tells the next digit or keypress to replace
' the display rather than append to it. The memory buttons work on the same RunningTotal, so
' memory and the returned result are one value.
Namespace Forms
Public Class Calculadora

    ''' <summary>
    ''' Set after an operator, a result or a sign change, so the next digit or keypress clears the
    ''' display before writing.
    ''' </summary>
    Private NuevoNumero As Boolean
    Private Operacion As String
    ''' <summary>
    ''' Left operand, and the running result of a chain of operators.
    ''' </summary>
    Private Num1 As Double
    ''' <summary>
    ''' Right operand; kept after equals so that pressing equals again repeats the last operation.
    ''' </summary>
    Private Num2 As Double
    ''' <summary>
    ''' True once Num1 holds a value waiting for a second operand; the next operator button then
    ''' computes instead of just storing.
    ''' </summary>
    Private PendingOperation As Boolean
    ''' <summary>
    ''' Set by every operator button and cleared by equals; only while it is true does equals
    ''' re-read Num2 from the display. Example: 2 + 3 = shows 5, and a second = keeps Num2 = 3 and
    ''' shows 8.
    ''' </summary>
    Private Ready As Boolean
    ''' <summary>
    ''' Holds Chr(0) when no operator is pending, which matches none of the cases in
    ''' OperacionPendiente or btnIgual_Click.
    ''' </summary>
    Private UltimoOperador As Char
    ''' <summary>
    ''' Written by equals and by the memory buttons; this is the value Calcula_ returns.
    ''' </summary>
    Private RunningTotal As Double = 0
    Private PressedOK As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Starts every showing of the form from a cleared state by reusing the C button handler.
    ''' </summary>
    Private Sub Calculadora_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        btnC_Click(sender, e)
    End Sub

    '--------------------------------------------------
    'Mostrar calculadora y devolver el total a un TextBox
    '--------------------------------------------------
    Public Function Calcula_(Optional obj As Object = Nothing) As Double
        ' This TextBox is created only to compare types, so obj must be exactly a TextBox; a
        ' subclass fails the test.
        Dim display As New TextBox
        ' Blocks until btnOK or btnCancel disposes the form; after that this instance cannot be
        ' shown again, so each call needs a new Calculadora.
        Me.ShowDialog()
        If Not obj Is Nothing Then
            ' obj.Text is a late-bound call, and the caller's field is written only when the
            ' dialog closed through OK.
            If obj.GetType() Is display.GetType And PressedOK Then
                obj.Text = RunningTotal.ToString()
            End If
        End If
        display.Dispose()
        ' Returned even after Cancel, so callers that need to tell OK from Cancel must rely on the
        ' TextBox being updated.
        Return RunningTotal
    End Function

    '--------------------------------------------------
    'Operaciones con Números. Click en Botones
    '--------------------------------------------------
    Private Sub btnClickNum(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnCero.Click, btnCinco.Click, _
        btnCuatro.Click, btnDos.Click, btnNueve.Click, btnOcho.Click, btnSeis.Click, btnSiete.Click, btnTres.Click, btnUno.Click
        ' Shared by all ten digit buttons; the button's caption text is what gets appended.
        If NuevoNumero Then
            txtDisplay.Clear()
            NuevoNumero = False
        End If
        txtDisplay.Text = txtDisplay.Text + Sender.Text
        txtDisplay.Focus()
        ' Moves the caret to the end so typing from the keyboard continues after the button input.
        txtDisplay.SelectionStart = Len(txtDisplay.Text)
    End Sub
    Private Sub btnPunto_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnPunto.Click
        ' After an operator the display restarts as "0", and the comma is then appended by the
        ' Else branch below, giving "0,".
        If NuevoNumero Then
            txtDisplay.Text = "0"
            NuevoNumero = False
        End If
        ' The comma is the decimal separator in the display; ValorDisplay turns it back into a
        ' dot.
        If txtDisplay.Text.IndexOf(",") > 0 Then
            'si ya existe el separador decimal no se añade otro -- uso "," en lugar de "."
        Else
            ' On an empty display the first press writes "0" only; a second press then appends the
            ' comma.
            If Len(txtDisplay.Text) = 0 Then
                txtDisplay.Text = "0"
            Else
                txtDisplay.Text = txtDisplay.Text + ","
            End If
        End If
        txtDisplay.Focus()
        txtDisplay.SelectionStart = Len(txtDisplay.Text)
    End Sub

    Private Function ValorDisplay() As Double
        ' Val reads only "." as a decimal point, so the comma is swapped first: "3,5" becomes
        ' "3.5" and gives 3.5. Val stops at the first character it cannot read, so an empty
        ' display or a message text gives 0.
        Return Val(txtDisplay.Text.Replace(",", "."))
    End Function

    Private Function OperacionPendiente(ByVal a As Double, ByVal b As Double) As Double
        ' Applies the stored operator to a and b; Double division by zero gives Infinity or NaN
        ' here instead of throwing.
        Select Case UltimoOperador
            Case "+"c
                Return a + b
            Case "-"c
                Return a - b
            Case "*"c
                Return a * b
            Case "/"c
                Return a / b
        End Select
        ' With no operator stored, the second operand is passed through unchanged.
        Return b
    End Function

    '--------------------------------------------------
    'BOTON Borrar Display
    '--------------------------------------------------
    Private Sub btnC_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnC.Click
        ' Clears operands, flags and display but leaves RunningTotal, so memory survives a C
        ' press.
        Num1 = 0
        Num2 = 0
        PendingOperation = False
        Ready = False
        ' Nothing for a Char is Chr(0), the "no operator" state.
        UltimoOperador = Nothing
        txtDisplay.Clear()
        txtDisplay.Focus()
        txtDisplay.SelectionStart = Len(txtDisplay.Text)
    End Sub

    '--------------------------------------------------
    'BOTONES DE OPERACION
    '--------------------------------------------------
    'btnPor, btnDivido, btnMenos, btnSuma y btnIgual
    '--------------------------------------------------
    'btnDivido
    '--------------------------------------------------
    Private Sub btnDivido_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnDivido.Click
        ' Set first so equals reads the display as the second operand even when the zero check
        ' below exits.
        Ready = True
        If PendingOperation Then
            Num2 = ValorDisplay()
            ' Or evaluates both sides. A zero right operand is refused only when the pending
            ' operator is itself a division; any other pending operation is applied.
            If Num2 <> 0 Or UltimoOperador <> "/"c Then
                Num1 = OperacionPendiente(Num1, Num2)
            Else
                ' Abandons the chain; with PendingOperation off, the next operator takes Num1 from
                ' the display, which Val reads as 0.
                txtDisplay.Text = "division by 0"
                NuevoNumero = True
                UltimoOperador = Nothing
                PendingOperation = False
                Ready = False
                Exit Sub
            End If
            ' Implicit Double to String conversion follows the current culture, which is why
            ' ValorDisplay accepts a comma.
            txtDisplay.Text = Num1
        Else
            ' First operator of a chain: the display becomes the left operand and nothing is
            ' computed yet.
            Num1 = ValorDisplay()
            PendingOperation = True
        End If
        UltimoOperador = "/"
        NuevoNumero = True
        txtDisplay.Focus()
        txtDisplay.SelectionStart = Len(txtDisplay.Text)
    End Sub

    '--------------------------------------------------
    'btnMultiplicar
    '--------------------------------------------------
    Private Sub btnPor_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnPor.Click
        ' Operators chain left to right with no precedence: 2 + 3 * computes 5 through the pending
        ' "+", shows it, and then makes "*" pending.
        Ready = True
        If PendingOperation Then
            Num2 = ValorDisplay()
            Num1 = OperacionPendiente(Num1, Num2)
            txtDisplay.Text = Num1
        Else
            Num1 = ValorDisplay()
            PendingOperation = True
        End If
        UltimoOperador = "*"
        NuevoNumero = True
        txtDisplay.Focus()
        txtDisplay.SelectionStart = Len(txtDisplay.Text)
    End Sub

    '--------------------------------------------------
    'btnMenos
    '--------------------------------------------------
    Private Sub btnMenos_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnMenos.Click
        ' Same chaining as the other operator buttons, with "-" stored as the next operator.
        Ready = True
        If PendingOperation Then
            Num2 = ValorDisplay()
            Num1 = OperacionPendiente(Num1, Num2)
            txtDisplay.Text = Num1
        Else
            Num1 = ValorDisplay()
            PendingOperation = True
        End If
        UltimoOperador = "-"
        NuevoNumero = True
        txtDisplay.Focus()
        txtDisplay.SelectionStart = Len(txtDisplay.Text)
    End Sub

    '--------------------------------------------------
    'btnSuma
    '--------------------------------------------------
    Private Sub btnSuma_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnSuma.Click
        ' Same chaining, with "+" stored; the keyboard "+" calls this handler directly.
        Ready = True
        If PendingOperation Then
            Num2 = ValorDisplay()
            Num1 = OperacionPendiente(Num1, Num2)
            txtDisplay.Text = Num1
        Else
            Num1 = ValorDisplay()
            PendingOperation = True
        End If
        UltimoOperador = "+"
        NuevoNumero = True
        txtDisplay.Focus()
        txtDisplay.SelectionStart = Len(txtDisplay.Text)
    End Sub

    '--------------------------------------------------
    'btnIgual
    '--------------------------------------------------
    Private Sub btnIgual_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnIgual.Click
        ' This first value is always replaced before use, because only the four arithmetic cases
        ' reach the assignment after the Select.
        Dim Resultado As Double = Val(txtDisplay.Text)
        ' Right after an operator the display is the new second operand; otherwise Num2 from the
        ' last calculation is reused.
        If Ready Then
            Num2 = ValorDisplay()
        End If
        Select Case UltimoOperador
            Case "+"
                Resultado = Num1 + Num2
            Case "-"
                Resultado = Num1 - Num2
            Case "*"
                Resultado = Num1 * Num2
            Case "/"
                ' A zero divisor clears both operands and the flags but keeps "/" pending, so
                ' another equals press gives the same message again.
                If Num2 <> 0 Then
                    Resultado = Num1 / Num2
                Else
                    Ready = False
                    PendingOperation = False
                    Num1 = 0
                    Num2 = 0
                    txtDisplay.Text = "division by 0"
                    NuevoNumero = True
                    Exit Sub
                End If
            ' Any value other than the four operators, including the Chr(0) left by C, leaves the
            ' display, operands and RunningTotal untouched.
            Case ","
                Exit Sub
            Case "."
                Exit Sub
            Case Else
                Exit Sub
        End Select
        ' The result becomes Num1, so a following operator or equals continues from it.
        Ready = False
        PendingOperation = False
        txtDisplay.Text = Resultado
        Num1 = Resultado
        ' Equals overwrites any value stored with the memory buttons.
        RunningTotal = Resultado
        NuevoNumero = True
        txtDisplay.Focus()
        txtDisplay.SelectionStart = Len(txtDisplay.Text)
    End Sub

    '--------------------------------------------------
    'BOTON PARA SIGNO MENOS POR NUMERO VISUALIZADO
    '--------------------------------------------------
    Private Sub btnSigno_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnSigno.Click
        'cambiar signo numero visualizado en Display
        txtDisplay.Text = -ValorDisplay()
        ' Marks the negated value as finished so the next digit starts a new number instead of
        ' appending to it.
        NuevoNumero = True
        txtDisplay.Focus()
        txtDisplay.SelectionStart = Len(txtDisplay.Text)
    End Sub

    '--------------------------------------------------
    'INVERSO (1/X)
    '--------------------------------------------------
    Private Sub btnInverso_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInverso.Click
        Try
            ' CDbl throws on an empty display or message text, and the Catch turns that into
            ' "Error"; the division itself uses ValorDisplay.
            Dim ValToDivideBy As Double = CDbl(txtDisplay.Text)
            Dim CanDivideByTheNumber As Boolean = (ValToDivideBy <> 0)
            If CanDivideByTheNumber Then
                ' Example: "4" becomes 0.25, written back with the current culture's decimal
                ' separator.
                txtDisplay.Text = 1 / ValorDisplay()
            Else
                txtDisplay.Text = "cannot divide by 0"
            End If
        Catch ex As Exception
            txtDisplay.Text = "Error"
        End Try
    End Sub

    '--------------------------------------------------
    'LOGARITMO
    '--------------------------------------------------
    Private Sub btnLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLog.Click
        Try
            ' Math.Log is the natural logarithm; zero passes this test and gives negative
            ' infinity, which is shown as text.
            Dim IsNegativeNumber As Boolean = CDbl(txtDisplay.Text) < 0
            If IsNegativeNumber Then
                txtDisplay.Text = "Error"
            Else
                txtDisplay.Text = Math.Log(ValorDisplay())
            End If
        Catch ex As Exception
            txtDisplay.Text = "Error"
        End Try
    End Sub

    '--------------------------------------------------
    'RAIZ CUADRADA
    '--------------------------------------------------
    Private Sub btnRaizCuadrada_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRaizCuadrada.Click
        Try
            ' Negative input is rejected here, so Math.Sqrt never receives one.
            Dim IsNegativeNumber As Boolean = CDbl(txtDisplay.Text) < 0
            If IsNegativeNumber Then
                txtDisplay.Text = "Error"
            Else
                txtDisplay.Text = Math.Sqrt(ValorDisplay())
            End If
        Catch ex As Exception
            txtDisplay.Text = "Error"
        End Try
    End Sub

    '--------------------------------------------------
    'MEMORIAS
    '--------------------------------------------------
    Private Sub btnAcumularM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAcumularM.Click
        ' M+ adds the shown value to the same total that equals writes and Calcula_ returns.
        RunningTotal = RunningTotal + ValorDisplay()
    End Sub
    Private Sub btnQuitarM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuitarM.Click
        ' M- subtracts the shown value from that total.
        RunningTotal = RunningTotal - ValorDisplay()
    End Sub
    Private Sub btnRecuperarM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRecuperarM.Click
        ' Recall shows the total without setting NuevoNumero, so a following digit is appended to
        ' it.
        txtDisplay.Text = RunningTotal.ToString()
    End Sub
    Private Sub btnLimpiarM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLimpiarM.Click
        ' After clearing, Calcula_ returns 0 unless equals or M+ sets a new total.
        RunningTotal = 0
    End Sub

#Region "BORRAR"
    '--------------------------------------------------
    'BOTON Borrar Display (BACK SPACE)
    '--------------------------------------------------
    Private Sub btnBS_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnBS.Click
        'Borrar el ultimo caracter del Display
        Dim LenText As Integer
        ' Removes one character from the end; an empty display stays empty.
        Dim TextoSinUltimoCaracter As String
        'LenText es la longitud (numero de caracteres) del texto
        LenText = Len(txtDisplay.Text)
        'se ejecuta si hay algun caracter que borrar
        If LenText > 0 Then
            'pasa a "TextoSinUltimoCaracter" el txtDisplay.Text menos el ultimo caracter "-1"
            TextoSinUltimoCaracter = txtDisplay.Text.Substring(0, txtDisplay.Text.Length - 1)
            'devolver Texto SIN ultimo caracter "TextoSinUltimoCaracter" hacia txtDisplay.Text
            txtDisplay.Text = TextoSinUltimoCaracter
        Else
            txtDisplay.Text = String.Empty
        End If
    End Sub
#End Region

#Region "ERASE"
    '--------------------------------------------------
    'ERASE (limpiar entrada) Click
    '--------------------------------------------------
    Private Sub btnErase_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles btnErase.Click
        'erase - borra el segundo operando y el Display
        Num2 = 0
        ' Clears only the second operand and the display; Num1 and the pending operator stay, so
        ' the second number can be retyped.
        txtDisplay.Clear()
        txtDisplay.Focus()
        txtDisplay.SelectionStart = Len(txtDisplay.Text)
    End Sub
#End Region

#Region "SALIDA DE Y SIN CALCULADORA"
    '--------------------------------------------------
    '/////SALIDA de calculadora Click/////
    '--------------------------------------------------
    Private Sub btnCancel_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'funcion SALIDA DE CALCULADORA sin devolver el valor a un campo
        'sólo de la calculadora y para obtener resultado sin llevarlo
        PressedOK = False
        ' Disposing closes the dialog and returns control to Calcula_; with PressedOK false the
        ' caller's TextBox is left alone.
        Me.Dispose(True)
    End Sub
    '--------------------------------------------------
    '/////SALIDA de calculadora Click/////
    '--------------------------------------------------
    Private Sub btnOK_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'funcion SALIDA DE CALCULADORA devolviendo el valor a un campo
        'manda el valor de la calculadora a un campo remoto y cierra
        PressedOK = True
        ' With PressedOK true, Calcula_ copies RunningTotal into the caller's TextBox after
        ' ShowDialog returns.
        Me.Dispose(True)
    End Sub
#End Region

#Region "FOCO"
    '--------------------------------------------------
    'el foco de los botones pasa al boton OK
    '--------------------------------------------------
    Private Sub btnCero_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCero.GotFocus
        ' Every calculator button passes focus on to btnOK as soon as it receives it, so keyboard
        ' focus never stays on a digit, operator or memory button.
        btnOK.Focus()
    End Sub
    Private Sub btnSiete_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSiete.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnOcho_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOcho.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnNueve_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNueve.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnCuatro_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCuatro.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnCinco_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCinco.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnSeis_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSeis.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnAcumularM_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAcumularM.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnQuitarM_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuitarM.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnLimpiarM_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLimpiarM.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnRecuperarM_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRecuperarM.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnSigno_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSigno.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnPunto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPunto.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnDivido_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDivido.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnPor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPor.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnMenos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMenos.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnSuma_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSuma.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnRaizCuadrada_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRaizCuadrada.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnLog_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLog.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnInverso_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInverso.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnIgual_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnIgual.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnBS_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBS.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnErase_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnErase.GotFocus
        btnOK.Focus()
    End Sub
    Private Sub btnC_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnC.GotFocus
        btnOK.Focus()
    End Sub
#End Region

#Region "TECLADO EN CALCULADORA"
    '--------------------------------------------------
    'teclado para Calculadora
    '--------------------------------------------------

    Private Sub frmCalculadora_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    End Sub

    Private Sub frmCalculadora_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Operator characters are routed to their buttons; setting Handled keeps the character
        ' from reaching the focused control.
        Select Case e.KeyChar
            Case "+"
                Call btnSuma_Click(sender, e)
                e.Handled = True
            Case "-"
                Call btnMenos.PerformClick()
                e.Handled = True
            Case "*"
                Call btnPor.PerformClick()
                e.Handled = True
            Case "/"
                Call btnDivido.PerformClick()
                e.Handled = True
            ' The comma and dot are not handled here and pass on to the focused control; in
            ' txtDisplay only the comma is accepted.
            Case ","

            Case "."

            Case "="
                Call btnIgual.PerformClick()
                e.Handled = True
        End Select
    End Sub

    Private Sub frmCalculadora_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    End Sub


#End Region

#Region "TECLADO EN DISPLAY"
    '--------------------------------------------------
    'permite acceso con teclado sólo a Números
    '--------------------------------------------------
    Private Sub txtDisplay_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDisplay.KeyPress
        'borra display al pulsar 1º tecla (previo clear)
        If NuevoNumero Then
            ' Runs before the key filter, so any first key after an operator clears the display,
            ' even a key that is then rejected.
            txtDisplay.Clear()
            NuevoNumero = False
        End If
        'restringir introducir sólo números (o neutros y punto)
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            'uso "," porque el "." decimal es coma ","
            If e.KeyChar <> "," Then
                ' Keeps only digits, control keys such as Backspace, and a single comma.
                e.Handled = True
            Else
                'si ya existe el separador decimal, anular
                If InStr(Sender.Text, ",") Then
                    ' InStr returns the comma's position, and any non-zero position counts as
                    ' True, so a second comma is dropped.
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    '--------------------------------------------------
    'txtDisplay TextChanged (deshabilitado)
    '--------------------------------------------------
    Private Sub txtDisplay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDisplay.TextChanged

    End Sub

#End Region

End Class
End Namespace
