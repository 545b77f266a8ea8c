' Maps function names to numeric codes and runs the forward and backward passes of several layer
' functions on a ClassLGNet. Each forward sub reads net.input_.y_ and the parameter matrix
' net.var_.a_ and writes net.y_. Each matching Diff sub reads net.dy_ and adds into net.input_.dy_
' and net.var_.da_ rather than assigning them, so gradients from several consumers sum. A Diff sub
' relies on the same array shapes as its forward sub.
Partial Module ModuleNetFun

    ''' <summary>
    ''' Removes spaces and lowercases the name before matching, so "W * X" and "w*x" both give 1.
    ''' Codes are grouped: 1–2 are weight-matrix ops, 21–32 are one input with parameter a, 51–58
    ''' take two inputs, 80–99 are elementwise, 160–162 reduce, and 200 is merge.
    ''' </summary>
    Public Function Net_MapType(ByVal funName As String) As UInt16
        Dim smallName As String = funName.Replace(" ", "").ToLower
        Select Case smallName
            Case "w*x"
                Return 1
            Case "(w-x)^2"
                Return 2
            Case "x+a"
                Return 21
            Case "x-a"
                Return 22
            Case "a-x"
                Return 23
            Case "x*a"
                Return 24
            Case "x/a"
                Return 25
            Case "a/x"
                Return 26
            Case "x^a"
                Return 27
            Case "a^x"
                Return 28
            Case "swish"
                Return 29
            Case "elu"
                Return 30
            Case "isrlu"
                Return 31
            Case "(x-a)^2"
                Return 32
            Case "x1+x2"
                Return 51
            Case "x1-x2"
                Return 52
            Case "x2-x1"
                Return 53
            Case "x1*x2"
                Return 54
            Case "x1/x2"
                Return 55
            Case "x2/x1"
                Return 56
            Case "x1^x2"
                Return 57
            Case "x2^x1"
                Return 58

            Case "sin"
                Return 80
            Case "cos"
                Return 81
            Case "tan"
                Return 82
            Case "sinh"
                Return 83
            Case "cosh"
                Return 84
            Case "tanh"
                Return 85
            Case "asin"
                Return 86
            Case "acos"
                Return 87
            Case "atan"
                Return 88

            Case "sqrt"
                Return 89
            Case "exp"
                Return 90
            Case "log"
                Return 91
            Case "abs"
                Return 92
            Case "erf"
                Return 93
            Case "sign"
                Return 94

            Case "sigmod"
                Return 95
            Case "softsign"
                Return 96
            Case "softplus"
                Return 97
            Case "relu"
                Return 98
            Case "gauss"
                Return 99

            Case "max"
                Return 160
            Case "softmax"
                Return 161
            Case "sum"
                Return 162

            Case "merge"
                Return 200

            ' Any name that matches none of the spellings above, for example "sigmoid" rather than
            ' "sigmod", gives 0.
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' （W-x）^2
    ''' </summary>
    ''' <param name="net"></param>
    ''' <remarks></remarks>
    Private Sub Net_Fun_W_dist2_x(ByRef net As ClassLGNet)
        ' Output i uses row i of a_ across every input index, so a_ needs at least y_.Length rows
        ' and input length columns.
        Dim length As Integer = net.input_.y_.Length - 1
        Dim y_sub As Double, sum_d As Double
        For i = 0 To net.y_.Length - 1
            sum_d = 0.0
            For j = 0 To length
                y_sub = net.var_.a_(i, j) - net.input_.y_(j)
                ' This sums squared differences and takes no square root. For example, row (1,2)
                ' against input (0,0) gives 1+4=5.
                sum_d += y_sub * y_sub
            Next
            net.y_(i) = sum_d
        Next
    End Sub

    ''' <summary>
    ''' （W-x)^2#
    ''' z=（W-x)^2,d_Z=2(W-x)dX
    ''' </summary>
    ''' <param name="net"></param>
    ''' <remarks></remarks>
    Private Sub Net_Diff_W_dist2_x(ByRef net As ClassLGNet)
        Dim length As Integer = net.input_.y_.Length - 1
        Dim dd As Double
        For i = 0 To net.y_.Length - 1
            For j = 0 To length
                ' Doubling dd gives 2(a−x)·dy. The weight gradient gains it and the input gradient
                ' loses it, because d/dx of (a−x)^2 is negative. For example, a=3, x=1, dy=1 gives
                ' dd=4.
                dd = (net.var_.a_(i, j) - net.input_.y_(j)) * net.dy_(i)
                dd += dd
                net.var_.da_(i, j) += dd
                net.input_.dy_(j) -= dd
            Next
        Next
    End Sub

    ''' <summary>
    ''' W*X
    ''' </summary>
    ''' <param name="net"></param>
    ''' <remarks></remarks>
    Private Sub Net_Fun_Wij_mul_xj(ByRef net As ClassLGNet)
        Dim length As Integer = net.input_.y_.Length - 1
        Dim sum_d As Double
        For i = 0 To net.y_.Length - 1
            sum_d = 0.0
            For j = 0 To length
                ' Output i is the dot product of row i of a_ with the input vector.
                sum_d += net.var_.a_(i, j) * net.input_.y_(j)
            Next
            net.y_(i) = sum_d
        Next
    End Sub

    ''' <summary>
    ''' W*X        
    ''' d_W=d_y*X
    ''' d_X=d_y*W
    ''' </summary>
    ''' <param name="net"></param>
    ''' <remarks></remarks>
    Private Sub Net_Diff_Wij_mul_xj(ByRef net As ClassLGNet)
        Dim length As Integer = net.input_.y_.Length - 1
        For i = 0 To net.y_.Length - 1
            For j = 0 To length
                ' Input gradient i sums dy times column j of a_ over all outputs; the weight
                ' gradient is the outer product of dy and input.
                net.input_.dy_(j) += net.dy_(i) * net.var_.a_(i, j)
                net.var_.da_(i, j) += net.dy_(i) * net.input_.y_(j)
            Next
        Next
    End Sub

    Private Sub Net_Fun_xi_add_ai(ByRef net As ClassLGNet)
        Dim length_y = net.y_.Length - 1
        ' a_.Length counts every element of the 2-D array, so a single element means one scalar a
        ' is added to every input.
        If net.var_.a_.Length = 1 Then
            For i = 0 To length_y
                net.y_(i) = net.input_.y_(i) + net.var_.a_(0, 0)
            Next
        Else
            ' A single input is broadcast against column 0 of a_, so each output takes a different
            ' a.
            If net.input_.y_.Length = 1 Then
                For i = 0 To length_y
                    ' For example, input 2 and a_ column (1,2,3) give y = (3,4,5).
                    net.y_(i) = net.input_.y_(0) + net.var_.a_(i, 0)
                Next
            Else
                ' Otherwise addition is elementwise, pairing input j with a_(j,0).
                For j = 0 To length_y
                    net.y_(j) = net.input_.y_(j) + net.var_.a_(j, 0)
                Next
            End If
        End If
    End Sub

    Private Sub Net_Diff_xi_add_ai(ByRef net As ClassLGNet)
        Dim length_y = net.y_.Length - 1
        ' Chooses the same shape case as the forward pass, so each gradient flows back to the
        ' element that produced it.
        If net.var_.a_.Length = 1 Then
            For i = 0 To length_y
                net.input_.dy_(i) += net.dy_(i)
                ' The shared scalar a receives the sum of every output gradient.
                net.var_.da_(0, 0) += net.dy_(i)
            Next
        Else
            If net.input_.y_.Length = 1 Then
                For i = 0 To length_y
                    ' The single input was used by every output, so its gradient collects all of
                    ' dy.
                    net.input_.dy_(0) += net.dy_(i)
                    net.var_.da_(i, 0) += net.dy_(i)
                Next
            Else
                For i = 0 To length_y
                    net.input_.dy_(i) += net.dy_(i)
                    net.var_.da_(i, 0) += net.dy_(i)
                Next
            End If
        End If
    End Sub


    Private Sub Net_Fun_xi_mul_ai(ByRef net As ClassLGNet)
        Dim length_y = net.y_.Length - 1
        ' Follows the same three shape cases as Net_Fun_xi_add_ai: scalar a, scalar input, or
        ' elementwise, with multiplication in place of addition.
        If net.var_.a_.Length = 1 Then
            For i = 0 To length_y
                net.y_(i) = net.input_.y_(i) * net.var_.a_(0, 0)
            Next
        Else
            If net.input_.y_.Length = 1 Then
                For i = 0 To length_y
                    net.y_(i) = net.input_.y_(0) * net.var_.a_(i, 0)
                Next
            Else
                For j = 0 To length_y
                    net.y_(j) = net.input_.y_(j) * net.var_.a_(j, 0)
                Next
            End If
        End If
    End Sub

End Module
