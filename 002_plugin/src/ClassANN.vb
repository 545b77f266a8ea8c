''' <summary>
''' Holds the form controls, bounds and arrays for a neural network and evaluates its activation
''' function. Fun computes one of 17 forms chosen by FunType, using the parameters Fun_a, Fun_b and
''' Fun_c. Fun_Diff returns the matching derivative from the same settings. ComF_SelectedChanged
''' only writes default parameter text into Text_a, Text_b and Text_c and does not touch FunType or
''' Fun_a..Fun_c.
''' </summary>
Public Class ClassANN
    Public Label_Node_N As System.Windows.Forms.Label
    Public Label_w As System.Windows.Forms.Label
    Public Label_w_Max As System.Windows.Forms.Label
    Public Label_w_Min As System.Windows.Forms.Label
    Public Label_b As System.Windows.Forms.Label
    Public Label_b_Max As System.Windows.Forms.Label
    Public Label_b_Mina As System.Windows.Forms.Label
    Public Label_F As System.Windows.Forms.Label
    Public Label_var_a As System.Windows.Forms.Label
    Public Label_var_b As System.Windows.Forms.Label
    Public Label_var_c As System.Windows.Forms.Label

    Public NumericUpDown_NodeN As System.Windows.Forms.NumericUpDown

    Public Com_w As System.Windows.Forms.ComboBox
    Public Com_w_Max As System.Windows.Forms.ComboBox
    Public Com_w_Min As System.Windows.Forms.ComboBox
    Public Com_b As System.Windows.Forms.ComboBox
    Public Com_b_Max As System.Windows.Forms.ComboBox
    Public Com_b_Min As System.Windows.Forms.ComboBox
    Public Com_Fun As System.Windows.Forms.ComboBox

    Public Text_a As System.Windows.Forms.TextBox
    Public Text_b As System.Windows.Forms.TextBox
    Public Text_c As System.Windows.Forms.TextBox

    Public Group As System.Windows.Forms.GroupBox

    Public W_Max As Double
    Public W_Min As Double
    Public B_Max As Double
    Public B_Min As Double
    Public NodeN As Integer

    Public m, n As Integer

    Public FunType As Short
    Public Fun_a As Double
    Public Fun_b As Double
    Public Fun_c As Double

    Public Y(0), nY(0), DW(0, 0), TempDW(0, 0), W(0, 0), B(0), DB(0), TempDB(0), S(0), YError(0) As Double 'YError Error

    ''' <summary>
    ''' A FunType outside 0–16 matches no case, and the function returns 0.
    ''' </summary>
    Public Function Fun(ByVal x As Double) As Double
        Select Case FunType
            Case 0
                ' With a = 1, b = −1, c = 0 this is 1/(1 + e^−x); x = 0 gives 0.5.
                Return Fun_a / (1 + Math.Exp(Fun_b * x)) + Fun_c
            Case 1
                Return Fun_a * Math.Log(1 + Math.Exp(Fun_b * x)) + Fun_c
            Case 2
                Return Math.Exp(Fun_a * ((x - Fun_b) ^ 2)) + Fun_c
            Case 3
                Return Fun_a * Math.Exp(Fun_b * (x ^ 4)) + Fun_c
            Case 4
                Return Fun_a * Math.Tanh(Fun_b * x) + Fun_c
            Case 5
                Return Fun_a * math_tan(Fun_b * x) + Fun_c
            Case 6
                Return Fun_a * math_sin(Fun_b * x) + Fun_c
            Case 7
                Return Fun_a * (math_sin(Fun_b * x) + math_cos(Fun_b * x + Fun_c))
            Case 8
                Return Fun_a * Math.Exp(Fun_b * x) + Fun_c
            Case 9
                Return Fun_a * Math.Log(Fun_b * x) + Fun_c
            Case 10
                Return Fun_a * (x ^ 2) + Fun_b * x + Fun_c
            Case 11
                Return Fun_a / x + Fun_b * x + Fun_c
            Case 12
                ' With a = −1, b = 1: x = −2 gives 2 and x = 3 gives 3, which is |x|.
                If x <= 0 Then Return Fun_a * x Else Return Fun_b * x
            Case 13
                ' Step at x = c: a below it and b at or above it; Fun_Diff gives 0 here.
                If x < Fun_c Then Return Fun_a Else Return Fun_b
            Case 14
                ' Linear a·x inside [−c, c] and clamped to ±b outside; with a = b = 1 and c = 0.8,
                ' x = 0.5 gives 0.5 and x = 2 gives 1.
                If x < -Fun_c Then
                    Return -Fun_b
                ElseIf x > Fun_c Then
                    Return Fun_b
                Else
                    Return Fun_a * x
                End If
            Case 15
                ' Outside |x| ≤ 1 the value is held at its value at x = ±1 (cos is even), so the
                ' curve is continuous there and Fun_Diff returns 0.
                If Math.Abs(x) <= 1 Then
                    Return Fun_a * math_sin(Math.PI / 2 * math_cos(x * Fun_b)) + Fun_c
                Else
                    Return Fun_a * math_sin(Math.PI / 2 * math_cos(Fun_b)) + Fun_c
                End If
            Case 16
                ' Beyond ±1 the value is held at ±a·sin(b) + c, which matches the inner formula at
                ' x = ±1.
                If Math.Abs(x) <= 1 Then
                    Return Fun_a * math_sin(Fun_b * x) + Fun_c
                ElseIf x > 0 Then
                    Return Fun_a * math_sin(Fun_b) + Fun_c
                Else
                    Return -Fun_a * math_sin(Fun_b) + Fun_c
                End If
        End Select
    End Function

    ''' <summary>
    ''' Closed-form derivative of Fun for each case; an unmatched FunType returns 0.
    ''' </summary>
    Public Function Fun_Diff(ByVal x As Double) As Double
        Dim temp As Double
        Select Case FunType
            Case 0
                temp = Math.Exp(Fun_b * x)
                ' The derivative of a/(1 + e^{bx}) is −a·b·e^{bx}/(1 + e^{bx})².
                Return -Fun_a * Fun_b * temp / (temp + 1) ^ 2
            Case 1
                temp = Math.Exp(Fun_b * x)
                Return Fun_a * Fun_b * temp / (temp + 1)
            Case 2
                temp = x - Fun_b
                Return Fun_a * 2 * temp * Math.Exp(Fun_a * temp ^ 2)
            Case 3
                ' temp·x equals b·x⁴, so the result is 4a·b·x³·e^{b·x⁴}.
                temp = Fun_b * x ^ 3
                Return 4 * Fun_a * temp * Math.Exp(temp * x)
            Case 4
                temp = Math.Tanh(Fun_b * x)
                ' Uses tanh' = 1 − tanh², written as −(tanh² − 1).
                Return -Fun_a * Fun_b * (temp ^ 2 - 1)
            Case 5
                temp = math_tan(x * Fun_b)
                Return Fun_a * Fun_b * (temp ^ 2 + 1)
            Case 6
                Return Fun_a * Fun_b * math_cos(Fun_b * x)
            Case 7
                Return Fun_a * Fun_b * (math_cos(Fun_b * x) - math_sin(Fun_b * x + Fun_c))
            Case 8
                Return Fun_a * Fun_b * Math.Exp(Fun_b * x)
            Case 9
                Return Fun_a / x
            Case 10
                Return (Fun_a + Fun_a) * x + Fun_b
            Case 11
                Return Fun_b - Fun_a / x ^ 2
            Case 12
                If x < 0 Then
                    Return Fun_a
                Else
                    Return Fun_b
                End If
            Case 13
                Return 0
            Case 14
                ' Slope a only on the linear segment; the clamped regions have zero slope.
                If Math.Abs(x) <= Fun_c Then Return Fun_a Else Return 0
            Case 15
                If Math.Abs(x) <= 1 Then
                    Return -Fun_a * math_cos(Math.PI / 2 * math_cos(x * Fun_b)) * Math.PI / 2 * Fun_b * math_sin(Fun_b * x)
                Else
                    Return 0
                End If
            Case 16
                If Math.Abs(x) <= 1 Then
                    Return Fun_a * Fun_b * math_cos(Fun_b * x)
                Else
                    Return 0
                End If
        End Select
    End Function

    ''' <summary>
    ''' Fills default a, b, c text for the chosen index; an index outside 0–16, such as −1 when
    ''' nothing is selected, leaves the boxes unchanged.
    ''' </summary>
    Public Sub ComF_SelectedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Select Case Com_Fun.SelectedIndex
            Case 0
                Text_a.Text = "1"
                Text_b.Text = "-1"
                Text_c.Text = "0"
            Case 1
                Text_a.Text = "1"
                Text_b.Text = "1"
                Text_c.Text = "0"
            Case 2
                Text_a.Text = "1"
                Text_b.Text = "0"
                Text_c.Text = "0"
            Case 3
                Text_a.Text = "1"
                Text_b.Text = "-0.1"
                Text_c.Text = "0"
            Case 4
                Text_a.Text = "1"
                Text_b.Text = "1"
                Text_c.Text = "0"
            Case 5
                Text_a.Text = "1"
                Text_b.Text = "1"
                Text_c.Text = "0"
            Case 6
                Text_a.Text = "1"
                Text_b.Text = "1"
                Text_c.Text = "0" 'Y = A sin Bx +C
            Case 7
                Text_a.Text = "1"
                Text_b.Text = "1"
                Text_c.Text = "0" 'Y = A [sin(Bx) + cos(Bx+C)]
            Case 8
                Text_a.Text = "1"
                Text_b.Text = "1"
                Text_c.Text = "-2" 'Y = A exp(Bx) + c
            Case 9
                Text_a.Text = "1"
                Text_b.Text = "1"
                Text_c.Text = "0"
            Case 10
                ' With a = 0, b = 1, c = 0, Fun's case 10 reduces to y = x.
                Text_a.Text = "0"
                Text_b.Text = "1"
                Text_c.Text = "0"
            Case 11
                Text_a.Text = "1"
                Text_b.Text = "0"
                Text_c.Text = "0"
            Case 12
                Text_a.Text = "-1"
                Text_b.Text = "1"
                Text_c.Text = "0"
            Case 13
                ' Under Fun's case 13 these give a 0/1 step at x = 0.
                Text_a.Text = "0"
                Text_b.Text = "1"
                Text_c.Text = "0"
            Case 14
                Text_a.Text = "1"
                Text_b.Text = "1"
                Text_c.Text = "0.8"
            Case 15
                Text_a.Text = "1"
                Text_b.Text = "1.5707963267949"
                Text_c.Text = "0"
            Case 16
                Text_a.Text = "1"
                Text_b.Text = "1.5707963267949"
                Text_c.Text = "0"
        End Select
    End Sub

End Class
