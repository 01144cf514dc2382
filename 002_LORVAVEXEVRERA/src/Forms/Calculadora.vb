' Runs a modal calculator dialog that builds numbers in a text box, chains the four arithmetic
' operators and returns the accepted value to a caller's TextBox. Digit, point and key handlers
' edit the display text; each operator button folds the display into a running operand using the
' operator pressed before it, and equals finishes the pending operation. The fields below carry
' that state between clicks, and the flag limpaExibicao makes the next typed digit start a fresh
' number instead of appending to a shown result. Calcula_ opens the dialog and, once Aceptar
' closes it, copies the memory value m to the caller's control.
Namespace Forms
Public Class Calculadora

#Region "Atributos"
    ''' <summary>
    ''' When True, the next digit button or key typed into the display clears it first, so a shown
    ''' result or message is replaced rather than extended.
    ''' </summary>
    Private limpaExibicao As Boolean
    Private copia As String
    ''' <summary>
    ''' operando1 holds the running result; operando2 holds the number typed after an operator, and
    ''' keeps its last value after equals so a repeated equals can reuse it.
    ''' </summary>
    Private operando1 As Double, operando2 As Double
    Private operando1Valid As Boolean, operando2Valid As Boolean
    ''' <summary>
    ''' Pending operator; ChrW(0) means none. Whenever operando1Valid is True, operador has been set
    ''' to one of the four operators.
    ''' </summary>
    Private operador As Char
    ''' <summary>
    ''' Memory register for M+, M-, MR and MC; equals and Aceptar also overwrite it, and Calcula_
    ''' hands it to the caller.
    ''' </summary>
    Private m As Double = 0
    ''' <summary>
    ''' Set by Aceptar and cleared by Salir; Calcula_ copies the result only when it is True.
    ''' </summary>
    Dim bAceptar As Boolean = False
#End Region

#Region "Constructores"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region

#Region "Métodos de Eventos"
    Private Sub calculadora_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts every session from a cleared display and reset operands.
        btnclear_Click(sender, e)
    End Sub

    Private Sub Calculadora_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    End Sub

    Private Sub Calculadora_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        ' Operator keys are routed to the same handlers as the buttons and marked handled; "+"
        ' calls its handler directly while the others raise their button's click. The comma and
        ' point cases do nothing here.
        Select Case e.KeyChar
            Case "+"c
                btnPlus_Click(sender, e)
                e.Handled = True
            Case "-"c
                btnminus.PerformClick()
                e.Handled = True
            Case "*"c
                btnmulti.PerformClick()
                e.Handled = True
            Case "/"c
                btndiv.PerformClick()
                e.Handled = True
            Case "="c
                btnequal.PerformClick()
                e.Handled = True
            Case ","c
            Case "."c
        End Select
    End Sub

    Private Sub Calculadora_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    End Sub
#End Region

#Region "Métodos Públicos"
    Public Function Calcula_(Optional obj As Object = Nothing) As Double
        ' Si la calculadora tiene objeto (usuario), entonces copia el resultado
        Dim obj_ As TextBox = New TextBox
        ' Blocks until Aceptar or Salir disposes the form, so the lines below see the final
        ' bAceptar and m.
        ShowDialog()
        If Not (obj Is Nothing) Then
            ' The type test is exact, so only a plain TextBox matches and a derived control does
            ' not; obj_ exists only to supply that type.
            If obj.GetType Is obj_.GetType And bAceptar Then
                ' Late-bound assignment; ToString() with no culture formats m with the current
                ' culture, unlike the invariant formatting on the display.
                obj.text = m.ToString()
            End If
        End If
        obj_.Dispose()
    End Function

#End Region

#Region "Números digitados"

    ''' <summary>
    ''' Shared by all ten digit buttons: the button's own caption is the digit appended to the
    ''' display, read through late binding on sender.
    ''' </summary>
    Private Sub btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn5.Click, btn4.Click, btn3.Click, btn2.Click, btn1.Click, btn6.Click, btn7.Click, btn8.Click, btn9.Click, btn0.Click
        If limpaExibicao Then
            txtdisplay.Clear()
            limpaExibicao = False
        End If

        txtdisplay.Text = txtdisplay.Text + sender.Text
        txtdisplay.Focus()
        ' Keeps the caret after the last character so further typing appends.
        txtdisplay.SelectionStart = Len(txtdisplay.Text)

    End Sub

    Private Sub btnpoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnpoint.Click
        ' A second point is ignored; an empty display becomes "0." so the text still parses as a
        ' number.
        If txtdisplay.Text.IndexOf(".") >= 0 Then
        ElseIf Len(txtdisplay.Text) = 0 Then
            txtdisplay.Text = "0."
        Else
            txtdisplay.Text = txtdisplay.Text + "."
        End If

        txtdisplay.Focus()
        txtdisplay.SelectionStart = Len(txtdisplay.Text)
    End Sub

#End Region

#Region "Botones de operaciones"

    Private Sub btnclear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnclear.Click
        ' Full reset of the pending calculation; memory m is left untouched.
        operando1 = 0.0#
        operando2 = 0.0#
        operando1Valid = False
        operando2Valid = False
        operador = ChrW(0)

        txtdisplay.Clear()
        txtdisplay.Focus()
        txtdisplay.SelectionStart = Len(txtdisplay.Text)
    End Sub

    Private Sub btnDiv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndiv.Click

        operando2Valid = True

        ' When a first operand is already held, the display value is combined with it by the
        ' pending operator, and the running result is shown. For example, 8 / 2 / shows 4.
        If operando1Valid Then
            operando2 = Val(txtdisplay.Text)
            ' Zero is only refused when the pending operator is division; with a pending "+", 5 +
            ' 0 / simply shows 5.
            If operando2 <> 0.0# OrElse operador <> "/"c Then
                operando1 = OperacionPendiente_()
            Else
                txtdisplay.Text = "No puede dividir entre cero"
                limpaExibicao = True
                operador = ChrW(0)

                ' After the message both operands are dropped, so the next operator press starts a
                ' new first operand from the display.
                operando1Valid = False
                operando2Valid = False
                Exit Sub
            End If
            txtdisplay.Text = operando1.ToString(Globalization.CultureInfo.InvariantCulture)

        Else
            ' First operator of a chain: the display becomes the left operand and nothing is
            ' computed yet.
            operando1 = Val(txtdisplay.Text)
            operando1Valid = True
        End If

        operador = "/"c
        limpaExibicao = True

        txtdisplay.Focus()
        txtdisplay.SelectionStart = Len(txtdisplay.Text)
    End Sub

    Private Sub btnMulti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnmulti.Click
        operando2Valid = True

        ' Same chaining as division without a zero check: for 2 + 3 *, operando1 becomes 5, 5 is
        ' shown and "*" becomes pending.
        If operando1Valid Then
            operando2 = Val(txtdisplay.Text)
            operando1 = OperacionPendiente_()
            txtdisplay.Text = operando1.ToString(Globalization.CultureInfo.InvariantCulture)
        Else
            operando1 = Val(txtdisplay.Text)
            operando1Valid = True
        End If

        operador = "*"c
        limpaExibicao = True

        txtdisplay.Focus()
        txtdisplay.SelectionStart = Len(txtdisplay.Text)
    End Sub

    Private Sub btnMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnminus.Click
        ' Setting operando2Valid tells equals to read the right operand from the display instead
        ' of reusing the previous one.
        operando2Valid = True

        If operando1Valid Then
            operando2 = Val(txtdisplay.Text)
            operando1 = OperacionPendiente_()
            txtdisplay.Text = operando1.ToString(Globalization.CultureInfo.InvariantCulture)

        Else
            operando1 = Val(txtdisplay.Text)
            operando1Valid = True
        End If

        operador = "-"c
        limpaExibicao = True

        txtdisplay.Focus()
        txtdisplay.SelectionStart = Len(txtdisplay.Text)
    End Sub

    ''' <summary>
    ''' Also reached from the "+" key through the form's key handler.
    ''' </summary>
    Private Sub btnPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnplus.Click
        operando2Valid = True

        If operando1Valid Then
            operando2 = Val(txtdisplay.Text)
            operando1 = OperacionPendiente_()
            txtdisplay.Text = operando1.ToString(Globalization.CultureInfo.InvariantCulture)

        Else
            operando1 = Val(txtdisplay.Text)
            operando1Valid = True
        End If


        operador = "+"c
        limpaExibicao = True

        txtdisplay.Focus()
        txtdisplay.SelectionStart = Len(txtdisplay.Text)
    End Sub

    ''' <summary>
    ''' operando1 combined with operando2 by the pending operator, the one pressed before the
    ''' second number, so 2 - 3 + shows -1.
    ''' </summary>
    Private Function OperacionPendiente_() As Double
        ' Only called while operando1Valid is True, so operador is one of the four operators and
        ' Case Else handles division.
        Select Case operador
            Case "+"c
                Return operando1 + operando2
            Case "-"c
                Return operando1 - operando2
            Case "*"c
                Return operando1 * operando2
            Case Else
                Return operando1 / operando2
        End Select
    End Function

    Private Sub btnequal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnequal.Click
        Dim resultado, temp As Double

        ' Val reads a leading number with "." as the decimal point and gives 0 for empty or
        ' non-numeric text.
        temp = Val(txtdisplay.Text)
        ' Without an operator since the last equals, operando2 keeps its old value, so repeating
        ' equals repeats the last step: 2 + 3 = shows 5, and = again gives 5 + 3 = 8.
        If operando2Valid Then
            operando2 = Val(txtdisplay.Text)
        End If
        Select Case operador
            Case "+"c
                resultado = operando1 + operando2
            Case "-"c
                resultado = operando1 - operando2
            Case "*"c
                resultado = operando1 * operando2
            Case "/"c
                If operando2 <> 0.0# Then
                    resultado = operando1 / operando2

                Else
                    operando2Valid = False
                    operando1Valid = False
                    operando1 = 0.0#
                    operando2 = 0.0#
                    txtdisplay.Text = "No puede dividir entre cero"
                    limpaExibicao = True
                    Exit Sub
                End If
            ' With no operator pending, equals leaves the display and state as they are.
            Case Else
                Exit Sub
        End Select

        ' Clearing both flags makes the next operator treat the display, usually this result, as a
        ' new first operand.
        operando2Valid = False
        operando1Valid = False

        txtdisplay.Text = resultado.ToString(Globalization.CultureInfo.InvariantCulture)
        ' The result stays as the left operand for a repeated equals, and is copied into memory,
        ' replacing any M+ total.
        operando1 = resultado
        m = resultado
        limpaExibicao = True

        txtdisplay.Focus()
        txtdisplay.SelectionStart = Len(txtdisplay.Text)
    End Sub

    Private Sub btnnegative_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnnegative.Click
        txtdisplay.Text = (-Val(txtdisplay.Text)).ToString(Globalization.CultureInfo.InvariantCulture)
        ' The negated value counts as a finished result, so the next digit starts a new number.
        limpaExibicao = True
        txtdisplay.Focus()
        txtdisplay.SelectionStart = Len(txtdisplay.Text)
    End Sub

    Private Sub btninverse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btninverse.Click
        Try
            ' Read with "." as the decimal point, as Val does. Empty or non-numeric text throws and
            ' lands in the Catch.
            Dim inverso As Double = Double.Parse(txtdisplay.Text, Globalization.CultureInfo.InvariantCulture)
            ' A zero input shows a message instead of dividing, so no infinity reaches the
            ' display.
            If inverso <> 0.0# Then
                txtdisplay.Text = (1.0# / inverso).ToString(Globalization.CultureInfo.InvariantCulture)
            Else
                txtdisplay.Text = "División entre cero"
            End If
        Catch ex As Exception
            txtdisplay.Text = "Entrada incorrecta para la función"
        End Try
    End Sub

    Private Sub btnlog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnlog.Click
        Try
            ' CDbl reads with the current culture, while the logarithm reparses with the invariant
            ' one; zero passes the check and Math.Log(0) gives negative infinity.
            If CDbl(txtdisplay.Text) < 0.0# Then
                txtdisplay.Text = "Entrada incorrecta para la función"
            Else
                txtdisplay.Text = Math.Log(Double.Parse(txtdisplay.Text, Globalization.CultureInfo.InvariantCulture)).ToString(Globalization.CultureInfo.InvariantCulture)
            End If
        Catch ex As Exception
            txtdisplay.Text = "Entrada incorrecta para função"
        End Try
    End Sub

    Private Sub btnsqrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsqrt.Click
        Try
            ' Negative input shows a message; other input is reread with Val for the square root
            ' itself.
            If CDbl(txtdisplay.Text) < 0.0# Then
                txtdisplay.Text = "Resultado Indefinido."
            Else
                txtdisplay.Text = Math.Sqrt(Val(txtdisplay.Text)).ToString(Globalization.CultureInfo.InvariantCulture)
            End If

        Catch ex As Exception
            txtdisplay.Text = "Entrada incorrecta para la función"
        End Try
    End Sub
#End Region

#Region "Métodos de las teclas de Memória"

    Private Sub btnplu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnplu.Click
        ' Adds the display value to memory; Val gives 0 for a message or empty display, so m is
        ' then unchanged.
        m = m + Val(txtdisplay.Text)
    End Sub

    Private Sub btnmin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnmin.Click
        m = m - Val(txtdisplay.Text)
    End Sub


    Private Sub btnmr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnmr.Click
        txtdisplay.Text = m.ToString(Globalization.CultureInfo.InvariantCulture)
    End Sub

    Private Sub btnmc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnmc.Click
        m = 0.0#
    End Sub

    Private Sub btnbacks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbacks.Click
        ' Substring with a negative length would throw, so an empty display is left empty.
        If Len(txtdisplay.Text) > 0 Then
            txtdisplay.Text = txtdisplay.Text.Substring(0, txtdisplay.Text.Length - 1)
        Else
            txtdisplay.Text = ""
        End If
    End Sub

    Private Sub btnce_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnce.Click
        ' Clears only the current entry: operando1 and the pending operator stay, so 7 + 5 CE 2 =
        ' gives 9.
        operando2 = 0.0#
        txtdisplay.Clear()
        txtdisplay.Focus()
        txtdisplay.SelectionStart = Len(txtdisplay.Text)
    End Sub

#End Region

#Region "Métodos de Aceptar ó Cancelar"
    Private Sub btnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        bAceptar = False
        ' Disposing the form ends ShowDialog in Calcula_ with bAceptar False, so the caller's
        ' control is left as it was.
        Dispose(True)
    End Sub

    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        bAceptar = True
        ' Calcula_ hands the caller m, so m takes the number shown.
        m = Val(txtdisplay.Text)
        Dispose(True)
    End Sub
#End Region

#Region "Métodos Got Focus"

    Private Sub btn0_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn0.GotFocus
        ' Each calculator button that receives focus hands it on to Aceptar; the handlers below do
        ' the same for the remaining buttons.
        btnAceptar.Focus()
    End Sub

    Private Sub btn7_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn7.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btn8_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn8.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btn9_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn9.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btn4_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn4.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btn5_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn5.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btn6_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn6.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnplu_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnplu.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnmin_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnmin.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnmc_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnmc.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnmr_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnmr.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnnegative_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnnegative.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnpoint_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnpoint.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btndiv_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndiv.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnmulti_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnmulti.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnminus_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnminus.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnplus_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnplus.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnsqrt_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsqrt.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnlog_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnlog.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btninverse_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btninverse.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnequal_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnequal.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnbacks_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbacks.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnce_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnce.GotFocus
        btnAceptar.Focus()
    End Sub

    Private Sub btnclear_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnclear.GotFocus
        btnAceptar.Focus()
    End Sub
#End Region

#Region "Métodos de TextBox"

    Private Sub txtdisplay_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdisplay.KeyPress

        ' Typing straight into the display after a result or message replaces it, as the digit
        ' buttons do.
        If limpaExibicao Then
            txtdisplay.Clear()
            limpaExibicao = False
        End If


        ' Control characters such as backspace always pass; other non-digits are blocked except a
        ' point, and a point too is blocked once the text already holds one.
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            If e.KeyChar <> "." Then
                e.Handled = True
            ElseIf InStr(sender.text, ".") Then
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub txtdisplay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdisplay.TextChanged

    End Sub

#End Region

End Class
End Namespace
