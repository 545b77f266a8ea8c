' Forward and backward passes for elementwise layers of a ClassLGNet node: multiply by a
' parameter, divide by a parameter, parameter divided by input, input raised to a parameter power,
' and squared difference from a parameter. Every routine picks one of three pairing cases: one
' shared parameter, one input value broadcast against a column of per-output parameters, or input
' and parameter matched by index. The Net_Fun routines write net.y_. The Net_Diff routines read
' net.dy_ and add into net.input_.dy_ and net.var_.da_ without resetting them, and the division
' and power gradients reuse the stored y_, so they need the matching forward pass first.
Imports System.Math

Partial Module ModuleNetFun

    ''' <summary>
    ''' Gradient of y = x*a: the input gradient gains dy*a and the parameter gradient gains dy*x,
    ''' using the same pairing cases as the forward routines.
    ''' </summary>
    Private Sub Net_Diff_xi_mul_ai(ByRef net As ClassLGNet) 'xi*a[i]
        Dim i As Integer
        ' a_.Length counts every element of the 2-D array, so only a 1x1 parameter array takes
        ' this shared-parameter branch; input_.y_ must have at least y_.Length entries.
        If net.var_.a_.Length = 1 Then '一个参数
            For i = 0 To net.y_.Length - 1
                net.input_.dy_(i) += net.dy_(i) * net.var_.a_(0, 0)
                net.var_.da_(0, 0) += net.dy_(i) * net.input_.y_(i)
            Next
        Else
            ' A single input value is paired with each output's own a(i,0), so all outputs'
            ' contributions sum into input_.dy_(0).
            If net.input_.y_.Length = 1 Then
                For i = 0 To net.y_.Length - 1
                    net.input_.dy_(0) += net.dy_(i) * net.var_.a_(i, 0)
                    net.var_.da_(i, 0) += net.dy_(i) * net.input_.y_(0)
                Next
            Else
                For i = 0 To net.y_.Length - 1
                    net.input_.dy_(i) += net.dy_(i) * net.var_.a_(i, 0)
                    net.var_.da_(i, 0) += net.dy_(i) * net.input_.y_(i)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Double division by a zero parameter gives infinity or NaN rather than raising an error.
    ''' </summary>
    Private Sub Net_Fun_xi_div_ai(ByRef net As ClassLGNet) 'xi/a[i]
        Dim i As Integer
        If net.var_.a_.Length = 1 Then '一个参数
            For i = 0 To net.y_.Length - 1
                net.y_(i) = net.input_.y_(i) / net.var_.a_(0, 0)
            Next
        Else
            If net.input_.y_.Length = 1 Then
                For i = 0 To net.y_.Length - 1
                    net.y_(i) = net.input_.y_(0) / net.var_.a_(i, 0)
                Next
            Else
                For i = 0 To net.y_.Length - 1
                    net.y_(i) = net.input_.y_(i) / net.var_.a_(i, 0)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' For y = x/a, dy/dx = 1/a and dy/da = -x/a^2 = -y/a, so temp = dy/a serves both. Example:
    ''' x=6, a=2, y=3, dy=1 gives temp=0.5, dx += 0.5, and da -= 1.5, which equals -6/4.
    ''' </summary>
    Private Sub Net_Diff_xi_div_ai(ByRef net As ClassLGNet) 'xi/a[i]
        Dim i As Integer
        Dim temp As Double
        If net.var_.a_.Length = 1 Then '一个参数
            For i = 0 To net.y_.Length - 1
                temp = net.dy_(i) / net.var_.a_(0, 0)
                net.input_.dy_(i) += temp
                '在影响参数系数时必须除a[i]
                net.var_.da_(0, 0) -= temp * net.y_(i)
            Next
        Else
            If net.input_.y_.Length = 1 Then
                For i = 0 To net.y_.Length - 1
                    temp = net.dy_(i) / net.var_.a_(i, 0)
                    net.input_.dy_(0) += temp
                    '在影响参数系数时必须除a[i]
                    net.var_.da_(i, 0) -= temp * net.y_(i)
                Next
            Else
                For i = 0 To net.y_.Length - 1
                    temp = net.dy_(i) / net.var_.a_(i, 0)
                    net.input_.dy_(i) += temp
                    '在影响参数系数时必须除a[i]
                    net.var_.da_(i, 0) -= temp * net.y_(i)
                Next
            End If


        End If
    End Sub
    ''' <summary>
    ''' Forward pass of y = a/x with the same three pairing cases; a zero input gives infinity or
    ''' NaN.
    ''' </summary>
    Private Sub Net_Fun_a_div_x(ByRef net As ClassLGNet) 'a[i]/x
        Dim i As Integer
        If net.var_.a_.Length = 1 Then '一个参数
            For i = 0 To net.y_.Length - 1
                net.y_(i) = net.var_.a_(0, 0) / net.input_.y_(i)
            Next
        Else
            If net.input_.y_.Length = 1 Then
                For i = 0 To net.y_.Length - 1
                    net.y_(i) = net.var_.a_(i, 0) / net.input_.y_(0)
                Next
            Else
                For i = 0 To net.y_.Length - 1
                    net.y_(i) = net.var_.a_(i, 0) / net.input_.y_(i)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' For y = a/x, dy/da = 1/x and dy/dx = -a/x^2 = -y/x. Example: x=4, a=2, y=0.5, dy=1 gives
    ''' temp=0.25, da += 0.25, and dx -= 0.125.
    ''' </summary>
    Private Sub Net_Diff_a_div_x(ByRef net As ClassLGNet) 'a[i]/x
        Dim i As Integer
        Dim temp As Double
        If net.var_.a_.Length = 1 Then '一个参数
            For i = 0 To net.y_.Length - 1
                temp = net.dy_(i) / net.input_.y_(i)
                net.var_.da_(0, 0) += temp
                net.input_.dy_(i) -= temp * net.y_(i)
            Next
        Else
            If net.input_.y_.Length = 1 Then
                For i = 0 To net.y_.Length - 1
                    temp = net.dy_(i) / net.input_.y_(0)
                    net.var_.da_(i, 0) += temp
                    net.input_.dy_(0) -= temp * net.y_(i)
                Next

            Else
                For i = 0 To net.y_.Length - 1
                    temp = net.dy_(i) / net.input_.y_(i)
                    net.var_.da_(i, 0) += temp
                    net.input_.dy_(i) -= temp * net.y_(i)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' The VB ^ operator on Doubles acts like Math.Pow, so a negative base with a fractional
    ''' exponent yields NaN.
    ''' </summary>
    Private Sub Net_Fun_x_pow_a(ByRef net As ClassLGNet) 'x^a[i]
        Dim i As Integer
        If net.var_.a_.Length = 1 Then '一个参数
            For i = 0 To net.y_.Length - 1
                net.y_(i) = net.input_.y_(i) ^ net.var_.a_(0, 0)
            Next
        Else
            If net.input_.y_.Length = 1 Then
                For i = 0 To net.y_.Length - 1
                    net.y_(i) = net.input_.y_(0) ^ net.var_.a_(i, 0)
                Next
            Else
                For i = 0 To net.y_.Length - 1
                    net.y_(i) = net.input_.y_(i) ^ net.var_.a_(i, 0)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' For y = x^a, dy/dx = a*x^(a-1) = a*y/x and dy/da = y*ln(x), so both gradients start from
    ''' temp = dy*y. A zero input divides by zero, and Math.Log of a non-positive input gives
    ''' -infinity or NaN.
    ''' </summary>
    Private Sub Net_Diff_x_pow_a(ByRef net As ClassLGNet) 'x^a[i]
        Dim i As Integer
        Dim temp As Double
        Dim loga As Double
        If net.var_.a_.Length = 1 Then '一个参数
            For i = 0 To net.y_.Length - 1
                ' Example: x=2, a=3, y=8, dy=1 gives dx += 8*3/2 = 12 and da += 8*ln 2.
                loga = Math.Log(net.input_.y_(i))
                temp = net.dy_(i) * net.y_(i)
                net.input_.dy_(i) += temp * net.var_.a_(0, 0) / net.input_.y_(i)
                net.var_.da_(0, 0) += temp * loga
            Next
        Else
            If net.input_.y_.Length = 1 Then
                For i = 0 To net.y_.Length - 1
                    temp = net.dy_(i) * net.y_(i)
                    net.input_.dy_(0) += temp * net.var_.a_(i, 0) / net.input_.y_(0)
                    net.var_.da_(i, 0) += temp * Math.Log(net.input_.y_(0))
                Next

            Else
                For i = 0 To net.y_.Length - 1
                    temp = net.dy_(i) * net.y_(i)
                    net.input_.dy_(i) += temp * net.var_.a_(i, 0) / net.input_.y_(i)
                    net.var_.da_(i, 0) += temp * Math.Log(net.input_.y_(i))
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Forward pass of y = (x-a)^2. temp keeps the difference so that squaring takes a single
    ''' multiplication.
    ''' </summary>
    Private Sub Net_Fun_x_sub_a_2(ByRef net As ClassLGNet) '(x-a[i])^2
        Dim i As Integer
        Dim temp As Double
        If net.var_.a_.Length = 1 Then '一个参数
            For i = 0 To net.y_.Length - 1
                temp = net.input_.y_(i) - net.var_.a_(0, 0)
                net.y_(i) = temp * temp
            Next
        Else
            If net.input_.y_.Length = 1 Then
                For i = 0 To net.y_.Length - 1
                    temp = net.input_.y_(0) - net.var_.a_(i, 0)
                    net.y_(i) = temp * temp
                Next
            Else
                For i = 0 To net.y_.Length - 1
                    temp = net.input_.y_(i) - net.var_.a_(i, 0)
                    net.y_(i) = temp * temp
                Next
            End If
        End If
    End Sub

End Module
