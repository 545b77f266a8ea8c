' Backpropagates a swish layer with a learnable slope, y = x·sigmoid(a·x). It reads the output
' gradients net.dy_ and adds dy/dx into net.input_.dy_ and dy/da into net.var_.da_. Because it
' accumulates with +=, those targets must be zeroed first.
Partial Module ModuleNetFun
    Private Sub Net_Diff_Swish(ByRef net As ClassLGNet)
        Dim m As Double
        ' A single input feeds every output, each with its own a_(j,0), so the input gradient sums
        ' over all outputs.
        If (net.input_.y_.Length = 1) Then
            For j As Integer = 0 To net.y_.Length - 1
                ' Near zero, y/x divides by zero or loses precision, so sigmoid is rebuilt from m
                ' = exp(-a·x): s = 1/(m+1) and 1-s = m/(m+1).
                If Math.Abs(net.input_.y_(0)) < 0.00000001 Then
                    m = Math.Exp(-net.input_.y_(0) * net.var_.a_(j, 0))
                    net.input_.dy_(0) += (1 + ((net.input_.y_(0) * net.var_.a_(j, 0) * m) / (m + 1))) * net.dy_(j) / (m + 1)
                    net.var_.da_(j, 0) += net.input_.y_(0) ^ 2 * m / (1 + m) ^ 2 * net.dy_(j)
                Else
                    ' Dividing the stored output by the input recovers s = sigmoid(a·x) without
                    ' Exp; x = 2, y = 1.5 gives s = 0.75.
                    m = net.y_(j) / net.input_.y_(0)
                    net.input_.dy_(0) += m * net.dy_(j)
                    ' The factor s(1-s)·dy is shared by dy/dx = s + a·x·s(1-s) and dy/da =
                    ' x²·s(1-s).
                    m = m * (1 - m) * net.dy_(j)
                    net.input_.dy_(0) += m * net.input_.y_(0) * net.var_.a_(j, 0)
                    net.var_.da_(j, 0) += m * net.input_.y_(0) * net.input_.y_(0)
                End If
            Next
        ElseIf (net.var_.a_.Length = 1) Then
            For j As Integer = 0 To net.y_.Length - 1
                If Math.Abs(net.input_.y_(j)) < 0.00000001 Then
                    m = Math.Exp(-net.input_.y_(j) * net.var_.a_(0, 0))
                    net.input_.dy_(j) += (1 + ((net.input_.y_(j) * net.var_.a_(0, 0) * m) / (m + 1))) * net.dy_(j) / (m + 1)
                    net.var_.da_(0, 0) += net.input_.y_(j) ^ 2 * m / (1 + m) ^ 2 * net.dy_(j)
                Else
                    m = net.y_(j) / net.input_.y_(j)
                    net.input_.dy_(j) += m * net.dy_(j)
                    m = m * (1 - m) * net.dy_(j)
                    net.input_.dy_(j) += m * net.input_.y_(j) * net.var_.a_(0, 0)
                    net.var_.da_(0, 0) += m * net.input_.y_(j) * net.input_.y_(j)
                End If
            Next
        Else
            ' Elementwise case: input j and a_(j,0) feed output j only.
            For j As Integer = 0 To net.y_.Length - 1
                If Math.Abs(net.input_.y_(j)) < 0.00000001 Then
                    m = Math.Exp(-net.input_.y_(j) * net.var_.a_(j, 0))
                    net.input_.dy_(j) += (1 + ((net.input_.y_(j) * net.var_.a_(j, 0) * m) / (m + 1))) * net.dy_(j) / (m + 1)
                    net.var_.da_(j, 0) += net.input_.y_(j) ^ 2 * m / (1 + m) ^ 2 * net.dy_(j)
                Else
                    m = net.y_(j) / net.input_.y_(j)
                    net.input_.dy_(j) += m * net.dy_(j)
                    m = m * (1 - m) * net.dy_(j)
                    net.input_.dy_(j) += m * net.input_.y_(j) * net.var_.a_(j, 0)
                    net.var_.da_(j, 0) += m * net.input_.y_(j) * net.input_.y_(j)
                End If
            Next
        End If
    End Sub

End Module
