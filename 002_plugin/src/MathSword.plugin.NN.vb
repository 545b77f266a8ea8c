' Evaluates and differentiates elementwise nodes of a computation net, and joins several inputs
' into one node. Each Fun routine fills net.y_ from net.input_.y_ and the parameter column
' net.var_.a_. Each matching Diff routine takes net.dy_ and adds partial derivatives into
' net.input_.dy_ and net.var_.da_. All pairs share one broadcasting rule: a single parameter
' applies to every element, a single input value applies against every parameter row, and
' otherwise elements pair by index. Gradients are added with += or -=, so dy_ and da_ must start
' at zero or hold gradients meant to be summed.
Imports System.Math
Imports MathSword
Imports MathSword.Math
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.VisualBasic
Partial Module ModuleNetFun

#Region "前向传播和反向微分"

    ''' <summary>
    ''' Backward pass for the node whose output is (a - x) squared. The term 2(a - x)·dy goes to a,
    ''' and its negation goes to x. Example: a=3, x=1, dy=0.5 gives tmp=2, so da gains 2 and the
    ''' input's dy loses 2.
    ''' </summary>
    Private Sub Net_Diff_x_sub_a_2(ByRef net As ClassLGNet)
        Dim n As Integer, t As Integer, tmp As Double
        ' The loop runs over y_, so y_ must be as long as the longer of a_ and input_.y_.
        n = net.y_.Length - 1

        ' A single shared parameter collects every element's contribution in da_(0,0).
        If net.var_.a_.Length = 1 Then
            For t = 0 To n
                tmp = (net.var_.a_(0, 0) - net.input_.y_(t)) * net.dy_(t)
                tmp = tmp + tmp
                net.var_.da_(0, 0) += tmp
                net.input_.dy_(t) -= tmp
            Next
            Return
        End If
        ' A single input value is broadcast across the parameter rows, so all contributions sum
        ' into input_.dy_(0).
        If net.input_.y_.Length = 1 Then
            For t = 0 To n
                tmp = (net.var_.a_(t, 0) - net.input_.y_(0)) * net.dy_(t)
                tmp = tmp + tmp
                net.var_.da_(t, 0) += tmp
                net.input_.dy_(0) -= tmp
            Next
            Return
        End If
        For t = 0 To n
            tmp = (net.var_.a_(t, 0) - net.input_.y_(t)) * net.dy_(t)
            tmp = tmp + tmp
            net.var_.da_(t, 0) += tmp
            net.input_.dy_(t) -= tmp
        Next
    End Sub

    ''' <summary>
    ''' Raises a to the power x element by element, using the same three broadcasting cases.
    ''' </summary>
    Private Sub Net_Fun_a_pow_x(ByRef net As ClassLGNet)
        Dim n As Integer, t As Integer
        n = net.y_.Length - 1

        If net.var_.a_.Length = 1 Then
            For t = 0 To n
                net.y_(t) = net.var_.a_(0, 0) ^ net.input_.y_(t)
            Next
            Return
        End If
        If net.input_.y_.Length = 1 Then
            For t = 0 To n
                net.y_(t) = net.var_.a_(t, 0) ^ net.input_.y_(0)
            Next
            Return
        End If
        For t = 0 To n
            net.y_(t) = net.var_.a_(t, 0) ^ net.input_.y_(t)
        Next
    End Sub

    ''' <summary>
    ''' Backward pass for a^x, with d/da = y·x/a and d/dx = y·ln a. It reuses the forward y_ instead
    ''' of recomputing powers, so Net_Fun_a_pow_x must run first. Example: a=2, x=3, dy=1 gives y=8,
    ''' so da gains 12 and the input's dy gains 8·ln 2. A zero a divides by zero, and a non-positive
    ''' a makes Log non-finite.
    ''' </summary>
    Private Sub Net_Diff_a_pow_x(ByRef net As ClassLGNet)
        Dim n As Integer, t As Integer, tmp As Double
        Dim x_0 As Double
        n = net.y_.Length - 1

        If net.var_.a_.Length = 1 Then
            For t = 0 To n
                tmp = net.dy_(t) * net.y_(t)
                net.var_.da_(0, 0) += tmp * net.input_.y_(t) / net.var_.a_(0, 0)
                net.input_.dy_(t) += tmp * Log(net.var_.a_(0, 0))
            Next
            Return
        End If
        If net.input_.y_.Length = 1 Then
            ' The exponent is the same for every row, so it is read once.
            x_0 = net.input_.y_(0)
            For t = 0 To n
                tmp = net.dy_(t) * net.y_(t)
                net.var_.da_(t, 0) += tmp * x_0 / net.var_.a_(t, 0)
                net.input_.dy_(0) += tmp * Log(net.var_.a_(t, 0))
            Next
            Return
        End If
        For t = 0 To n
            tmp = net.dy_(t) * net.y_(t)
            net.var_.da_(t, 0) += tmp * net.input_.y_(t) / net.var_.a_(t, 0)
            net.input_.dy_(t) += tmp * Log(net.var_.a_(t, 0))
        Next
    End Sub

    Private Sub Net_Fun_xi_sub_ai(ByRef net As ClassLGNet)
        Dim n As Integer, t As Integer
        n = net.y_.Length - 1

        If net.var_.a_.Length = 1 Then
            For t = 0 To n
                net.y_(t) = net.input_.y_(t) - net.var_.a_(0, 0)
            Next
            Return
        End If
        If net.input_.y_.Length = 1 Then
            For t = 0 To n
                net.y_(t) = net.input_.y_(0) - net.var_.a_(t, 0)
            Next
            Return
        End If
        For t = 0 To n
            net.y_(t) = net.input_.y_(t) - net.var_.a_(t, 0)
        Next
    End Sub

    ''' <summary>
    ''' The derivative of x - a is +1 for x and -1 for a, so dy passes through with those signs.
    ''' </summary>
    Private Sub Net_Diff_xi_sub_ai(ByRef net As ClassLGNet)
        Dim n As Integer, t As Integer
        n = net.y_.Length - 1

        If net.var_.a_.Length = 1 Then
            For t = 0 To n
                net.input_.dy_(t) += net.dy_(t)
                net.var_.da_(0, 0) -= net.dy_(t)
            Next
            Return
        End If
        If net.input_.y_.Length = 1 Then
            For t = 0 To n
                net.input_.dy_(0) += net.dy_(t)
                net.var_.da_(t, 0) -= net.dy_(t)
            Next
            Return
        End If
        For t = 0 To n
            net.input_.dy_(t) += net.dy_(t)
            net.var_.da_(t, 0) -= net.dy_(t)
        Next
    End Sub

    Private Sub Net_Fun_ai_sub_xi(ByRef net As ClassLGNet)
        Dim n As Integer, t As Integer
        n = net.y_.Length - 1

        If net.var_.a_.Length = 1 Then
            For t = 0 To n
                net.y_(t) = net.var_.a_(0, 0) - net.input_.y_(t)
            Next
            Return
        End If
        If net.input_.y_.Length = 1 Then
            For t = 0 To n
                net.y_(t) = net.var_.a_(t, 0) - net.input_.y_(0)
            Next
            Return
        End If
        For t = 0 To n
            net.y_(t) = net.var_.a_(t, 0) - net.input_.y_(t)
        Next
    End Sub

    ''' <summary>
    ''' The signs are the reverse of Net_Diff_xi_sub_ai: a gets +dy and x gets -dy.
    ''' </summary>
    Private Sub Net_Diff_ai_sub_xi(ByRef net As ClassLGNet)
        Dim n As Integer, t As Integer
        n = net.y_.Length - 1

        If net.var_.a_.Length = 1 Then
            For t = 0 To n
                net.input_.dy_(t) -= net.dy_(t)
                net.var_.da_(0, 0) += net.dy_(t)
            Next
            Return
        End If
        If net.input_.y_.Length = 1 Then
            For t = 0 To n
                net.input_.dy_(0) -= net.dy_(t)
                net.var_.da_(t, 0) += net.dy_(t)
            Next
            Return
        End If
        For t = 0 To n
            net.input_.dy_(t) -= net.dy_(t)
            net.var_.da_(t, 0) += net.dy_(t)
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Concatenates the outputs of all inputs in order into net.y_. The counter i runs across
    ''' inputs, so y_ must hold their total length. Example: inputs of lengths 2 and 3 fill y_(0) to
    ''' y_(4).
    ''' </summary>
    Private Sub Net_Fun_Merge(ByRef net As ClassLGNet_Mul)
        Dim n As Integer, i As Integer
        n = net.input_.Count - 1
        i = 0
        For t As Integer = 0 To n
            With net.input_(t)
                For j As Object = 0 To .y_.Length - 1
                    net.y_(i) = .y_(j)
                    i += 1
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' Reverses the merge: it slices net.dy_ back to each input in the same order and offsets that
    ''' Net_Fun_Merge used, adding each slice to that input's dy_.
    ''' </summary>
    Private Sub Net_Diff_Merge(ByRef net As ClassLGNet_Mul)
        Dim n As Integer, i As Integer
        n = net.input_.Count - 1
        i = 0
        For t As Integer = 0 To n
            With net.input_(t)
                For j As Object = 0 To .y_.Length - 1
                    .dy_(j) += net.dy_(i)
                    i += 1
                Next
            End With
        Next
    End Sub

End Module
