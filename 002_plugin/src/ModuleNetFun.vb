' Binds each network node to a forward and a backward routine, and supplies several of those
' routines. Net_InitFun reads the node's funType_ code and stores a matching pair of Type_Fun
' delegates in Fun_ and Diff_. The forward routine fills y_ from the inputs' y_, and the backward
' routine adds net.dy_ times the local derivative into the inputs' dy_. Several backward routines
' reuse the stored forward output y_, so a node's Fun_ must run before its Diff_. In the Swish and
' two-input routines, an input of length 1 is broadcast across the output, and its gradient
' collects the sum over all outputs.
Partial Module ModuleNetFun

    '初始化NET的函数
    Public Sub Net_InitFun(ByRef net As Object)
        ' net is late bound, so funType_, Fun_ and Diff_ are resolved at run time, and a node
        ' lacking them fails only when this line runs. Calling again after funType_ changes
        ' replaces both delegates together.
        Select Case net.funType_
            Case 1
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_Wij_mul_xj)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_Wij_mul_xj)
            Case 2
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_W_dist2_x)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_W_dist2_x)
            ' Codes are those of Net_MapType, grouped in families with gaps between them (1–2,
            ' 21–32, 51–58, 80–99, 160–162, 200). The number in funType_ is the only link to a function, so renumbering
            ' a case changes what every existing funType_ value selects.
            Case 21
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_xi_add_ai)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_xi_add_ai)
            Case 22
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_xi_sub_ai)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_xi_sub_ai)
            Case 23
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_ai_sub_xi)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_ai_sub_xi)
            Case 24
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_xi_mul_ai)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_xi_mul_ai)
            Case 25
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_xi_div_ai)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_xi_div_ai)
            Case 26
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_a_div_x)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_a_div_x)
            Case 27
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_x_pow_a)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_x_pow_a)
            Case 28
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_a_pow_x)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_a_pow_x)
            Case 29
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_Swish)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_Swish)
            Case 30
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_ELU)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_ELU)
            Case 31
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_ISRLU)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_ISRLU)
            Case 32
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_x_sub_a_2)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_x_sub_a_2)
            ' 51–58 and 80–99 are separate ranges. A code that falls between them, such as 60,
            ' matches no case and changes nothing.
            Case 51
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_x1_add_x2)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_x1_add_x2)
            Case 52
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_x1_sub_x2)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_x1_sub_x2)
            Case 53
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_x2_sub_x1)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_x2_sub_x1)
            Case 54
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_x1_mul_x2)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_x1_mul_x2)
            Case 55
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_x1_div_x2)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_x1_div_x2)
            Case 56
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_x2_div_x1)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_x2_div_x1)
            Case 57
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_x1_pow_x2)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_x1_pow_x2)
            Case 58
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_x2_pow_x1)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_x2_pow_x1)
            ' All twenty codes share one delegate pair. The routines re-read funType_ on every
            ' call, so moving a node between two codes in this range takes effect without calling
            ' Net_InitFun again.
            Case 80 To 99
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_Unary)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_Unary)
            Case 160
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_Max)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_Max)
            Case 161
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_SoftMax)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_SoftMax)
            Case 162
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_Sum)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_Sum)
            Case 200
                net.Fun_ = New Type_Fun(AddressOf Net_Fun_Merge)
                net.Diff_ = New Type_Fun(AddressOf Net_Diff_Merge)
        End Select
    End Sub
    ''' <summary>
    ''' Swish with a trainable slope: y = x * sigmoid(a * x), in the three broadcast modes that
    ''' Net_Diff_Swish reads back (one input value, one parameter, or element-wise pairs).
    ''' </summary>
    Private Sub Net_Fun_Swish(ByRef net As ClassLGNet)
        Dim x, a As Double
        ' The loop runs over the output length, so each non-broadcast input, and each row of a_,
        ' must be at least that long.
        For j As Integer = 0 To net.y_.Length - 1
            If net.input_.y_.Length = 1 Then x = net.input_.y_(0) Else x = net.input_.y_(j)
            ' a_ is two-dimensional and Length counts all of its elements, so a single-element a_
            ' is shared by every output; otherwise row j, column 0 belongs to output j.
            If net.var_.a_.Length = 1 Then a = net.var_.a_(0, 0) Else a = net.var_.a_(j, 0)
            ' Dividing by 1 + exp(-a*x) is the same as multiplying by the sigmoid. With a = 1 and
            ' x = 2 this gives 2 / (1 + 0.1353) ≈ 1.7616. When -a*x is large and positive, the
            ' exponential overflows to infinity and y becomes zero instead of raising an error.
            net.y_(j) = x / (1 + Math.Exp(-a * x))
        Next
    End Sub

    ''' <summary>
    ''' The two-input sums and products, with a length-1 input broadcast against the other.
    ''' </summary>
    Private Sub Net_Fun_x1_add_x2(ByRef net As ClassLGNet_Mul)
        Dim a As Object = net.input_(0), b As Object = net.input_(1)
        For ri = 0 To net.y_.Length - 1
            ' Each operand index falls back to 0 when that input has one element, so with a = (5)
            ' and b = (1, 2, 3) the output is (6, 7, 8).
            net.y_(ri) = a.y_(If(a.y_.Length = 1, 0, ri)) + b.y_(If(b.y_.Length = 1, 0, ri))
        Next
    End Sub

    Private Sub Net_Diff_x1_add_x2(ByRef net As ClassLGNet_Mul)
        Dim a As Object = net.input_(0), b As Object = net.input_(1)
        For ri = 0 To net.y_.Length - 1
            ' Gradients are added, not assigned, so contributions from other consumers of the same
            ' input are kept. A broadcast input sums every dy, so with dy = (1, 2, 3) its single
            ' dy_ gains 6.
            a.dy_(If(a.y_.Length = 1, 0, ri)) += net.dy_(ri)
            b.dy_(If(b.y_.Length = 1, 0, ri)) += net.dy_(ri)
        Next
    End Sub

    Private Sub Net_Fun_x1_sub_x2(ByRef net As ClassLGNet_Mul)
        Dim a As Object = net.input_(0), b As Object = net.input_(1)
        For ri = 0 To net.y_.Length - 1
            ' Operand order matters here: input_(0) minus input_(1), with the same length-1
            ' broadcast as the sum.
            net.y_(ri) = a.y_(If(a.y_.Length = 1, 0, ri)) - b.y_(If(b.y_.Length = 1, 0, ri))
        Next
    End Sub

    Private Sub Net_Fun_x1_mul_x2(ByRef net As ClassLGNet_Mul)
        Dim a As Object = net.input_(0), b As Object = net.input_(1)
        For ri = 0 To net.y_.Length - 1
            net.y_(ri) = a.y_(If(a.y_.Length = 1, 0, ri)) * b.y_(If(b.y_.Length = 1, 0, ri))
        Next
    End Sub

    Private Sub Net_Diff_x1_mul_x2(ByRef net As ClassLGNet_Mul)
        Dim a As Object = net.input_(0), b As Object = net.input_(1)
        For ri = 0 To net.y_.Length - 1
            Dim ia As Integer = If(a.y_.Length = 1, 0, ri), ib As Integer = If(b.y_.Length = 1, 0, ri)
            ' By the product rule, each side's gradient is dy times the other factor's forward
            ' value. With a = (2) broadcast, b = (3, 4) and dy = (1, 1), a.dy_(0) gains 7 and each
            ' b.dy_ gains 2.
            a.dy_(ia) += net.dy_(ri) * b.y_(ib)
            b.dy_(ib) += net.dy_(ri) * a.y_(ia)
        Next
    End Sub

    ''' <summary>
    ''' Backward pass for y = x2 ^ x1: dy/dx2 = y * x1 / x2 and dy/dx1 = y * ln(x2).
    ''' </summary>
    Private Sub Net_Diff_x2_pow_x1(ByRef net As ClassLGNet_Mul)
        Dim x1 As Object = net.input_(0), x2 As Object = net.input_(1)
        For i = 0 To net.y_.Length - 1
            Dim i1 As Integer = If(x1.y_.Length = 1, 0, i), i2 As Integer = If(x2.y_.Length = 1, 0, i)
            ' v reuses the stored forward output instead of recomputing the power, so net.y_ must
            ' still hold this node's forward result. With x2 = 2, x1 = 3, y = 8 and dy = 1, x2
            ' gains 8 * 3 / 2 = 12 and x1 gains 8 * ln 2 ≈ 5.545.
            Dim v As Double = net.dy_(i) * net.y_(i)
            ' With Double arithmetic, a zero x2 gives infinity or NaN here rather than an
            ' exception. A non-positive x2 makes the logarithm on the next line NaN or negative
            ' infinity.
            x2.dy_(i2) += v * x1.y_(i1) / x2.y_(i2)
            x1.dy_(i1) += v * Math.Log(x2.y_(i2))
        Next
    End Sub

    ''' <summary>
    ''' The one-input functions of codes 80 to 99 (the names of Net_MapType): y(i) = f(x(i)), and
    ''' the input gradient gains dy(i) * f'(x(i)).
    ''' </summary>
    Private Function Net_UnaryValue(ByVal code As Integer, ByVal x As Double) As Double
        ' Code 99, and any code outside 80 to 98, reaches Case Else, the Gaussian exp(-x²).
        ' Net_UnaryDiff has the same fallback, so value and derivative stay paired.
        Select Case code
            Case 80 : Return Math.Sin(x)
            Case 81 : Return Math.Cos(x)
            Case 82 : Return Math.Tan(x)
            Case 83 : Return Math.Sinh(x)
            Case 84 : Return Math.Cosh(x)
            Case 85 : Return Math.Tanh(x)
            Case 86 : Return Math.Asin(x)
            Case 87 : Return Math.Acos(x)
            Case 88 : Return Math.Atan(x)
            Case 89 : Return Math.Sqrt(x)
            Case 90 : Return Math.Exp(x)
            Case 91 : Return Math.Log(x)
            Case 92 : Return Math.Abs(x)
            Case 93 : Return Net_Erf(x)
            Case 94 : Return Math.Sign(x)
            Case 95 : Return 1 / (1 + Math.Exp(-x))
            Case 96 : Return x / (1 + Math.Abs(x))
            Case 97 : Return Math.Log(1 + Math.Exp(x))
            Case 98 : Return Math.Max(0.0, x)
            Case Else : Return Math.Exp(-x * x)
        End Select
    End Function

    ''' <summary>
    ''' Several cases express the derivative through the forward output y rather than x: 1 + tan²
    ''' for 82, 1 - tanh² for 85, y(1 - y) for the sigmoid of 95, and -2xy for the Gaussian. So y
    ''' must be the value Net_UnaryValue returned for the same x. For tanh at x = 0.5, y ≈ 0.4621
    ''' and the derivative is ≈ 0.7865.
    ''' </summary>
    Private Function Net_UnaryDiff(ByVal code As Integer, ByVal x As Double, ByVal y As Double) As Double
        Select Case code
            Case 80 : Return Math.Cos(x)
            Case 81 : Return -Math.Sin(x)
            Case 82 : Return 1 + y * y
            Case 83 : Return Math.Cosh(x)
            Case 84 : Return Math.Sinh(x)
            Case 85 : Return 1 - y * y
            Case 86 : Return 1 / Math.Sqrt(1 - x * x)
            Case 87 : Return -1 / Math.Sqrt(1 - x * x)
            Case 88 : Return 1 / (1 + x * x)
            ' The square-root derivative divides by y, so x = 0 gives infinity.
            Case 89 : Return 0.5 / y
            Case 90 : Return y
            Case 91 : Return 1 / x
            ' At x = 0 Sign returns 0, so the absolute value passes no gradient there; the ReLU
            ' case below does the same.
            Case 92 : Return Math.Sign(x)
            Case 93 : Return 2 / Math.Sqrt(Math.PI) * Math.Exp(-x * x)
            Case 94 : Return 0.0
            Case 95 : Return y * (1 - y)
            Case 96 : Return 1 / ((1 + Math.Abs(x)) * (1 + Math.Abs(x)))
            ' The derivative of softplus log(1 + e^x) is the logistic sigmoid of x.
            Case 97 : Return 1 / (1 + Math.Exp(-x))
            Case 98 : Return If(x > 0, 1.0, 0.0)
            Case Else : Return -2 * x * y
        End Select
    End Function

    Private Sub Net_Fun_Unary(ByRef net As ClassLGNet)
        For i As Integer = 0 To net.y_.Length - 1
            ' There is no broadcast here: input i feeds output i, so the input must have at least
            ' as many elements as y_.
            net.y_(i) = Net_UnaryValue(net.funType_, net.input_.y_(i))
        Next
    End Sub

    Private Sub Net_Diff_Unary(ByRef net As ClassLGNet)
        For i As Integer = 0 To net.y_.Length - 1
            ' This reads net.y_ from the forward pass, so Net_Fun_Unary must run first with the
            ' same funType_.
            net.input_.dy_(i) += net.dy_(i) * Net_UnaryDiff(net.funType_, net.input_.y_(i), net.y_(i))
        Next
    End Sub

    ''' <summary>
    ''' Error function by Abramowitz and Stegun 7.1.26 (absolute error below 1.5e-7).
    ''' </summary>
    Private Function Net_Erf(ByVal x As Double) As Double
        ' The polynomial is evaluated on |x| and the sign is reapplied at the return, using
        ' erf(-x) = -erf(x). At x = 0, Sign yields 0, so the result is exactly 0.
        Dim t As Double = 1 / (1 + 0.3275911 * Math.Abs(x))
        Dim p As Double = t * (0.254829592 + t * (-0.284496736 + t * (1.421413741 + t * (-1.453152027 + t * 1.061405429))))
        Return Math.Sign(x) * (1 - p * Math.Exp(-x * x))
    End Function

End Module
