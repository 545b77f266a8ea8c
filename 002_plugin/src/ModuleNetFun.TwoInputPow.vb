' Computes elementwise powers and the gradients for power and quotient nodes whose two inputs are
' net.input_(0) and net.input_(1). Backward routines add into each input's dy_ and reuse net.y_,
' so the forward result must already be filled in. An input of length one is broadcast over every
' element, and its gradient is summed into its single slot.
Partial Module ModuleNetFun
#Region "分布函数"
    ''' <summary>
    ''' Backward pass for y = x2 / x1. v = dy/x1 is added to x2's gradient, and v*y (which equals
    ''' dy*x2/x1²) is subtracted from x1's gradient.
    ''' </summary>
    Private Sub Net_Diff_x2_div_x1(ByRef net As ClassLGNet_Mul)
        Dim x1 = net.input_(0), x2 = net.input_(1)
        Dim len = net.y_.Length - 1
        If x2.y_.Length = 1 Then
            Dim v As Double
            For i = 0 To len
                ' For example, with x2=6, x1=2, y=3 and dy=1, x2 gains 0.5 and x1 loses 1.5.
                v = net.dy_(i) / x1.y_(i)
                x2.dy_(0) += v
                x1.dy_(i) -= v * net.y_(i)
            Next
        ElseIf x1.y_.Length = 1 Then
            For i = 0 To len
                Dim v As Double = net.dy_(i) / x1.y_(0)
                x2.dy_(i) += v
                x1.dy_(0) -= v * net.y_(i)
            Next
        Else
            For i = 0 To len
                Dim v As Double = net.dy_(i) / x1.y_(i)
                x2.dy_(i) += v
                x1.dy_(i) -= v * net.y_(i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Forward pass for y = x1 ^ x2. The loops span net.y_, so a non-scalar input must have the
    ''' same length.
    ''' </summary>
    Private Sub Net_Fun_x1_pow_x2(ByRef net As ClassLGNet_Mul)
        Dim x1 = net.input_(0), x2 = net.input_(1)
        Dim len = net.y_.Length - 1
        If x1.y_.Length = 1 Then
            For i = 0 To len
                net.y_(i) = x1.y_(0) ^ x2.y_(i)
            Next
        ElseIf x2.y_.Length = 1 Then
            For i = 0 To len
                net.y_(i) = x1.y_(i) ^ x2.y_(0)
            Next
        Else
            For i = 0 To len
                net.y_(i) = x1.y_(i) ^ x2.y_(i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Backward pass for y = x1 ^ x2, reusing y. dx1 += dy*y*x2/x1 and dx2 += dy*y*ln x1; with
    ''' x1=2, x2=3 and dy=1 this gives y=8, dx1 += 12 and dx2 += 8 ln 2. A zero x1 divides by zero,
    ''' and a negative x1 makes Log return NaN.
    ''' </summary>
    Private Sub Net_Diff_x1_pow_x2(ByRef net As ClassLGNet_Mul)
        Dim x1 = net.input_(0), x2 = net.input_(1)
        Dim len = net.y_.Length - 1
        If x1.y_.Length = 1 Then
            Dim v As Double
            For i = 0 To len
                v = net.dy_(i) * net.y_(i)
                x1.dy_(0) += v * x2.y_(i) / x1.y_(0)
                x2.dy_(i) += v * Math.Log(x1.y_(0))
            Next
        ElseIf x2.y_.Length = 1 Then
            For i = 0 To len
                Dim v = net.dy_(i) * net.y_(i)
                x1.dy_(i) += v * x2.y_(0) / x1.y_(i)
                x2.dy_(0) += v * Math.Log(x1.y_(i))
            Next
        Else
            For i = 0 To len
                Dim v = net.dy_(i) * net.y_(i)
                x1.dy_(i) += v * x2.y_(i) / x1.y_(i)
                x2.dy_(i) += v * Math.Log(x1.y_(i))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Forward pass for y = x2 ^ x1, with the operands swapped compared with Net_Fun_x1_pow_x2.
    ''' </summary>
    Private Sub Net_Fun_x2_pow_x1(ByRef net As ClassLGNet_Mul)
        Dim x1 = net.input_(0), x2 = net.input_(1)
        Dim len = net.y_.Length - 1
        If x2.y_.Length = 1 Then
            For i = 0 To len
                net.y_(i) = x2.y_(0) ^ x1.y_(i)
            Next
        ElseIf x1.y_.Length = 1 Then
            For i = 0 To len
                net.y_(i) = x2.y_(i) ^ x1.y_(0)
            Next
        Else
            For i = 0 To len
                net.y_(i) = x2.y_(i) ^ x1.y_(i)
            Next
        End If
    End Sub
#End Region
End Module
