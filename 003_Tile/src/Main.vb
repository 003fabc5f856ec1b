' Implements a small four-function calculator as a user control, with digits, operators and
' single-value functions driven by button presses or keys. GetInfo supplies a fixed descriptor
' array, and Load labels every button and returns the control itself. Digits build the number as
' text in TextBox1. The operator handlers store the left operand in a and an operator code in
' Operation, first evaluating any pending operation through the equals handler. The StartNew flag,
' shared by every handler, decides whether the next digit replaces the display or is appended to
' it. KeyDown routes keys to the same click handlers, so both input paths share this state.
Imports TileLib
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Imaging

Public Class Main
    ''' <summary>
    ''' Pending operator code: 0 none, 1 add, 2 subtract, 3 multiply, 4 divide. Only bEquals reads
    ''' it, and it resets it to 0 after each evaluation.
    ''' </summary>
    Private Operation As Byte
    ''' <summary>
    ''' A value of 1 means the display holds a finished value (initial text, a result, an operand
    ''' just taken, or a cleared 0), so the next digit replaces it; 0 means digits are appended. It
    ''' starts at 1 so the first digit replaces the initial text.
    ''' </summary>
    Private StartNew As Byte = 1
    ''' <summary>
    ''' Left operand, converted from the display text when an operator is pressed and read back by
    ''' bEquals.
    ''' </summary>
    Private a As Double
    ''' <summary>
    ''' Returns a fixed ten-slot array: a name, large and small icons loaded as relative pack
    ''' resources, three text fields, a title, a description and two False flags. The slots carry
    ''' meaning only by their position.
    ''' </summary>
    Public Shared Function GetInfo() As Object()
        Return New Object() _
               {"Calc", _
                New BitmapImage(New Uri("/Calc;component/Resources/Icon.png", UriKind.Relative)), _
                New BitmapImage(New Uri("/Calc;component/Resources/Icon Small.png", UriKind.Relative)), _
                "Nimbus", _
                "© 2008", _
                "http://nimbus.example/", _
                "Calc Beta 1", _
                "Позволяет производить какие-либо вычисления.", _
                False, _
                False}
    End Function
    ''' <summary>
    ''' Only sets each button's Txt caption and returns Me. Operation, a and StartNew are left as
    ''' they are.
    ''' </summary>
    Public Function Load() As UserControl
        b0.Txt = "0"
        b1.Txt = "1"
        b2.Txt = "2"
        b3.Txt = "3"
        b4.Txt = "4"
        b5.Txt = "5"
        b6.Txt = "6"
        b7.Txt = "7"
        b8.Txt = "8"
        b9.Txt = "9"
        bDiv.Txt = "/"
        bMult.Txt = "*"
        bMin.Txt = "-"
        bPlus.Txt = "+"
        bPlusMinus.Txt = "+/-"
        bDot.Txt = "."
        bSqrt.Txt = "sqrt"
        bPerc.Txt = "%"
        bDivX.Txt = "1/x"
        bEquals.Txt = "="
        bCancel.Txt = "C"
        bBack.Txt = "Backspace"
        Return Me
    End Function
    ''' <summary>
    ''' Each digit handler 0 to 9 follows one pattern: with StartNew at 1 the digit replaces the
    ''' display and clears the flag, otherwise it is appended. After 12 and +, pressing 3 shows 3,
    ''' not 123.
    ''' </summary>
    Private Sub b0_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles b0.MouseLeftButtonDown
        If StartNew <> 1 Then
            TextBox1.Text = TextBox1.Text & "0"
        Else
            TextBox1.Text = "0"
            StartNew = 0
        End If
    End Sub
    Private Sub b1_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles b1.MouseLeftButtonDown
        If StartNew <> 1 Then
            TextBox1.Text = TextBox1.Text & "1"
        Else
            TextBox1.Text = "1"
            StartNew = 0
        End If
    End Sub
    Private Sub b2_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles b2.MouseLeftButtonDown
        If StartNew <> 1 Then
            TextBox1.Text = TextBox1.Text & "2"
        Else
            TextBox1.Text = "2"
            StartNew = 0
        End If
    End Sub
    Private Sub b3_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles b3.MouseLeftButtonDown
        If StartNew <> 1 Then
            TextBox1.Text = TextBox1.Text & "3"
        Else
            TextBox1.Text = "3"
            StartNew = 0
        End If
    End Sub
    Private Sub b4_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles b4.MouseLeftButtonDown
        If StartNew <> 1 Then
            TextBox1.Text = TextBox1.Text & "4"
        Else
            TextBox1.Text = "4"
            StartNew = 0
        End If
    End Sub
    Private Sub b5_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles b5.MouseLeftButtonDown
        If StartNew <> 1 Then
            TextBox1.Text = TextBox1.Text & "5"
        Else
            TextBox1.Text = "5"
            StartNew = 0
        End If
    End Sub
    Private Sub b6_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles b6.MouseLeftButtonDown
        If StartNew <> 1 Then
            TextBox1.Text = TextBox1.Text & "6"
        Else
            TextBox1.Text = "6"
            StartNew = 0
        End If
    End Sub
    Private Sub b7_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles b7.MouseLeftButtonDown
        If StartNew <> 1 Then
            TextBox1.Text = TextBox1.Text & "7"
        Else
            TextBox1.Text = "7"
            StartNew = 0
        End If
    End Sub
    Private Sub b8_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles b8.MouseLeftButtonDown
        If StartNew <> 1 Then
            TextBox1.Text = TextBox1.Text & "8"
        Else
            TextBox1.Text = "8"
            StartNew = 0
        End If
    End Sub
    Private Sub b9_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles b9.MouseLeftButtonDown
        If StartNew <> 1 Then
            TextBox1.Text = TextBox1.Text & "9"
        Else
            TextBox1.Text = "9"
            StartNew = 0
        End If
    End Sub
    ''' <summary>
    ''' Applies Operation to a and the display, using late-bound conversion from string to Double
    ''' and back to text. For example, a = 12, Operation 4 and a display of 4 give 3. A conversion
    ''' failure on non-numeric text is caught and its message replaces the display.
    ''' </summary>
    Private Sub bEquals_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles bEquals.MouseLeftButtonDown
        Try
            ' VB treats an empty string as equal to Nothing here, so an empty display skips
            ' evaluation and leaves Operation and StartNew untouched.
            If TextBox1.Text <> Nothing Then
                Select Case Operation
                    Case 1
                        TextBox1.Text = a + TextBox1.Text
                    Case 2
                        TextBox1.Text = a - TextBox1.Text
                    Case 3
                        TextBox1.Text = a * TextBox1.Text
                    Case 4
                        ' A zero divisor puts a message in the display instead of a number, and
                        ' the operator handlers then refuse to take that text as an operand.
                        If TextBox1.Text <> 0 Then
                            TextBox1.Text = a / TextBox1.Text
                        Else
                            TextBox1.Text = "Деление на нуль невозможно"
                        End If
                End Select
                ' Clearing Operation makes a repeated = leave the display unchanged. Setting
                ' StartNew makes the next digit begin a new number.
                Operation = 0
                StartNew = 1
            End If
        Catch ex As Exception
            TextBox1.Text = ex.Message
        End Try
    End Sub
    Private Sub bPlus_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles bPlus.MouseLeftButtonDown
        If IsNumeric(TextBox1.Text) Then
            ' Any pending operator is evaluated first, so 2 + 3 * shows 5 and keeps 5 as the new
            ' left operand. A message in the display, such as after 5 / 0, is never taken as one.
            If Operation Then
                bEquals_MouseLeftButtonDown(Nothing, Nothing)
                If Not IsNumeric(TextBox1.Text) Then Exit Sub
            End If
            ' The display text is converted to Double with the current culture, matching the comma
            ' the display uses.
            a = TextBox1.Text
            StartNew = 1
            Operation = 1
        End If
    End Sub
    ''' <summary>
    ''' The bMin, bMult and bDiv handlers repeat the bPlus sequence and differ only in the code they
    ''' store: 2, 3 and 4.
    ''' </summary>
    Private Sub bMin_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles bMin.MouseLeftButtonDown
        If IsNumeric(TextBox1.Text) Then
            If Operation Then
                bEquals_MouseLeftButtonDown(Nothing, Nothing)
                If Not IsNumeric(TextBox1.Text) Then Exit Sub
            End If
            a = TextBox1.Text
            StartNew = 1
            Operation = 2
        End If
    End Sub
    Private Sub bMult_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles bMult.MouseLeftButtonDown
        If IsNumeric(TextBox1.Text) Then
            If Operation Then
                bEquals_MouseLeftButtonDown(Nothing, Nothing)
                If Not IsNumeric(TextBox1.Text) Then Exit Sub
            End If
            a = TextBox1.Text
            StartNew = 1
            Operation = 3
        End If
    End Sub
    Private Sub bDiv_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles bDiv.MouseLeftButtonDown
        If IsNumeric(TextBox1.Text) Then
            If Operation Then
                bEquals_MouseLeftButtonDown(Nothing, Nothing)
                If Not IsNumeric(TextBox1.Text) Then Exit Sub
            End If
            a = TextBox1.Text
            StartNew = 1
            Operation = 4
        End If
    End Sub
    ''' <summary>
    ''' Returns all state to the start: a display of 0, operand 0, no pending operator, and the next
    ''' digit replacing the display.
    ''' </summary>
    Private Sub bCancel_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles bCancel.MouseLeftButtonDown
        TextBox1.Text = "0"
        a = 0
        Operation = 0
        StartNew = 1
    End Sub
    ''' <summary>
    ''' Key values within each digit range are consecutive, so Abs(D0 - key) yields the digit; for
    ''' example, D7 gives 7. Operator, Enter and separator keys call the matching handlers with
    ''' Nothing arguments, which those handlers never read.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.Key
            Case Key.D0 To Key.D9
                If StartNew <> 1 Then
                    TextBox1.Text = TextBox1.Text & Math.Abs(Key.D0 - CInt(e.Key))
                Else
                    TextBox1.Text = Math.Abs(Key.D0 - CInt(e.Key))
                    StartNew = 0
                End If
            Case Key.NumPad0 To Key.NumPad9
                If StartNew <> 1 Then
                    TextBox1.Text = TextBox1.Text & Math.Abs(Key.NumPad0 - CInt(e.Key))
                Else
                    TextBox1.Text = Math.Abs(Key.NumPad0 - CInt(e.Key))
                    StartNew = 0
                End If
            Case Key.Add
                bPlus_MouseLeftButtonDown(Nothing, Nothing)
            Case Key.Subtract
                bMin_MouseLeftButtonDown(Nothing, Nothing)
            Case Key.Multiply
                bMult_MouseLeftButtonDown(Nothing, Nothing)
            Case Key.Divide
                bDiv_MouseLeftButtonDown(Nothing, Nothing)
            Case Key.Enter
                bEquals_MouseLeftButtonDown(Nothing, Nothing)
            Case Key.OemComma, Key.OemPeriod, Key.Decimal
                bDot_MouseLeftButtonDown(Nothing, Nothing)
        End Select
    End Sub
    ''' <summary>
    ''' Non-numeric text is ignored. A negative value shows a message instead of a root, and both
    ''' outcomes set StartNew, so the next digit starts a new number.
    ''' </summary>
    Private Sub bSqrt_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles bSqrt.MouseLeftButtonDown
        If IsNumeric(TextBox1.Text) Then
            If CDbl(TextBox1.Text) >= 0 Then
                TextBox1.Text = Math.Sqrt(CDbl(TextBox1.Text))
            Else
                TextBox1.Text = "Недопустимый аргумент функции"
            End If
            StartNew = 1
        End If
    End Sub
    ''' <summary>
    ''' Divides the display by 100 in place, so 50 becomes 0.5 in the culture's format. StartNew and
    ''' Operation are not changed, so the result can still serve as the right operand of a pending
    ''' operator.
    ''' </summary>
    Private Sub bPerc_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles bPerc.MouseLeftButtonDown
        If Not IsNumeric(TextBox1.Text) Then Exit Sub
        TextBox1.Text = CDbl(TextBox1.Text) / 100
    End Sub
    ''' <summary>
    ''' A non-numeric or zero display both show the division message. StartNew is not changed, so
    ''' digits typed next are appended to whatever is shown.
    ''' </summary>
    Private Sub bDivX_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles bDivX.MouseLeftButtonDown
        ' Parsed with the current culture, like the display's comma: 0,5 gives 2.
        If IsNumeric(TextBox1.Text) AndAlso CDbl(TextBox1.Text) <> 0 Then
            TextBox1.Text = 1 / CDbl(TextBox1.Text)
        Else
            TextBox1.Text = "Деление на нуль невозможно"
        End If
    End Sub
    ''' <summary>
    ''' Positive values are negated. Zero and negative values go through Abs, so -3 becomes 3 and 0
    ''' stays 0. Non-numeric text, such as a message, is left alone.
    ''' </summary>
    Private Sub bPlusMinus_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles bPlusMinus.MouseLeftButtonDown
        If Not IsNumeric(TextBox1.Text) Then Exit Sub
        If CDbl(TextBox1.Text) > 0 Then
            TextBox1.Text = -CDbl(TextBox1.Text)
        Else
            TextBox1.Text = Math.Abs(Double.Parse(TextBox1.Text))
        End If
    End Sub
    Private Sub bDot_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles bDot.MouseLeftButtonDown
        ' Only one comma is added per number, and a new number starts as 0,. The separator is
        ' always a comma, while the conversions here parse with the current culture.
        If StartNew = 1 Then
            TextBox1.Text = "0"
            StartNew = 0
        End If
        If InStr(TextBox1.Text, ",") = 0 Then
            TextBox1.Text = TextBox1.Text & ","
        End If
    End Sub
    ''' <summary>
    ''' Drops the last character, so 12 becomes 1. A display of one character or less becomes 0 with
    ''' StartNew set, so the next digit replaces it. Results and messages are trimmed the same way,
    ''' one character at a time.
    ''' </summary>
    Private Sub bBack_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles bBack.MouseLeftButtonDown
        If Len(TextBox1.Text) > 1 Then
            TextBox1.Text = Left(TextBox1.Text, Len(TextBox1.Text) - 1)
        Else
            TextBox1.Text = "0"
            StartNew = 1
        End If
    End Sub
End Class
