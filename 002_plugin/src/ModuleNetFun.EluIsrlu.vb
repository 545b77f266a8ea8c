' Computes the ELU and ISRLU activations of a network node and back-propagates through them. Each
' forward routine reads the input node's y_ and the parameter matrix var_.a_ and writes net.y_.
' Each Diff routine reads the stored net.y_ and net.dy_ and adds into input_.dy_ and var_.da_, so
' the forward routine must run first and the gradients accumulate across calls. All four routines
' handle three shapes: a one-element input broadcast to every output with a per-output a, a single
' 1x1 a shared by all elements, and one a per element.
Imports System.Math
Imports MathSwordDraw.MathSword

Partial Module ModuleNetFun
    Private Sub Net_Fun_ELU(ByRef net As ClassLGNet)
        Dim len As Integer = net.y_.Length - 1
        Dim temp As Double
        ' The one-element input case is checked first, so it wins even when a_ is also 1x1.
        If net.input_.y_.Length = 1 Then
            If net.input_.y_(0) < 0 Then
                ' For x = -1 and a = 2, temp = e^-1 - 1 ≈ -0.632 and y = -1.264.
                temp = Exp(net.input_.y_(0)) - 1
                For i As Integer = 0 To len
                    net.y_(i) = net.var_.a_(i, 0) * temp
                Next
            Else
                temp = net.input_.y_(0)
                For i As Integer = 0 To len
                    net.y_(i) = temp
                Next
            End If
        ElseIf net.var_.a_.Length = 1 Then
            For i As Integer = 0 To len
                If net.input_.y_(i) < 0 Then
                    net.y_(i) = net.var_.a_(0, 0) * (Exp(net.input_.y_(i)) - 1)
                Else
                    net.y_(i) = net.input_.y_(i)
                End If
            Next
        Else
            ' Here input_.y_ and a_ must have at least as many rows as net.y_ has elements.
            For i As Integer = 0 To len
                If net.input_.y_(i) < 0 Then
                    net.y_(i) = net.var_.a_(i, 0) * (Exp(net.input_.y_(i)) - 1)
                Else
                    net.y_(i) = net.input_.y_(i)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Uses the forward output instead of recomputing Exp. For x &lt; 0, dy/dx = a·e^x = y + a and
    ''' dy/da = e^x - 1 = y/a.
    ''' </summary>
    Private Sub Net_Diff_ELU(ByRef net As ClassLGNet)
        Dim len As Integer = net.y_.Length - 1
        If net.input_.y_.Length = 1 Then
            If net.input_.y_(0) < 0 Then
                For i As Integer = 0 To len
                    ' With x = -1 and a = 2, the factor is y + a = -1.264 + 2 ≈ 0.736, which
                    ' equals 2·e^-1.
                    net.input_.dy_(0) += (net.y_(i) + net.var_.a_(i, 0)) * net.dy_(i)
                    net.var_.da_(i, 0) += net.y_(i) / net.var_.a_(i, 0) * net.dy_(i)
                Next
            Else
                For i As Integer = 0 To len
                    ' Positive inputs are the identity, so the gradient passes straight through
                    ' and a gets none.
                    net.input_.dy_(0) += net.dy_(i)
                Next
            End If
        ElseIf net.var_.a_.Length = 1 Then
            For i As Integer = 0 To len
                If net.input_.y_(i) < 0 Then
                    net.input_.dy_(i) += (net.y_(i) + net.var_.a_(0, 0)) * net.dy_(i)
                    net.var_.da_(0, 0) += net.y_(i) / net.var_.a_(0, 0) * net.dy_(i)
                Else
                    net.input_.dy_(i) += net.dy_(i)
                End If
            Next
        Else
            For i As Integer = 0 To len
                If net.input_.y_(i) < 0 Then
                    net.input_.dy_(i) += (net.y_(i) + net.var_.a_(i, 0)) * net.dy_(i)
                    net.var_.da_(i, 0) += net.y_(i) / net.var_.a_(i, 0) * net.dy_(i)
                Else
                    net.input_.dy_(i) += net.dy_(i)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' For negative x, y = x / sqrt(1 + a·x²); non-negative x passes through unchanged.
    ''' </summary>
    Private Sub Net_Fun_ISRLU(ByRef net As ClassLGNet)
        Dim len As Integer = net.y_.Length - 1
        If net.input_.y_.Length = 1 Then
            For i As Integer = 0 To len
                If net.input_.y_(0) < 0 Then
                    ' For x = -2 and a = 0.75, 1 + 0.75·4 = 4, sqrt gives 2, so y = -1.
                    net.y_(i) = net.input_.y_(0) / (Sqrt(1 + net.var_.a_(i, 0) * net.input_.y_(0) ^ 2))
                Else
                    net.y_(i) = net.input_.y_(0)
                End If
            Next
        ElseIf net.var_.a_.Length = 1 Then
            For i As Integer = 0 To len
                If net.input_.y_(i) < 0 Then
                    net.y_(i) = net.input_.y_(i) / (Sqrt(1 + net.var_.a_(0, 0) * net.input_.y_(i) ^ 2))
                Else
                    net.y_(i) = net.input_.y_(i)
                End If
            Next
        Else
            For i As Integer = 0 To len
                If net.input_.y_(i) < 0 Then
                    net.y_(i) = net.input_.y_(i) / (Sqrt(1 + net.var_.a_(i, 0) * net.input_.y_(i) ^ 2))
                Else
                    net.y_(i) = net.input_.y_(i)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' For x &lt; 0, dy/dx = (1 + a·x²)^(-3/2) = (y/x)³ and dy/da = -y³/2, both read from the
    ''' stored output.
    ''' </summary>
    Private Sub Net_Diff_ISRLU(ByRef net As ClassLGNet)
        Dim len As Integer = net.y_.Length - 1
        If net.input_.y_.Length = 1 Then
            For i As Integer = 0 To len
                If net.input_.y_(0) < 0 Then
                    ' Continuing x = -2, y = -1: (y/x)³ = 0.5³ = 0.125.
                    net.input_.dy_(0) += (net.y_(i) / net.input_.y_(0)) ^ 3 * net.dy_(i)
                    ' With y = -1 this subtracts -0.5·dy, so da grows by 0.5·dy, matching -x³/2 ·
                    ' (1 + a·x²)^(-3/2) = 4/8.
                    net.var_.da_(i, 0) -= (net.y_(i)) ^ 3 * net.dy_(i) / 2
                Else
                    net.input_.dy_(0) += net.dy_(i)
                End If
            Next
        ElseIf net.var_.a_.Length = 1 Then
            For i As Integer = 0 To len
                If net.input_.y_(i) < 0 Then
                    net.input_.dy_(i) += (net.y_(i) / net.input_.y_(i)) ^ 3 * net.dy_(i)
                    net.var_.da_(0, 0) -= (net.y_(i)) ^ 3 * net.dy_(i) / 2
                Else
                    net.input_.dy_(i) += net.dy_(i)
                End If
            Next
        Else
            For i As Integer = 0 To len
                If net.input_.y_(i) < 0 Then
                    ' Dividing by input_.y_(i) is reached only when it is negative, so it is never
                    ' zero here.
                    net.input_.dy_(i) += (net.y_(i) / net.input_.y_(i)) ^ 3 * net.dy_(i)
                    net.var_.da_(i, 0) -= (net.y_(i)) ^ 3 * net.dy_(i) / 2
                Else
                    net.input_.dy_(i) += net.dy_(i)
                End If
            Next
        End If
    End Sub
End Module
