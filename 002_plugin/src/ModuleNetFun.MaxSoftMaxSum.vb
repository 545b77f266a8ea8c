' Forward and backward routines for three reductions over a node's input vector: max and sum write
' one value to y_(0), and softmax writes a full vector. Each Diff routine adds gradients from
' net.dy_ into net.input_.dy_ with +=, so callers must clear those first. Net_Diff_SoftMax reads
' the stored outputs, so its Fun routine must run first.
Imports System.Runtime.CompilerServices

Partial Module ModuleNetFun

#Region "Net fun tao goc"

    '   Max,SoftMax,Sum

    Private Sub Net_Fun_Max(ByRef net As ClassLGNet)
        Dim max As Integer = net.input_.y_.Length - 1
        Dim m As Integer = 0
        For I = 1 To max
            ' The strict comparison keeps the first index on ties, so only that input receives the
            ' gradient.
            If net.input_.y_(I) > net.input_.y_(m) Then m = I
        Next
        net.y_(0) = net.input_.y_(m)
    End Sub
    Private Sub Net_Diff_Max(ByRef net As ClassLGNet)
        Dim max As Integer = net.input_.y_.Length - 1
        Dim m As Integer = 0
        For I = 1 To max
            If net.input_.y_(I) > net.input_.y_(m) Then m = I
        Next
        net.input_.dy_(m) += net.dy_(0)
    End Sub

    Private Sub Net_Fun_SoftMax(ByRef net As ClassLGNet)
        Dim max As Integer = net.y_.Length - 1
        Dim sum As Double = 0
        Dim top As Double = Double.NegativeInfinity
        For I = 0 To max
            ' Subtracting the largest input keeps Exp from overflowing: inputs 1000 and 1001
            ' become Exp(-1) and Exp(0), which normalise to about 0.27 and 0.73.
            If net.input_.y_(I) > top Then top = net.input_.y_(I)
        Next
        For I = 0 To max
            net.y_(I) = Math.Exp(net.input_.y_(I) - top)
            sum += net.y_(I)
        Next
        sum = 1 / sum
        For I = 0 To max
            net.y_(I) *= sum
        Next
    End Sub
    '3.a/b'= (a'b - b'a) / (bb)
    Private Sub Net_Diff_SoftMax(ByRef net As ClassLGNet)
        Dim max As Integer = net.y_.Length - 1
        For I = 0 To max
            For J = 0 To max
                If I <> J Then
                    ' This is the softmax Jacobian, -y_i*y_j off the diagonal and y_i*(1-y_i) on
                    ' it.
                    net.input_.dy_(J) -= net.dy_(I) * (net.y_(I) * net.y_(J))
                Else
                    net.input_.dy_(J) += net.dy_(I) * (net.y_(I) * (1 - net.y_(J)))
                End If
            Next
        Next
    End Sub

    Private Sub Net_Fun_Sum(ByRef net As ClassLGNet)
        Dim max As Integer = net.input_.y_.Length - 1
        Dim sum As Double = 0
        For I = 0 To max
            sum += net.input_.y_(I)
        Next
        net.y_(0) = sum
    End Sub
    Private Sub Net_Diff_Sum(ByRef net As ClassLGNet)
        Dim max As Integer = net.input_.y_.Length - 1
        For I = 0 To max
            net.input_.dy_(I) += net.dy_(0)
        Next
    End Sub


#End Region
End Module
