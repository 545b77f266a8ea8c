' Forward and backward steps for two-input subtraction and division nodes. Each node reads its
' operands from input_(0) and input_(1) and writes y_ from their y_ values. A length-1 operand is
' broadcast, so every output index reuses its element 0; otherwise the operands are paired index
' by index over net.y_. Backward steps add net.dy_ into each operand's dy_, on top of whatever is
' already there. The division backward step also reads net.y_, so the forward division must run
' before it.
Partial Module ModuleNetFun

    ''' <summary> 计算对x1 - x2的导数,输入输出 </summary>
    Private Sub Net_Diff_x1_sub_x2(ByRef net As ClassLGNet_Mul)
        ' Operands are typed Object, so y_ and dy_ are reached by late binding.
        Dim a As Object = net.input_(0)
        Dim b As Object = net.input_(1)

        ' A scalar operand's single gradient slot sums the output gradient over every index,
        ' because each output used that one value.
        If a.y_.Length = 1 Then
            For ri = 0 To net.y_.Length - 1
                a.dy_(0) += net.dy_(ri)
                b.dy_(ri) -= net.dy_(ri)
            Next
        ElseIf b.y_.Length = 1 Then
            For ri = 0 To net.y_.Length - 1
                a.dy_(ri) += net.dy_(ri)
                b.dy_(0) -= net.dy_(ri)
            Next
        Else
            For ri = 0 To net.y_.Length - 1
                a.dy_(ri) += net.dy_(ri)
                b.dy_(ri) -= net.dy_(ri)
            Next
        End If
    End Sub

    Private Sub Net_Fun_x2_sub_x1(ByRef net As ClassLGNet_Mul)
        Dim a As Object = net.input_(0)
        Dim b As Object = net.input_(1)
        If b.y_.Length = 1 Then
            For ri = 0 To net.y_.Length - 1
                ' Here b is the minuend, so the result is x2 - x1.
                net.y_(ri) = b.y_(0) - a.y_(ri)
            Next
        ElseIf a.y_.Length = 1 Then
            For ri = 0 To net.y_.Length - 1
                net.y_(ri) = b.y_(ri) - a.y_(0)
            Next
        Else
            For ri = 0 To net.y_.Length - 1
                '默认情况在调用函数中处理
                net.y_(ri) = b.y_(ri) - a.y_(ri)
            Next
        End If
    End Sub
    Private Sub Net_Diff_x2_sub_x1(ByRef net As ClassLGNet_Mul)
        Dim a As Object = net.input_(0)
        Dim b As Object = net.input_(1)

        ' b is the minuend in this step, so it receives +dy and a receives -dy.
        If b.y_.Length = 1 Then
            For ri = 0 To net.y_.Length - 1
                b.dy_(0) += net.dy_(ri)
                a.dy_(ri) -= net.dy_(ri)
            Next
        ElseIf a.y_.Length = 1 Then
            For ri = 0 To net.y_.Length - 1
                b.dy_(ri) += net.dy_(ri)
                a.dy_(0) -= net.dy_(ri)
            Next
        Else
            For ri = 0 To net.y_.Length - 1
                '默认情况在调用函数中处理
                a.dy_(ri) -= net.dy_(ri)
                b.dy_(ri) += net.dy_(ri)
            Next
        End If
    End Sub

    Private Sub Net_Fun_x1_div_x2(ByRef net As ClassLGNet_Mul)
        Dim a As Object = net.input_(0)
        Dim b As Object = net.input_(1)
        If a.y_.Length = 1 Then
            For ri = 0 To net.y_.Length - 1
                net.y_(ri) = a.y_(0) / b.y_(ri)
            Next
        ElseIf b.y_.Length = 1 Then
            For ri = 0 To net.y_.Length - 1
                net.y_(ri) = a.y_(ri) / b.y_(0)
            Next
        Else
            For ri = 0 To net.y_.Length - 1
                '默认情况在调用函数中处理
                net.y_(ri) = a.y_(ri) / b.y_(ri)
            Next
        End If
    End Sub
    Private Sub Net_Diff_x1_div_x2(ByRef net As ClassLGNet_Mul)
        Dim a As Object = net.input_(0)
        Dim b As Object = net.input_(1)

        Dim t As Double
        If a.y_.Length = 1 Then
            For ri = 0 To net.y_.Length - 1
                ' For y = a / b, dy/da = 1/b and dy/db = -a/b² = -y/b, so one t serves both. For
                ' example, a=6 and b=2 give y=3; with dy=1, a.dy gains 0.5 and b.dy loses 1.5.
                t = net.dy_(ri) / b.y_(ri)
                a.dy_(0) += t
                b.dy_(ri) -= t * net.y_(ri)
            Next
        ElseIf b.y_.Length = 1 Then
            For ri = 0 To net.y_.Length - 1
                t = net.dy_(ri) / b.y_(0)
                a.dy_(ri) += t
                ' A scalar divisor collects the sum of -t*y over all outputs.
                b.dy_(0) -= t * net.y_(ri)
            Next
        Else
            For ri = 0 To net.y_.Length - 1
                '默认情况在调用函数中处理
                t = net.dy_(ri) / b.y_(ri)
                a.dy_(ri) += t
                b.dy_(ri) -= t * net.y_(ri)
            Next
        End If
    End Sub
    Private Sub Net_Fun_x2_div_x1(ByRef net As ClassLGNet_Mul)
        Dim a As Object = net.input_(0)
        Dim b As Object = net.input_(1)
        If b.y_.Length = 1 Then
            For ri = 0 To net.y_.Length - 1
                ' The operands are swapped relative to Net_Fun_x1_div_x2, so b is the numerator
                ' and a the divisor.
                net.y_(ri) = b.y_(0) / a.y_(ri)
            Next
        ElseIf a.y_.Length = 1 Then
            For ri = 0 To net.y_.Length - 1
                net.y_(ri) = b.y_(ri) / a.y_(0)
            Next
        Else
            For ri = 0 To net.y_.Length - 1
                '默认情况在调用函数中处理
                net.y_(ri) = b.y_(ri) / a.y_(ri)
            Next
        End If
    End Sub
End Module
